#!/usr/bin/env bash
# The test command: installs what is missing, builds everything, starts the SQL Server stand-in,
# runs the tests on a private Xvfb display with xunit's console runner on Mono, and stops both.
set -euo pipefail
REPO="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
cd "$REPO"
bash scripts/install.sh
dotnet build ImportacionDUI.sln -c Release -nologo -v q
bash scripts/sqlserver.sh start

display=90
while [ -e "/tmp/.X$display-lock" ]; do display=$((display + 1)); done
Xvfb ":$display" -screen 0 1280x1024x24 -nolisten tcp > /dev/null 2>&1 &
xvfb=$!
trap 'kill $xvfb 2> /dev/null; bash scripts/sqlserver.sh stop' EXIT
for _ in $(seq 1 100); do [ -e "/tmp/.X11-unix/X$display" ] && break; sleep 0.1; done

packages="$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')"
log="$REPO/.run/tests.log"
: > "$log"
DISPLAY=":$display" mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    tests/bin/Release/net48/ImportacionDUI.Tests.dll -noappdomain "$@" > "$log" 2>&1 &
runner=$!
tail -f --pid=$runner "$log" &
# After a run whose import window was left by Salir, Mono may keep its message loop, and with it
# the process, alive: once the totals are out, the runner gets a few seconds to end by itself.
while kill -0 $runner 2> /dev/null; do
    if grep -q "Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*" "$log"; then
        for _ in $(seq 1 50); do kill -0 $runner 2> /dev/null || break; sleep 0.2; done
        kill -9 $runner 2> /dev/null || true
    fi
    sleep 0.5
done
wait $runner || true
sleep 0.5
grep -q "Total: [0-9]*, Errors: 0, Failed: 0" "$log"
