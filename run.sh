#!/usr/bin/env bash
# Build, database, web host and tests of the application.
#   bash run.sh build   compile the solution and assemble the web root in site/
#   bash run.sh start   build, start PostgreSQL (schema loaded into a new database) and the web host
#   bash run.sh stop    stop the web host and PostgreSQL
#   bash run.sh test    start, run the tests, stop
# Ports: SAMM_PGPORT (5433), SAMM_PORT (8080, nginx), SAMM_FCGIPORT (9000); all on 127.0.0.1.
set -euo pipefail
cd "$(dirname "$0")"
top=$(pwd)
data=$top/.data
export SAMM_PGPORT=${SAMM_PGPORT:-5433} SAMM_PORT=${SAMM_PORT:-8080} SAMM_FCGIPORT=${SAMM_FCGIPORT:-9000}
export MONO_IOMAP=all
pgbin=/usr/lib/postgresql/15/bin
export SAMM_CONEXION="Host=127.0.0.1;Port=$SAMM_PGPORT;Username=postgres;Database=samm;Pooling=false"

build() {
  dotnet build samm.sln -c Release -nologo -v q
  mkdir -p site && find site -mindepth 1 -maxdepth 1 ! -name archivos -exec rm -rf {} + && mkdir -p site/bin
  cp -r web/. site/
  find . -path ./site -prune -o -path ./tests -prune -o -path '*/bin/Release/*' -name '*.dll' -print | xargs -I{} cp {} site/bin/
  sed -i "s/@PGPORT@/$SAMM_PGPORT/" site/web.config
}

db() {
  mkdir -p "$data"
  if [ ! -f "$data/pg/PG_VERSION" ]; then
    mkdir -p "$data/pg" && chown postgres "$data/pg"
    su postgres -c "$pgbin/initdb -D '$data/pg' -A trust -U postgres -E UTF8" >/dev/null
  fi
  chown -R postgres "$data/pg"
  if ! su postgres -c "$pgbin/pg_ctl -D '$data/pg' status" >/dev/null 2>&1; then
    su postgres -c "$pgbin/pg_ctl -D '$data/pg' -w -l '$data/pg/pg.log' -o \"-p $SAMM_PGPORT -k /tmp -c listen_addresses=127.0.0.1\" start" >/dev/null
  fi
  psql -h 127.0.0.1 -p "$SAMM_PGPORT" -U postgres -q -c "drop database if exists samm" -c "create database samm" >/dev/null
  for f in capadatos/schema/*.sql; do
    psql -h 127.0.0.1 -p "$SAMM_PGPORT" -U postgres -d samm -q -v ON_ERROR_STOP=1 -f "$f" >/dev/null
  done
}

host() {
  stop_host
  mkdir -p "$data/nginx"
  cat > "$data/nginx.conf" <<NGX
daemon off;
pid $data/nginx/nginx.pid;
error_log $data/nginx/error.log;
events {}
http {
  access_log off;
  client_body_temp_path $data/nginx; fastcgi_temp_path $data/nginx; proxy_temp_path $data/nginx;
  uwsgi_temp_path $data/nginx; scgi_temp_path $data/nginx;
  include /etc/nginx/mime.types;
  server {
    listen 127.0.0.1:$SAMM_PORT;
    root $top/site;
    index ejemplo.aspx;
    location / { fastcgi_pass 127.0.0.1:$SAMM_FCGIPORT; include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO ""; fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name; }
  }
}
NGX
  (mkdir -p "$data/tmp" && cd "$top/site" && TMPDIR="$data/tmp" setsid sh -c "echo \$\$ > '$data/fastcgi.pid'; exec fastcgi-mono-server4 /applications=/:'$top/site'/ /socket=tcp:127.0.0.1:$SAMM_FCGIPORT") < /dev/null > "$data/fastcgi.log" 2>&1 &
  (setsid nginx -c "$data/nginx.conf" > "$data/nginx.log" 2>&1 &)
  for i in $(seq 1 120); do
    code=$(curl -s -o /dev/null -w '%{http_code}' "http://127.0.0.1:$SAMM_PORT/ejemplo.aspx" || true)
    [ "$code" = 200 ] && break
    sleep 1
  done
  echo "Application: http://127.0.0.1:$SAMM_PORT/ejemplo.aspx?control=<name>&id=<id> (or &p=<parameter>)"
  echo "Mobile report step 3: http://127.0.0.1:$SAMM_PORT/mobile/mob_app_rep_3.aspx?r=<report id>"
  echo "Settings: http://127.0.0.1:$SAMM_PORT/forms/gen/maestros.aspx"
  echo "Web services: http://127.0.0.1:$SAMM_PORT/firma.asmx  http://127.0.0.1:$SAMM_PORT/invMina.asmx"
}

stop_host() {
  [ -f "$data/nginx/nginx.pid" ] && kill "$(cat "$data/nginx/nginx.pid")" 2>/dev/null || true
  [ -f "$data/fastcgi.pid" ] && kill -- -"$(cat "$data/fastcgi.pid")" 2>/dev/null || true
  rm -f "$data/nginx/nginx.pid" "$data/fastcgi.pid"
  sleep 1
}

stop() {
  stop_host
  [ -f "$data/pg/PG_VERSION" ] && su postgres -c "$pgbin/pg_ctl -D '$data/pg' -m fast stop" >/dev/null 2>&1 || true
}

case "${1:-}" in
  db) db ;;
  build) build ;;
  host) host ;;
  start) build; db; host ;;
  stop) stop ;;
  test)
    build; db; host
    trap stop EXIT
    rc=0
    dotnet test tests/tests.vbproj -nologo -v q --logger "console;verbosity=normal" | tee "$data/test.log" || rc=$?
    echo "$(awk '/^ +Passed: /{p=$2} /^ +Failed: /{f=$2} END{print p+0}' "$data/test.log") passed, $(awk '/^ +Failed: /{f=$2} END{print f+0}' "$data/test.log") failed"
    exit $rc ;;
  *) sed -n 2,7p "$0"; exit 2 ;;
esac
