// Stand-in for the WorkStation's out-of-process automation host (MELSALIO.WorkStation.Automation.Host.exe). The
// WorkStation can't be had, so this host serves nothing: it says so and ends, and AutomationClient reports that the
// host terminated.
using System;

internal static class Host
{
    private static int Main(string[] args)
    {
        Console.Error.WriteLine("WorkStation automation host stand-in: no automation server can be hosted here.");
        return 1;
    }
}
