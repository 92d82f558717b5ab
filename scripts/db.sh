#!/bin/bash
# MT0404 のデータベース (PostgreSQL) を 127.0.0.1:54304 に起動し、無ければスキーマを作る。
# 引数にSQLファイルを渡すと、そのデータも読み込む (例: tests/data.sql)
set -e
cd "$(dirname "$0")/.."
PGBIN=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)
PGDATA=${MT0404_PGDATA:-/tmp/mt0404-pg}
PORT=54304
run() { if [ "$(id -u)" = 0 ]; then su postgres -s /bin/bash -c "$1"; else bash -c "$1"; fi; }
if [ ! -s "$PGDATA/PG_VERSION" ]; then
    mkdir -p "$PGDATA"
    [ "$(id -u)" = 0 ] && chown postgres "$PGDATA"
    run "'$PGBIN/initdb' -D '$PGDATA' -A trust -U mt0404 -E UTF8 --locale=C.UTF-8" > /dev/null
fi
if ! run "'$PGBIN/pg_ctl' -D '$PGDATA' status" > /dev/null 2>&1; then
    run "'$PGBIN/pg_ctl' -D '$PGDATA' -w -l '$PGDATA/log' -o \"-p $PORT -k /tmp -c listen_addresses=127.0.0.1\" start" > /dev/null
fi
PSQL="psql -h 127.0.0.1 -p $PORT -U mt0404 -v ON_ERROR_STOP=1 -q"
if ! $PSQL -d postgres -tAc "SELECT 1 FROM pg_database WHERE datname='mt0404'" | grep -q 1; then
    $PSQL -d postgres -c "CREATE DATABASE mt0404"
    $PSQL -d mt0404 -f src/DB/schema.sql
fi
for f in "$@"; do $PSQL -d mt0404 -f "$f"; done
