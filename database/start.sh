#!/usr/bin/env bash
# Starts the private PostgreSQL cluster that stands in for SQL Server (127.0.0.1:5433) and (re)loads the schema.
# Inits the cluster if missing, starts it if not running; every step may be repeated. initdb and the server refuse
# root, so they run as the postgres user. ENTERPRISE_PGDIR sets where the cluster lives.
set -eu
here="$(cd "$(dirname "$0")" && pwd)"
D="${ENTERPRISE_PGDIR:-/tmp/enterprise-pg}"
BIN=/usr/lib/postgresql/15/bin
as_pg() { if [ "$(id -un)" = postgres ]; then "$@"; else runuser -u postgres -- "$@"; fi; }
mkdir -p "$D"; [ "$(id -u)" -ne 0 ] || chown postgres:postgres "$D"
if [ ! -f "$D/data/PG_VERSION" ]; then
  as_pg "$BIN/initdb" -D "$D/data" -U postgres --auth-local=trust --auth-host=scram-sha-256 -E UTF8 --locale=C.UTF-8 >/dev/null
fi
if ! as_pg "$BIN/pg_ctl" -D "$D/data" status >/dev/null 2>&1; then
  as_pg "$BIN/pg_ctl" -D "$D/data" -l "$D/server.log" -o "-p 5433 -k $D -c listen_addresses=127.0.0.1" -w start >/dev/null
fi
psql_() { as_pg psql -h "$D" -p 5433 -U postgres -v ON_ERROR_STOP=1 -q "$@"; }
psql_ -d postgres -tAc "SELECT 1 FROM pg_roles WHERE rolname='plus'" | grep -q 1 || psql_ -d postgres -c "CREATE ROLE plus LOGIN PASSWORD 'plus'"
psql_ -d postgres -c "ALTER ROLE plus SET search_path = dbo, public"
psql_ -d postgres -tAc "SELECT 1 FROM pg_database WHERE datname='bridevel_plus_base'" | grep -q 1 || psql_ -d postgres -c "CREATE DATABASE bridevel_plus_base OWNER plus"
# The scripts are read by this shell and piped in, so the postgres user needs no access to the checkout.
for f in "$here"/[0-9]*.sql; do PGOPTIONS="-c client_min_messages=warning" psql_ -d bridevel_plus_base < "$f"; done
