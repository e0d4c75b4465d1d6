/* Stand-in for the Windows kernel32.dll, for Mono on Linux: only Sleep, which 008_SolbeNo's GoToSleep calls.
   Built by the 008_SolbeNo project into bin/libkernel32.so; SolbeNo.exe.config maps "kernel32" to it. */
#include <time.h>

void Sleep(unsigned int milliseconds)
{
    struct timespec t = { milliseconds / 1000, (long)(milliseconds % 1000) * 1000000L };
    while (nanosleep(&t, &t) != 0) { }
}
