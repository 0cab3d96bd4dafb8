#!/usr/bin/env bash
# Builds, starts, stops and tests the site.
#   ./run.sh start   build, lay out site/, start the SQL Server stand-in, fastcgi-mono-server4 and nginx
#   ./run.sh stop    stop what start started
#   ./run.sh test    build, then run the tests (they start their own stack)
#   ./run.sh build   build and lay out site/ only
# Settings (environment): WGR_HTTP_PORT (8080), WGR_SQL_PORT (14330), WGR_FCGI_PORT (9000),
# WGR_DATA (data/, keeps the database file), WGR_RUN (run/, process ids and logs),
# WGR_SITE (site/), WGR_NO_BUILD=1 to start without building, WGR_SERVICES (the Windows services
# that admin.aspx lists, from the service manager stand-in; DataCollectorService,WGRSMSService).
set -euo pipefail
ROOT="$(cd "$(dirname "$0")" && pwd)"
HTTP_PORT="${WGR_HTTP_PORT:-8080}"
SQL_PORT="${WGR_SQL_PORT:-14330}"
FCGI_PORT="${WGR_FCGI_PORT:-9000}"
DATA="${WGR_DATA:-$ROOT/data}"
RUN="${WGR_RUN:-$ROOT/run}"
SITE="${WGR_SITE:-$ROOT/site}"
export MONO_IOMAP=all
export WGR_SERVICES="${WGR_SERVICES:-DataCollectorService,WGRSMSService}"

build() {
  dotnet build "$ROOT/WGRSite.slnx" -nologo -v quiet -clp:ErrorsOnly
}

layout() {
  rm -rf "$SITE"; mkdir -p "$SITE/bin"
  for part in 001_part 002_part 003_part; do
    find "$ROOT/$part/src" -maxdepth 1 \( -name '*.aspx' -o -name '*.master' -o -name '*.config' \) -exec cp {} "$SITE/" \;
    cp "$ROOT/$part/src/bin/Debug/net48/"*.dll "$SITE/bin/"
  done
  sed -i "s/127\.0\.0\.1,14330/127.0.0.1,$SQL_PORT/g" "$SITE/web.config"
}

stop() {
  for name in nginx fastcgi sqlserver; do
    pid=$(cat "$RUN/$name.pid" 2>/dev/null) || continue
    kill "$pid" 2>/dev/null || true; rm -f "$RUN/$name.pid"
  done
}

wait_port() {
  for _ in $(seq 1 100); do (echo > "/dev/tcp/127.0.0.1/$1") 2>/dev/null && return 0; sleep 0.2; done
  echo "nothing answers on port $1" >&2; return 1
}

start() {
  [ "${WGR_NO_BUILD:-}" = 1 ] || build
  layout
  mkdir -p "$DATA" "$RUN/tmp"
  # The pages' Windows folders, under the folder the site is started from: c:\WGRlog and C:\WGRLog
  # are one folder; C:\Inetpub\wwwroot\log is served at log/.
  mkdir -p c:/WGRlog c:/Inetpub/wwwroot/log
  [ -e C: ] || ln -s c: C:
  [ -e c:/WGRLog ] || ln -s WGRlog c:/WGRLog
  ln -sfn "$PWD/c:/Inetpub/wwwroot/log" "$SITE/log"
  stop
  mono "$ROOT/stubs/SqlServer/bin/Debug/net48/SqlServerStandIn.exe" "$SQL_PORT" "$DATA/wgrdata.db" "$ROOT/db/schema.sql" > "$RUN/sqlserver.log" 2>&1 &
  echo $! > "$RUN/sqlserver.pid"
  fastcgi-mono-server4 /applications=/:"$SITE" /socket=tcp:127.0.0.1:"$FCGI_PORT" /printlog=false > "$RUN/fastcgi.log" 2>&1 &
  echo $! > "$RUN/fastcgi.pid"
  sed -e "s#@RUN@#$RUN#g" -e "s#@SITE@#$SITE#g" -e "s#@HTTP_PORT@#$HTTP_PORT#g" -e "s#@FCGI_PORT@#$FCGI_PORT#g" "$ROOT/conf/nginx.conf" > "$RUN/nginx.conf"
  nginx -c "$RUN/nginx.conf" &
  echo $! > "$RUN/nginx.pid"
  wait_port "$SQL_PORT"; wait_port "$FCGI_PORT"; wait_port "$HTTP_PORT"
  echo "The site is at http://127.0.0.1:$HTTP_PORT/Default.aspx (Ctrl-C or ./run.sh stop ends it)"
}

case "${1:-start}" in
  build) build; layout ;;
  start) start; trap 'trap - INT TERM; stop; exit 0' INT TERM; wait ;;
  stop) stop ;;
  test) build; dotnet test "$ROOT/tests/Tests.vbproj" -nologo ;;
  *) echo "usage: $0 start|stop|test|build" >&2; exit 2 ;;
esac
