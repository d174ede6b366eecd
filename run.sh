#!/usr/bin/env bash
# The project's commands: install | start | stop | test | fixpack. See README.md.
set -uo pipefail
here=$(cd "$(dirname "$0")" && pwd)
run="${RUN_DIR:-$here/.run}"
site="$here/TORDALORWebUIPages/src"
export PG_PORT=${PG_PORT:-5433} WEB_PORT=${WEB_PORT:-8080} FCGI_PORT=${FCGI_PORT:-9000}
export TORDALOR_DB_PORT=$PG_PORT TORDALOR_URL=${TORDALOR_URL:-http://127.0.0.1:$WEB_PORT/}
export MONO_IOMAP=all MONO_REGISTRY_PATH="${MONO_REGISTRY_PATH:-$run/registry}" MONO_EVENTLOG_TYPE="local:$run/eventlog"
pgbin=/usr/lib/postgresql/15/bin

build() {
  [ -f "$here/node_modules/blueimp-md5/js/md5.min.js" ] || (cd "$here" && npm install --no-audit --no-fund >/dev/null) || return 1
  mkdir -p "$site/Scripts" && cp "$here/node_modules/blueimp-md5/js/md5.min.js" "$site/Scripts/" &&
  dotnet build "$site/TORDALORWebUIPages.vbproj" -nologo -v q &&
  dotnet build "$here/FixPack1Common/src/FixPack1Common.vbproj" -nologo -v q
}

start_db() {
  pgdata="$run/pg"
  if [ ! -f "$pgdata/PG_VERSION" ]; then
    mkdir -p "$pgdata" && chown postgres "$pgdata" && chmod 700 "$pgdata"
    runuser -u postgres -- "$pgbin/initdb" -D "$pgdata" -U tordalor --auth=trust -E UTF8 --locale=C.UTF-8 >"$run/initdb.log" || return 1
  fi
  runuser -u postgres -- "$pgbin/pg_ctl" -D "$pgdata" -l "$pgdata/server.log" -w \
    -o "-p $PG_PORT -h 127.0.0.1 -k /tmp -c max_connections=300" start >/dev/null || return 1
  head -1 "$pgdata/postmaster.pid" >"$run/postgres.pid"
  if [ -z "$(psql -h 127.0.0.1 -p "$PG_PORT" -U tordalor -d postgres -tAc "SELECT 1 FROM pg_database WHERE datname = 'tordalor'")" ]; then
    psql -h 127.0.0.1 -p "$PG_PORT" -U tordalor -d postgres -qc "CREATE DATABASE tordalor" &&
    psql -h 127.0.0.1 -p "$PG_PORT" -U tordalor -d tordalor -q -v ON_ERROR_STOP=1 -f "$site/App_Data/schema.sql" >/dev/null || return 1
  fi
}

start_web() {
  cat >"$run/nginx.conf" <<EOF
user root;
worker_processes 1;
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events { worker_connections 64; }
http {
  access_log off;
  client_body_temp_path $run/nginx-body;
  fastcgi_temp_path $run/nginx-fastcgi;
  server {
    listen 127.0.0.1:$WEB_PORT;
    root $site;
    # The pages link to default.aspx; Mono looks the file up case-sensitively.
    rewrite ^/default\.aspx\$ /Default.aspx last;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
      fastcgi_pass 127.0.0.1:$FCGI_PORT;
    }
  }
}
EOF
  mkdir -p "$run/tmp"   # the pages' compile folder, apart from other instances'
  TMPDIR="$run/tmp" nohup fastcgi-mono-server4 /applications=/:"$site" /socket=tcp:127.0.0.1:"$FCGI_PORT" >"$run/fastcgi.log" 2>&1 &
  echo $! >"$run/fastcgi.pid"
  nginx -c "$run/nginx.conf" -p "$run" || return 1
  for _ in $(seq 1 120); do
    curl -sf -o /dev/null "${TORDALOR_URL}UI/Pages/login.aspx" && return 0
    sleep 1
  done
  echo "the site did not answer; see $run/fastcgi.log" >&2; return 1
}

start() {
  mkdir -p "$run/registry" "$run/eventlog"
  build && start_db && start_web && echo "Site: ${TORDALOR_URL}UI/Pages/login.aspx"
}

stop() {
  for p in nginx fastcgi postgres; do
    [ -f "$run/$p.pid" ] && kill "$(cat "$run/$p.pid")" 2>/dev/null
    rm -f "$run/$p.pid"
  done
  sleep 2
}

case "${1:-}" in
  install)
    apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y \
      mono-complete mono-fastcgi-server4 nginx-light postgresql slapd ldap-utils xvfb xdotool curl &&
      (cd "$here" && npm install --no-audit --no-fund) ;;
  start) start ;;
  stop) stop ;;
  test)
    start || { stop; exit 1; }
    out="$run/test.log"
    dotnet test "$here/tests/WebTests/WebTests.vbproj" -nologo | tee "$out"; rc=$?
    stop
    dotnet test "$here/tests/FixPackTests/FixPackTests.vbproj" -nologo | tee -a "$out" || rc=1
    count() { grep -oE "$1: +[0-9]+" "$out" | awk '{ s += $2 } END { print s + 0 }'; }
    echo "$(count Passed) passed, $(count Failed) failed"
    exit $rc ;;
  fixpack)
    # Needs in Mono's registry (HKLM): SOFTWARE\IBM\DB2 Version 8 or 9, the key SOFTWARE\Microsoft\InetStp,
    # SOFTWARE\IBM\ISecServer InstallPath = the server folder; and FixPack1Common/bin/FixPack (see README).
    dotnet build "$here/FixPack1Common/src/FixPack1Common.vbproj" -nologo -v q || exit 1
    export PATH="$here/stubs:$PATH" ISEC_IISRESET_LOG="${ISEC_IISRESET_LOG:-$run/iisreset.log}"
    mkdir -p "$MONO_REGISTRY_PATH"
    exe="$here/FixPack1Common/bin/FixPack1Common.exe"
    if [ -n "${DISPLAY:-}" ]; then mono "$exe"; else xvfb-run -a mono "$exe"; fi ;;
  *) echo "usage: bash run.sh install|start|stop|test|fixpack" >&2; exit 2 ;;
esac
