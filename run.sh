#!/usr/bin/env bash
# WELNONO: bash run.sh setup | build | start | stop | test
#   setup  installs the missing Debian packages, starts PostgreSQL and loads db/
#   start  setup, build, then serves src/ with fastcgi-mono-server4 behind nginx on 127.0.0.1:$WELNONO_PORT
#   test   start, dotnet test, stop
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$(pwd)
PORT=${WELNONO_PORT:-8080}
FCGI_PORT=${WELNONO_FCGI_PORT:-9000}
RUN="$ROOT/.run"
export MONO_IOMAP=all
mkdir -p "$RUN"

setup() {
  local pkgs="" p
  for p in mono-complete mono-fastcgi-server4 nginx-light postgresql; do
    dpkg -s "$p" >/dev/null 2>&1 || pkgs="$pkgs $p"
  done
  if [ -n "$pkgs" ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $pkgs >/dev/null
  fi
  local ver
  ver=$(ls /etc/postgresql | sort -n | tail -n 1)
  pg_ctlcluster "$ver" main status >/dev/null 2>&1 || pg_ctlcluster "$ver" main start
  su postgres -c "psql -qtAc \"SELECT 1 FROM pg_roles WHERE rolname='welnono'\"" | grep -q 1 ||
    su postgres -c "psql -qc \"CREATE ROLE welnono LOGIN PASSWORD 'welnono'\""
  su postgres -c "psql -qtAc \"SELECT 1 FROM pg_database WHERE datname='welnono'\"" | grep -q 1 ||
    su postgres -c "psql -qc \"CREATE DATABASE welnono OWNER welnono\""
  PGOPTIONS="--client-min-messages=warning" PGPASSWORD=welnono psql -q -h 127.0.0.1 -U welnono -d welnono -v ON_ERROR_STOP=1 -f db/schema.sql -f db/seed.sql
}

build() {
  dotnet build src/WELNONO.vbproj -nologo -v q -clp:ErrorsOnly
}

stop() {
  [ -f "$RUN/nginx.pid" ] && kill "$(cat "$RUN/nginx.pid")" 2>/dev/null || true
  [ -f "$RUN/fastcgi.pid" ] && kill "$(cat "$RUN/fastcgi.pid")" 2>/dev/null || true
  rm -f "$RUN/nginx.pid" "$RUN/fastcgi.pid"
}

start() {
  setup
  build
  stop
  cat > "$RUN/nginx.conf" <<NGINX
worker_processes 1;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events { worker_connections 64; }
http {
  include /etc/nginx/mime.types;
  access_log off;
  client_body_temp_path $RUN;
  fastcgi_temp_path $RUN;
  server {
    listen 127.0.0.1:$PORT;
    root $ROOT/src;
    location ~ ^/Includes/(.+\.(js|css))\$ { alias $ROOT/stubs/WELNONOFRW/Includes/\$1; }
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:$FCGI_PORT;
    }
  }
}
NGINX
  PATH="$ROOT/stubs:$PATH" nohup fastcgi-mono-server4 /applications=/:"$ROOT/src" /socket=tcp:127.0.0.1:$FCGI_PORT \
    > "$RUN/fastcgi.log" 2>&1 &
  echo $! > "$RUN/fastcgi.pid"
  nginx -c "$RUN/nginx.conf"
  local i
  for i in $(seq 1 120); do
    curl -sf -o /dev/null "http://127.0.0.1:$PORT/UI_login.aspx" && { echo "WELNONO serves http://127.0.0.1:$PORT/UI_login.aspx"; return 0; }
    sleep 1
  done
  echo "the site did not start; see $RUN/fastcgi.log" >&2
  return 1
}

tests() {
  start
  trap stop EXIT
  dotnet build tests/WELNONO.Tests.vbproj -nologo -v q -clp:ErrorsOnly
  WELNONO_URL="http://127.0.0.1:$PORT" dotnet test tests/WELNONO.Tests.vbproj -nologo --no-build
}

case "${1:-}" in
  setup) setup ;;
  build) build ;;
  start) start ;;
  stop) stop ;;
  test) tests ;;
  *) echo "usage: bash run.sh setup|build|start|stop|test" >&2; exit 2 ;;
esac
