#!/usr/bin/env bash
# ./start.sh NNN [args]: builds part NNN's program if needed, starts what it needs from stubs/,
# starts Xvfb if there is no DISPLAY, and runs the program under Mono with MONO_IOMAP=all.
# Without arguments it lists the parts it can start.
set -u
cd "$(dirname "$0")"
root=$PWD
export DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1 MONO_IOMAP=all

# The program that each part belongs to (several folders can make one program).
program() {
    case "$1" in
        002|024|029) echo 002 ;;
        010|017|023) echo 023 ;;
        030) echo 003 ;;
        *) echo "$1" ;;
    esac
}
project() {   # the program's project file, if it is in Suite.sln and builds an exe
    local p
    for p in "$1"_*/src/*.vbproj "$1"_*/src/*.csproj; do
        [ -f "$p" ] || continue
        grep -q "${p//\//\\\\}\|$p" Suite.sln || continue
        grep -qE "<OutputType>(WinExe|Exe)</OutputType>" "$p" && { echo "$p"; return; }
    done
}

if [ $# -eq 0 ]; then
    echo "usage: ./start.sh NNN [args]"
    echo "parts that can be started:"
    for d in [0-9][0-9][0-9]_*; do
        n=${d%%_*}; p=$(project "$(program "$n")")
        [ -n "$p" ] && echo "  $n  $d  ($p)"
    done
    exit 0
fi

part=$(program "$1"); shift
proj=$(project "$part")
[ -n "$proj" ] || { echo "part $part has no program that can be started (see README)"; exit 1; }
dotnet build "$proj" -nologo -v q -clp:ErrorsOnly >/dev/null || { echo "build of $proj failed"; exit 1; }
exe=$(dotnet msbuild "$proj" -nologo -getProperty:TargetPath)

if [ -z "${DISPLAY:-}" ]; then   # a private X server on a free display number
    displayfile=$(mktemp)
    Xvfb -displayfd 3 -screen 0 1280x1024x24 -nolisten tcp 3>"$displayfile" >/dev/null 2>&1 &
    XVFB_PID=$!
    trap 'kill $XVFB_PID 2>/dev/null' EXIT
    for i in $(seq 100); do [ -s "$displayfile" ] && break; sleep 0.1; done
    export DISPLAY=":$(cat "$displayfile")"
fi

# What a part needs from stubs/ before it starts.
case "$part" in
    008) export PATH="$root/stubs/WindowsShell:$PATH" ;;
    001) eval "$(stubs/cups-raw-queue/queue.sh /tmp/file2printer-queue)"; export CUPS_SERVER ;;
    026) [ $# -gt 0 ] && set -- "$(realpath -m -- "$1")" "${@:2}" ;;
    014) for p in SqlServer SqlCmd; do dotnet build "stubs/$p/$p.vbproj" -nologo -v q -clp:ErrorsOnly >/dev/null || exit 1; done
         port=${SQL_PORT:-14330}; db=$(mktemp -d)/ReportsDB.sqlite     # the SQL Server stand-in, fresh seeded database
         exec 4> >(cd stubs/SqlServer/bin/Debug && exec mono SqlServer.exe "$port" "$db" seed.sql); SQL_PID=$!   # stdin held on fd 4 here (and in the program): it ends with them
         trap 'kill $SQL_PID ${XVFB_PID:-} 2>/dev/null' EXIT
         export PATH="$root/stubs/SqlCmd/bin/Debug:$PATH"                 # SQLCMD.EXE stand-in
         for i in $(seq 100); do (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && break; sleep 0.2; done
         [ $# -gt 0 ] || set -- "Data Source=127.0.0.1,$port;Initial Catalog=ReportsDB;User ID=appuser;Password=appuser" ;;
    011) mkdir -p /etc/mono/registry/LocalMachine/software/microsoft/ole 2>/dev/null ;;   # the DCOM key every Windows host has
    032) export PATH="$root/stubs/WindowsShell:$PATH" TGML_SERVER_DIR="${TGML_SERVER_DIR:-$HOME/tgml-server}"; mkdir -p "$TGML_SERVER_DIR" ;;
    031) stubs/FlexNetTools/install.sh "$(dirname "$exe")" ;;
    *) ;;
esac

cd "$(dirname "$exe")"
mono "$exe" "$@" 4>&-   # 014: the SQL Server stand-in reads fd 4 and ends when start.sh does
