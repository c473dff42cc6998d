#!/usr/bin/env bash
# Starts the site on 127.0.0.1 (SQL Server stand-in, fastcgi-mono-server4, nginx); "./start.sh stop" stops it.
set -euo pipefail
top=$(cd "$(dirname "$0")" && pwd)
APP_ROOT=$(cd "${APP_ROOT:-$top/src}" && pwd)
RUN_DIR=${RUN_DIR:-$top/run}
SITE_PORT=${SITE_PORT:-8080}
DB_PORT=${DB_PORT:-14330}
FCGI_PORT=${FCGI_PORT:-9000}

stop() {
  for n in nginx fastcgi sqlserver; do
    [ -f "$RUN_DIR/$n.pid" ] || continue
    pid=$(cat "$RUN_DIR/$n.pid")
    if kill "$pid" 2>/dev/null; then
      for _ in $(seq 50); do kill -0 "$pid" 2>/dev/null || break; sleep 0.1; done
      kill -9 "$pid" 2>/dev/null || true
    fi
    rm -f "$RUN_DIR/$n.pid"
  done
}

fail() { echo "start.sh: $1 (see $RUN_DIR/$2)" >&2; tail -n 20 "$RUN_DIR/$2" >&2; stop; exit 1; }

if [ "${1:-}" = stop ]; then stop; exit 0; fi
stop
mkdir -p "$RUN_DIR/nginx-temp"
cd "$top"

[ -f stubs/SqlServer/bin/SqlServer.exe ] || dotnet build stubs/SqlServer/SqlServer.vbproj
rm -f "$RUN_DIR/db.sqlite"
setsid mono stubs/SqlServer/bin/SqlServer.exe "$DB_PORT" "$RUN_DIR/db.sqlite" src/App_Data/schema.sql \
  > "$RUN_DIR/sqlserver.log" 2>&1 < /dev/null &
echo $! > "$RUN_DIR/sqlserver.pid"
for _ in $(seq 300); do
  grep -q "listening on" "$RUN_DIR/sqlserver.log" && break
  kill -0 "$(cat "$RUN_DIR/sqlserver.pid")" 2>/dev/null || fail "SQL Server stand-in exited" sqlserver.log
  sleep 0.1
done
grep -q "listening on" "$RUN_DIR/sqlserver.log" || fail "SQL Server stand-in did not start" sqlserver.log

PATH="$top/stubs:$PATH" MONO_IOMAP=all setsid fastcgi-mono-server4 "/applications=/:$APP_ROOT/" \
  "/socket=tcp:127.0.0.1:$FCGI_PORT" > "$RUN_DIR/fastcgi.log" 2>&1 < /dev/null &
echo $! > "$RUN_DIR/fastcgi.pid"

sed -e "s|@RUN@|$RUN_DIR|g" -e "s|@ROOT@|$APP_ROOT|g" -e "s|@SITE_PORT@|$SITE_PORT|g" -e "s|@FCGI_PORT@|$FCGI_PORT|g" \
  conf/nginx.conf > "$RUN_DIR/nginx.conf"
setsid nginx -p "$RUN_DIR" -c "$RUN_DIR/nginx.conf" > "$RUN_DIR/nginx.log" 2>&1 < /dev/null &
echo $! > "$RUN_DIR/nginx.pid"

for _ in $(seq 120); do
  code=$(curl -s -o /dev/null -w '%{http_code}' --max-time 120 "http://127.0.0.1:$SITE_PORT/" || true)
  case "$code" in 000|502|504) ;; *) echo "site up at http://127.0.0.1:$SITE_PORT/ (logs and pids in $RUN_DIR)"; exit 0;; esac
  kill -0 "$(cat "$RUN_DIR/fastcgi.pid")" 2>/dev/null || fail "fastcgi-mono-server4 exited" fastcgi.log
  kill -0 "$(cat "$RUN_DIR/nginx.pid")" 2>/dev/null || fail "nginx exited" nginx.log
  sleep 1
done
fail "site did not answer" fastcgi.log
