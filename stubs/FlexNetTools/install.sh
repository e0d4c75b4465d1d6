#!/usr/bin/env bash
# Sets up a stand-in license server install for 031: the tools' stand-in FlexNetTool.exe (built beside
# the program) as DIR/servercomptranutil.exe and as the work folder's serveractutil.exe, and the Mono
# registry key HKLM\SOFTWARE\Schneider Electric\StruxureWare 1.0\License Server with InstallDir=DIR.
# Usage: install.sh PROGRAM_FOLDER [DIR]   (default DIR /tmp/velrivik-license-server; needs root for HKLM)
set -eu
tool="$1/FlexNetTool.exe"; dir=${2:-/tmp/velrivik-license-server}
work="${TMPDIR:-/tmp}/VelriVik"
mkdir -p "$dir" "$work"
cp "$tool" "$dir/servercomptranutil.exe"
cp "$tool" "$work/serveractutil.exe"
key="/etc/mono/registry/LocalMachine/software/schneider electric/struxureware 1.0/license server"
mkdir -p "$key"
printf '<values>\n<value name="InstallDir"\ntype="string">%s</value>\n</values>\n' "$dir" > "$key/values.xml"
