#!/bin/bash
# scripts/start.sh: builds the app and starts the whole site on this machine
#   (the database via scripts/db.sh if present, the outside-services stand-in stubs/Services,
#   fastcgi-mono-server4, nginx on 127.0.0.1).
# Usage: bash scripts/start.sh [start|stop|restart|status]
# Env:   WEB_DIR   web root to serve (default <repo>/Web; set it to serve another site, e.g. a scratch one)
#        SKIP_BUILD=1  don't run `dotnet build` (implied when WEB_DIR is set and has no App.vbproj)
#        SKIP_DB=1     don't run scripts/db.sh
#        RUN_DIR   pid/log/config dir (default <repo>/.run)
#        HTTP_PORT (default 8080), FASTCGI_PORT (default 9000)
# Needs (Debian 12): mono-devel mono-fastcgi-server4 nginx-light postgresql, and the .NET SDK.
# Markup is compiled at run time by tools/vbnc (Roslyn's vbc.dll), which is put first on PATH.
set -euo pipefail

REPO="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
WEB_DIR="$(cd "${WEB_DIR:-$REPO/Web}" && pwd)"
RUN_DIR="${RUN_DIR:-$REPO/.run}"
HTTP_PORT="${HTTP_PORT:-8080}"
FASTCGI_PORT="${FASTCGI_PORT:-9000}"
URL="http://127.0.0.1:$HTTP_PORT/"
MONO_PID="$RUN_DIR/fastcgi-mono.pid"
NGINX_PID="$RUN_DIR/nginx.pid"
SERVICES_PID="$RUN_DIR/services.pid"

log() { echo "[start.sh] $*"; }

pid_alive() { local p; p="$(cat "$1" 2>/dev/null)" && [ -n "$p" ] && kill -0 "$p" 2>/dev/null; }
pid_of() { cat "$1" 2>/dev/null || true; }

stop_site() {
    if pid_alive "$NGINX_PID"; then
        log "stopping nginx"
        nginx -c "$RUN_DIR/nginx.conf" -s quit 2>/dev/null || kill "$(pid_of "$NGINX_PID")" 2>/dev/null || true
        for _ in $(seq 1 50); do pid_alive "$NGINX_PID" || break; sleep 0.1; done
    fi
    rm -f "$NGINX_PID"
    if pid_alive "$MONO_PID"; then
        log "stopping fastcgi-mono-server4"
        kill "$(pid_of "$MONO_PID")" 2>/dev/null || true
        for _ in $(seq 1 50); do pid_alive "$MONO_PID" || break; sleep 0.1; done
        pid_alive "$MONO_PID" && kill -9 "$(pid_of "$MONO_PID")" 2>/dev/null || true
    fi
    rm -f "$MONO_PID"
}

# stubs/Services: SMS gateway, WhatsApp Cloud API, OpenAI chat (HTTP 127.0.0.1:8025) and SMTP sink (:2525);
# what they receive goes to $RUN_DIR/services-requests.jsonl and GET http://127.0.0.1:8025/requests.
start_services() {
    stop_services
    mkdir -p "$RUN_DIR"; : >"$RUN_DIR/services-requests.jsonl"
    log "starting the outside-services stand-in (stubs/Services/services.py) on 127.0.0.1:8025 and :2525"
    setsid python3 "$REPO/stubs/Services/services.py" --log "$RUN_DIR/services-requests.jsonl" </dev/null >"$RUN_DIR/services.log" 2>&1 &
    echo $! >"$SERVICES_PID"
    sleep 0.5; pid_alive "$SERVICES_PID" || { cat "$RUN_DIR/services.log" >&2; exit 1; }
}

stop_services() {
    if pid_alive "$SERVICES_PID"; then log "stopping the outside-services stand-in"; kill "$(pid_of "$SERVICES_PID")" 2>/dev/null || true; fi
    rm -f "$SERVICES_PID"
}

stop_all() {
    stop_site
    stop_services
    if [ -z "${SKIP_DB:-}" ] && [ -f "$REPO/scripts/db.sh" ]; then
        bash "$REPO/scripts/db.sh" stop || true
    fi
}

build() {
    if [ -n "${SKIP_BUILD:-}" ]; then return; fi
    if [ ! -f "$WEB_DIR/App.vbproj" ]; then
        log "no $WEB_DIR/App.vbproj: not building"
        return
    fi
    log "building $WEB_DIR/App.vbproj"
    dotnet build "$WEB_DIR/App.vbproj" -c Release -nologo -v q
}

start_site() {
    mkdir -p "$RUN_DIR/nginx-tmp"
    command -v fastcgi-mono-server4 >/dev/null || { echo "fastcgi-mono-server4 missing (apt-get install -y mono-fastcgi-server4)" >&2; exit 1; }
    command -v nginx >/dev/null || PATH="$PATH:/usr/sbin"
    command -v nginx >/dev/null || { echo "nginx missing (apt-get install -y nginx-light)" >&2; exit 1; }
    stop_site

    # fastcgi-mono-server4: runs the ASP.NET app; `vbnc` (tools/vbnc) must be first on its PATH.
    log "starting fastcgi-mono-server4 on 127.0.0.1:$FASTCGI_PORT for $WEB_DIR"
    : >"$RUN_DIR/fastcgi-mono.log"
    (
        cd "$WEB_DIR"
        export PATH="$REPO/tools:$PATH" MONO_IOMAP=all
        export HOME="${HOME:-/root}" DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1
        exec setsid fastcgi-mono-server4 --socket=tcp:127.0.0.1:"$FASTCGI_PORT" \
            --applications=/:"$WEB_DIR" --root="$WEB_DIR" \
            --logfile="$RUN_DIR/fastcgi-mono.log" --loglevels=Standard --printlog \
            </dev/null >>"$RUN_DIR/fastcgi-mono.out" 2>&1
    ) &
    echo $! >"$MONO_PID"

    # nginx: own config, pid and logs in the run dir.
    local user_line=""
    [ "$(id -u)" = 0 ] && user_line="user $(id -un www-data >/dev/null 2>&1 && echo www-data || echo nobody);"
    sed -e "s|@WEB_DIR@|$WEB_DIR|g" -e "s|@RUN_DIR@|$RUN_DIR|g" \
        -e "s|@LISTEN@|127.0.0.1:$HTTP_PORT|g" -e "s|@FASTCGI@|127.0.0.1:$FASTCGI_PORT|g" \
        -e "s|@USER_LINE@|$user_line|g" "$REPO/scripts/nginx.conf" >"$RUN_DIR/nginx.conf"
    log "starting nginx on 127.0.0.1:$HTTP_PORT"
    nginx -c "$RUN_DIR/nginx.conf"

    # Wait for the site: the first request starts the app (Application_Start, compiling Global.asax).
    log "waiting for $URL"
    local code=000
    for _ in $(seq 1 180); do
        if ! pid_alive "$MONO_PID"; then
            echo "fastcgi-mono-server4 exited; see $RUN_DIR/fastcgi-mono.out and fastcgi-mono.log" >&2
            tail -n 30 "$RUN_DIR/fastcgi-mono.out" >&2 || true
            exit 1
        fi
        code="$(curl -s -o /dev/null -w '%{http_code}' --max-time 120 "$URL" || true)"
        case "$code" in 2*|3*) break ;; esac
        sleep 1
    done
    case "$code" in
        2*|3*) log "site is up: $URL" ;;
        *) echo "site did not answer (HTTP $code); logs in $RUN_DIR" >&2; exit 1 ;;
    esac
}

case "${1:-start}" in
    start|restart)
        build
        if [ -z "${SKIP_DB:-}" ] && [ -f "$REPO/scripts/db.sh" ]; then
            log "starting the database (scripts/db.sh start)"
            bash "$REPO/scripts/db.sh" start
        fi
        start_services
        start_site
        echo "$URL"
        echo "first sign-in: admin / admin123 (README: Start)"
        ;;
    stop)
        stop_all
        ;;
    status)
        pid_alive "$MONO_PID" && echo "fastcgi-mono-server4: running ($(pid_of "$MONO_PID"))" || echo "fastcgi-mono-server4: stopped"
        pid_alive "$NGINX_PID" && echo "nginx: running ($(pid_of "$NGINX_PID"))" || echo "nginx: stopped"
        pid_alive "$SERVICES_PID" && echo "services stand-in: running ($(pid_of "$SERVICES_PID"))" || echo "services stand-in: stopped"
        ;;
    *)
        echo "usage: $0 [start|stop|restart|status]" >&2; exit 2 ;;
esac
