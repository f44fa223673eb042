#!/bin/bash
# Stand-in for the host's SQL Server: a private PostgreSQL 15 cluster with a fresh database
# (schema, shims, host tables, the plug-in's own DDL via SqlRunner, sample data).
# Usage: start.sh [stop]
set -e
cd "$(dirname "$0")"
BIN=/usr/lib/postgresql/15/bin
PORT=${TORTERIO_PGPORT:-55432}
DATA=${TORTERIO_PGDATA:-/tmp/garlaren-pgdata-$PORT}
DB=${TORTERIO_PGDB:-torterio}
PG() { runuser -u postgres -- "$@"; }
if [ "$1" = stop ]; then
  [ -f "$DATA/postmaster.pid" ] && PG $BIN/pg_ctl -D "$DATA" -m fast -w stop >/dev/null
  exit 0
fi
if [ ! -f "$DATA/PG_VERSION" ]; then
  mkdir -p "$DATA" && chown postgres "$DATA"
  PG $BIN/initdb -D "$DATA" -U postgres -A trust -E UTF8 --locale=C.UTF-8 >/dev/null
fi
if ! PG $BIN/pg_ctl -D "$DATA" status >/dev/null 2>&1; then
  PG $BIN/pg_ctl -D "$DATA" -w -l "$DATA/server.log" \
    -o "-p $PORT -c listen_addresses=localhost -k /tmp" start >/dev/null
fi
export PGOPTIONS="-c client_min_messages=warning"
SQL() { PG psql -q -X -o /dev/null -v ON_ERROR_STOP=1 -h localhost -p "$PORT" -U postgres "$@"; }
SQL -d postgres -c "DROP DATABASE IF EXISTS $DB WITH (FORCE)" -c "CREATE DATABASE $DB" \
  -c "ALTER DATABASE $DB SET search_path = dbo, public"
for f in schema.sql shims.sql host_tables.sql; do [ -f $f ] && SQL -d "$DB" < $f; done
CS="Host=localhost;Port=$PORT;Database=$DB;Username=postgres"
RUNNER=$(ls SqlRunner/bin/*/net48/SqlRunner.exe | head -1)
for f in ../../src/sql/*.sql; do mono "$RUNNER" "$CS" "$f"; done
SQL -d "$DB" < sample_data.sql
echo "$CS"
