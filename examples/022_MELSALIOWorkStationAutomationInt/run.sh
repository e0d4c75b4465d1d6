#!/usr/bin/env bash
# Runs the 022 example against the stand-ins: builds it, starts the building server's version stand-in on a free
# port, registers the stand-in WorkStation install folder (HKLM in Mono's registry: run as root), runs the example,
# then removes the key and stops the stand-in.
set -u
cd "$(dirname "$0")/../.."
export DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1
dotnet build examples/022_MELSALIOWorkStationAutomationInt/Example.csproj -nologo -v q -clp:ErrorsOnly >/dev/null || exit 1
port=$(python3 -c 'import socket; s=socket.socket(); s.bind(("127.0.0.1", 0)); print(s.getsockname()[1])')
mono stubs/BuildingServerVersion/bin/Debug/BuildingServerVersion.exe "$port" 2.0 3.0.0.0 </dev/null >/dev/null &
server=$!
folder=$PWD/stubs/WorkStation/bin
key='SOFTWARE\Wow6432Node\Zallanex Electric\StruxureWare\WorkStation\Sdk\3.0.0'
csharp -e "Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@\"$key\").SetValue(@\"$folder\", \"3.0.0.0\");"
sleep 1
mono examples/022_MELSALIOWorkStationAutomationInt/bin/Debug/Example.exe "${1:-any licence key}" "localhost:$port"
rc=$?
csharp -e "Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(@\"SOFTWARE\Wow6432Node\Zallanex Electric\", false);"
kill "$server"
exit $rc
