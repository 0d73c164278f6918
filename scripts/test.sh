#!/usr/bin/env bash
# The test command: installs what is missing, builds everything, starts the SQL Server stand-in,
# runs the tests under Xvfb with xunit's console runner on Mono, and stops the stand-in again.
set -euo pipefail
REPO="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
cd "$REPO"
bash scripts/install.sh
dotnet build ImportacionDUI.sln -c Release -nologo -v q
bash scripts/sqlserver.sh start
trap 'bash scripts/sqlserver.sh stop' EXIT
packages="$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')"
xvfb-run -a -s "-screen 0 1280x1024x24" \
    mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    tests/bin/Release/net48/ImportacionDUI.Tests.dll "$@"
