#!/usr/bin/env bash
# Starts the example: the administration program's part, opening the selection window of the
# kardex import, or the English groups import with "grupos", on the SQL Server stand-in with the
# sample rows of example/datos.sql.
# Without a display it runs under Xvfb.
set -euo pipefail
REPO="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
cd "$REPO"
bash scripts/install.sh
dotnet build ImportacionDUI.sln -c Release -nologo -v q
bash scripts/sqlserver.sh start
trap 'bash scripts/sqlserver.sh stop' EXIT
mariadb --no-defaults --socket="$REPO/.run/mariadb.sock" -u root rpes < example/datos.sql
if [ -n "${DISPLAY:-}" ]; then
    mono example/bin/Release/net48/Example.exe "$@"
else
    xvfb-run -a -s "-screen 0 1280x1024x24" mono example/bin/Release/net48/Example.exe "$@"
fi
