#!/usr/bin/env bash
# Installs the Debian packages the project needs when they are missing: Mono (the library runs on
# it), Xvfb (a display for the forms) and MariaDB (behind the SQL Server stand-in).
set -euo pipefail
missing=()
[ -f /usr/lib/mono/4.5/System.Windows.Forms.dll ] && command -v mono > /dev/null || missing+=(mono-complete)
command -v xvfb-run > /dev/null || missing+=(xvfb xauth)
command -v mariadbd > /dev/null || missing+=(mariadb-server)
if [ ${#missing[@]} -gt 0 ]; then
    apt-get update -q
    DEBIAN_FRONTEND=noninteractive apt-get install -y -q "${missing[@]}"
fi
