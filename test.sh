#!/usr/bin/env bash
# Installs what is missing, builds Suite.sln, runs every test assembly under Mono (xunit.runner.console 2.9.3)
# and ends with the line "N passed, N failed". Exits non-zero on a build error or a failed test.
set -u
cd "$(dirname "$0")"
export DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1

need=()
command -v mono >/dev/null || need+=(mono-complete)
command -v Xvfb >/dev/null || need+=(xvfb)
command -v xauth >/dev/null || need+=(xauth)
# packages the tests and stand-ins need (one line a package): add here
command -v cc >/dev/null || need+=(gcc)
command -v cupsd >/dev/null || need+=(cups-daemon)
command -v lpadmin >/dev/null || need+=(cups-client)
if [ ${#need[@]} -gt 0 ]; then
    apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${need[@]}" >/dev/null || { echo "0 passed, 1 failed"; exit 1; }
fi

if ! dotnet build Suite.sln -nologo -v q -clp:ErrorsOnly; then
    echo "build failed"; echo "0 passed, 1 failed"; exit 1
fi

export MONO_IOMAP=all
if [ -z "${DISPLAY:-}" ]; then   # a private X server on a free display number
    displayfile=$(mktemp)
    Xvfb -displayfd 3 -screen 0 1280x1024x24 -nolisten tcp 3>"$displayfile" >/dev/null 2>&1 &
    XVFB_PID=$!
    trap 'kill $XVFB_PID 2>/dev/null' EXIT
    for i in $(seq 100); do [ -s "$displayfile" ] && break; sleep 0.1; done
    export DISPLAY=":$(cat "$displayfile")"
fi

packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
runner="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
# Each test assembly runs with a home and a temp folder of its own. Mono's file dialogs open on the last
# folder (kept in the home) and list it: a crowded /tmp overflows the list's X pixmap, and its images are
# thumbnailed on a thread that races the dialog a test closes.
results=$(mktemp -d); chmod 755 "$results"
passed=0; failed=0
for dll in tests/*/bin/Debug/*.Tests.dll; do
    name=$(basename "$dll" .dll)
    xml="$results/$name.xml"
    export HOME="$results/$name.home" TMPDIR="$results/$name.tmp"
    # the runner runs from the test's own folder, so Application.StartupPath is the folder of the program under test
    cp -n "$(dirname "$runner")"/xunit.* "$(dirname "$dll")"/
    # Mono: the timer thread that the unload of the test domain aborts dies with an unhandled exception, which ends
    # or hangs the runner before the results are written; the legacy policy lets that thread die alone.
    config="$(dirname "$dll")/xunit.console.exe.config"
    grep -q legacyUnhandledExceptionPolicy "$config" || sed -i 's|<runtime>|<runtime><legacyUnhandledExceptionPolicy enabled="1" />|' "$config"
    # A run that still leaves no results within 5 minutes (the slowest takes 30 s) is run once more.
    for attempt in 1 2; do
        rm -rf "$HOME" "$TMPDIR"; mkdir -p "$HOME/Desktop" "$TMPDIR"
        timeout 300 mono "$(dirname "$dll")/xunit.console.exe" "$dll" -nologo -noshadow -parallel none -xml "$xml"
        [ -s "$xml" ] && break
    done
    if [ -s "$xml" ]; then
        read -r p f < <(python3 - "$xml" <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().find("assembly")
t, fl, er, sk = (int(a.get(k, 0)) for k in ("total", "failed", "errors", "skipped"))
print(t - fl - sk, fl + er)
PY
)
        passed=$((passed + p)); failed=$((failed + f))
    else
        echo "$name: the runner gave no result"; failed=$((failed + 1))
    fi
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
