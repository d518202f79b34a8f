#!/usr/bin/env bash
# ./run.sh start : build, start the whole stack and keep it up until Ctrl-C
# ./run.sh test  : build, start the stack, run the tests, stop it; ends with "N passed, N failed"
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$(pwd)
RUN=${RUN_DIR:-/tmp/reports-stack}
PG_BIN=$(ls -d /usr/lib/postgresql/*/bin | tail -n 1)
export MONO_IOMAP=all

wait_port() {
  for _ in $(seq 1 120); do
    (echo > "/dev/tcp/127.0.0.1/$1") 2>/dev/null && return 0
    sleep 0.5
  done
  echo "port $1 did not open" >&2
  return 1
}

build() {
  dotnet build Reports.slnx -nologo -v q
  dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v q -o "$RUN/sqlserver"
}

start_stack() {
  stop_stack
  mkdir -p "$RUN/nginx"
  rm -rf "$RUN/pg" && mkdir -p "$RUN/pg" && chown postgres "$RUN/pg"
  # PostgreSQL: the Reports database
  su postgres -c "$PG_BIN/initdb -D $RUN/pg/data -A trust -U postgres" > "$RUN/pg-init.log"
  su postgres -c "$PG_BIN/pg_ctl -D $RUN/pg/data -o '-p 54330 -k $RUN/pg -c listen_addresses=127.0.0.1' -l $RUN/pg/log -w start" > /dev/null
  psql -q -h 127.0.0.1 -p 54330 -U postgres -c 'CREATE DATABASE reports'
  psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -p 54330 -U postgres -d reports -f Database/schema.sql -f Database/sample.sql
  # SQL Server stand-in: TDS on 127.0.0.1:14330, handing the statements on to PostgreSQL
  SQLSTUB_LISTEN=127.0.0.1:14330 SQLSTUB_PG="Host=127.0.0.1;Port=54330;Database=reports;Username=postgres" \
    nohup dotnet "$RUN/sqlserver/SqlServer.dll" > "$RUN/sqlserver.log" 2>&1 &
  echo $! > "$RUN/sqlserver.pid"
  # ASP.NET host (with the vbnc shim on its PATH) and nginx in front of it
  PATH="$ROOT/stubs:$PATH" nohup fastcgi-mono-server4 --socket=tcp:127.0.0.1:9330 \
    --applications="/WebReportsApp:$ROOT/WebReportsApp,/App:$ROOT/App,/ArchiveRedirect:$ROOT/ArchiveRedirect" \
    > "$RUN/host.log" 2>&1 &
  echo $! > "$RUN/host.pid"
  nohup nginx -p "$RUN/nginx/" -c "$ROOT/stubs/nginx.conf" > "$RUN/nginx.log" 2>&1 &
  wait_port 14330 && wait_port 9330 && wait_port 8330
}

stop_stack() {
  for p in nginx host sqlserver; do
    [ -f "$RUN/$p.pid" ] && kill "$(cat "$RUN/$p.pid")" 2>/dev/null || true
    rm -f "$RUN/$p.pid"
  done
  [ -f "$RUN/nginx/nginx.pid" ] && kill "$(cat "$RUN/nginx/nginx.pid")" 2>/dev/null || true
  [ -d "$RUN/pg/data" ] && su postgres -c "$PG_BIN/pg_ctl -D $RUN/pg/data -m fast stop" > /dev/null 2>&1 || true
}

case "${1:-}" in
  start)
    build
    start_stack
    trap stop_stack EXIT
    echo "Serving http://127.0.0.1:8330/ (/WebReportsApp/, /App/, /ArchiveRedirect/); Ctrl-C stops"
    while sleep 3600; do :; done
    ;;
  test)
    build
    start_stack
    trap stop_stack EXIT
    set +e
    dotnet test Tests/Tests.vbproj --no-build -nologo 2>&1 | tee "$RUN/test.log"
    set -e
    failed=$(grep -oE 'Failed: +[0-9]+' "$RUN/test.log" | grep -oE '[0-9]+' | tail -n 1)
    passed=$(grep -oE 'Passed: +[0-9]+' "$RUN/test.log" | grep -oE '[0-9]+' | tail -n 1)
    echo "${passed:-0} passed, ${failed:-0} failed"
    [ "${failed:-1}" = 0 ] && [ "${passed:-0}" -gt 0 ]
    ;;
  stop)
    stop_stack
    ;;
  *)
    echo "usage: ./run.sh start|test|stop" >&2
    exit 2
    ;;
esac
