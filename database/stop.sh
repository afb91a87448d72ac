#!/usr/bin/env bash
# Stops the private PostgreSQL cluster that database/start.sh started.
set -eu
D="${ENTERPRISE_PGDIR:-/tmp/enterprise-pg}"
BIN=/usr/lib/postgresql/15/bin
as_pg() { if [ "$(id -un)" = postgres ]; then "$@"; else runuser -u postgres -- "$@"; fi; }
[ -f "$D/data/PG_VERSION" ] || exit 0
as_pg "$BIN/pg_ctl" -D "$D/data" status >/dev/null 2>&1 || exit 0
as_pg "$BIN/pg_ctl" -D "$D/data" -m fast -w stop >/dev/null
