#!/usr/bin/env bash
# Starts a PostgreSQL 15 server for MT2302 on 127.0.0.1:5432 (data in a temporary folder),
# creates the database mt2302 and loads db/schema.sql and, given "sample", tests/data/sample.sql.
set -eu
here=$(cd "$(dirname "$0")/.." && pwd)
bin=/usr/lib/postgresql/15/bin
data=${PGDATA_DIR:-/tmp/mt2302-pgdata}
if ! pg_isready -h 127.0.0.1 -p 5432 -q; then
  rm -rf "$data"; mkdir -p "$data"; chown postgres "$data"
  su postgres -c "$bin/initdb -D '$data' -U postgres -A trust -E UTF8 --locale=C.UTF-8" >/dev/null
  su postgres -c "$bin/pg_ctl -D '$data' -l '$data/log' -w -o \"-c listen_addresses=127.0.0.1 -k /tmp\" start" >/dev/null
fi
psql -h 127.0.0.1 -U postgres -qc "DROP DATABASE IF EXISTS mt2302" -c "CREATE DATABASE mt2302"
psql -h 127.0.0.1 -U postgres -d mt2302 -q -v ON_ERROR_STOP=1 -f "$here/db/schema.sql"
if [ "${1:-}" = sample ]; then
  psql -h 127.0.0.1 -U postgres -d mt2302 -q -v ON_ERROR_STOP=1 -f "$here/tests/data/sample.sql"
fi
