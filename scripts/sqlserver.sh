#!/usr/bin/env bash
# Starts or stops the SQL Server stand-in: a private MariaDB (own data folder and unix socket,
# no TCP) holding database rpes, and the TDS server of stubs/SqlServer in front of it.
#   scripts/sqlserver.sh start   (re)creates rpes, loads src/db/*.sql and stubs/InformacionDUI/*.sql
#   scripts/sqlserver.sh stop
# Settings: SQLSERVER_PORT (TDS port on 127.0.0.1, default 1433).
set -euo pipefail

REPO="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
RUN="$REPO/.run"
DATA="$RUN/mariadb"
export MARIADB_SOCKET="$RUN/mariadb.sock"
export SQLSERVER_PORT="${SQLSERVER_PORT:-1433}"
PROJECT="$REPO/stubs/SqlServer"
OUTPUT="$PROJECT/bin/Release/net10.0/SqlServer.dll"

# Sends TERM to the process in a pid file and waits for it to end.
stop_pid() {
    local file="$1" pid
    [ -f "$file" ] || return 0
    pid="$(cat "$file")"
    if kill -0 "$pid" 2>/dev/null; then
        kill "$pid"
        for _ in $(seq 1 300); do
            kill -0 "$pid" 2>/dev/null || break
            sleep 0.1
        done
    fi
    rm -f "$file"
}

stop() {
    stop_pid "$RUN/sqlserver.pid"
    stop_pid "$RUN/mariadb.pid"
}

sql() {
    mariadb --no-defaults --socket="$MARIADB_SOCKET" -u root "$@"
}

start() {
    stop
    mkdir -p "$RUN"

    if [ ! -d "$DATA/mysql" ]; then
        mariadb-install-db --no-defaults --datadir="$DATA" --user=root \
            --auth-root-authentication-method=normal --skip-test-db \
            --lower-case-table-names=1 > "$RUN/mariadb-install.log" 2>&1
    fi

    mariadbd --no-defaults --datadir="$DATA" --socket="$MARIADB_SOCKET" \
        --pid-file="$RUN/mariadb.pid" --log-error="$RUN/mariadb.log" \
        --skip-networking --user=root --lower-case-table-names=1 \
        --character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci \
        > /dev/null 2>&1 &
    for _ in $(seq 1 300); do
        mariadb-admin --no-defaults --socket="$MARIADB_SOCKET" -u root ping > /dev/null 2>&1 && break
        sleep 0.1
    done
    mariadb-admin --no-defaults --socket="$MARIADB_SOCKET" -u root ping > /dev/null

    sql -e "DROP DATABASE IF EXISTS rpes; CREATE DATABASE rpes;"
    local file
    for file in $(ls "$REPO"/src/db/*.sql 2>/dev/null | sort) $(ls "$REPO"/stubs/InformacionDUI/*.sql 2>/dev/null | sort); do
        sql rpes < "$file"
    done

    # Build when the output is missing or older than a source file.
    if [ ! -f "$OUTPUT" ] || [ -n "$(find "$PROJECT" -path "$PROJECT/bin" -prune -o -path "$PROJECT/obj" -prune -o -type f -newer "$OUTPUT" -print)" ]; then
        dotnet build "$PROJECT/SqlServer.vbproj" -c Release -nologo -v q > "$RUN/sqlserver-build.log" 2>&1 \
            || { cat "$RUN/sqlserver-build.log"; exit 1; }
    fi

    nohup dotnet "$OUTPUT" > "$RUN/sqlserver.log" 2>&1 &
    echo $! > "$RUN/sqlserver.pid"
    for _ in $(seq 1 300); do
        (exec 3<>"/dev/tcp/127.0.0.1/$SQLSERVER_PORT") 2>/dev/null && return 0
        sleep 0.1
    done
    echo "The SQL Server stand-in did not open port $SQLSERVER_PORT; see $RUN/sqlserver.log" >&2
    exit 1
}

case "${1:-}" in
    start) start ;;
    stop) stop ;;
    *) echo "usage: $0 start|stop" >&2; exit 2 ;;
esac
