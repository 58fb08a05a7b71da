#!/usr/bin/env bash
# scripts/db.sh: the database for the site and the tests: a scratch PostgreSQL cluster and the
# SQL Server stand-in (stubs/SqlServer) in front of it, which runs Web/App_Data/Schema.sql first.
# Usage: bash scripts/db.sh start|stop
# Env:   DB_DIR      folder of the scratch cluster, socket, logs and pids (default <repo>/.run/db)
#        PG_PORT     PostgreSQL port, on a Unix socket only (default 5433)
#        SQL_PORT    TDS port of the stand-in on 127.0.0.1 (default 14330, as web.config says)
# Needs (Debian 12): postgresql (the main service need not run), the .NET SDK.
set -euo pipefail

REPO="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
DB_DIR="${DB_DIR:-$REPO/.run/db}"
PG_PORT="${PG_PORT:-5433}"
SQL_PORT="${SQL_PORT:-14330}"
PGBIN="$(ls -d /usr/lib/postgresql/*/bin 2>/dev/null | sort -V | tail -n 1)"
DATA="$DB_DIR/data" SOCK="$DB_DIR/sock" PIDF="$DB_DIR/standin.pid" LOG="$DB_DIR/standin.log"
DLL="$REPO/stubs/SqlServer/bin/Release/net10.0/SqlServer.dll"

log() { echo "[db.sh] $*"; }
PATH="$PATH:/usr/sbin:/sbin"
as_pg() { if [ "$(id -u)" = 0 ]; then (cd / && runuser -u postgres -- "$@"); else "$@"; fi; }

stop() {
    if [ -f "$PIDF" ] && kill -0 "$(cat "$PIDF")" 2>/dev/null; then
        log "stopping the SQL Server stand-in"
        kill "$(cat "$PIDF")" || true
    fi
    rm -f "$PIDF"
    if [ -f "$DATA/postmaster.pid" ]; then
        log "stopping PostgreSQL"
        as_pg "$PGBIN/pg_ctl" -D "$DATA" -m fast -w stop >/dev/null || true
    fi
}

start() {
    [ -x "$PGBIN/initdb" ] || { echo "PostgreSQL missing (apt-get install -y postgresql)" >&2; exit 1; }
    stop
    rm -rf "$DB_DIR"
    mkdir -p "$SOCK"
    [ "$(id -u)" = 0 ] && chown -R postgres "$DB_DIR"
    log "creating a scratch cluster in $DATA"
    as_pg "$PGBIN/initdb" -D "$DATA" -A trust -U postgres -E UTF8 --locale=C.UTF-8 >"$DB_DIR/initdb.log"
    as_pg "$PGBIN/pg_ctl" -D "$DATA" -l "$DB_DIR/postgres.log" -w \
        -o "-k $SOCK -p $PG_PORT -c listen_addresses='' -c max_connections=300" start >/dev/null
    as_pg "$PGBIN/createdb" -h "$SOCK" -p "$PG_PORT" -U postgres retail

    log "building the stand-in"
    dotnet build "$REPO/stubs/SqlServer/SqlServer.vbproj" -c Release -nologo -v q >/dev/null
    log "starting the stand-in on 127.0.0.1:$SQL_PORT"
    nohup dotnet "$DLL" --port "$SQL_PORT" --pg "Host=$SOCK;Port=$PG_PORT;Username=postgres;Database=retail" \
        --schema "$REPO/Web/App_Data/Schema.sql" </dev/null >"$LOG" 2>&1 &
    echo $! >"$PIDF"
    for _ in $(seq 1 300); do
        if ! kill -0 "$(cat "$PIDF")" 2>/dev/null; then
            echo "the stand-in exited; see $LOG" >&2; tail -n 20 "$LOG" >&2; exit 1
        fi
        if grep -q "listening" "$LOG" && (exec 3<>"/dev/tcp/127.0.0.1/$SQL_PORT") 2>/dev/null; then
            grep "^schema" "$LOG" || true
            log "ready"
            return
        fi
        sleep 0.2
    done
    echo "the stand-in did not answer; see $LOG" >&2; exit 1
}

case "${1:-}" in
    start) start ;;
    stop) stop ;;
    *) echo "usage: $0 start|stop" >&2; exit 2 ;;
esac
