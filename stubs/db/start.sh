#!/usr/bin/env bash
# Stand-in for the Oracle server: starts PostgreSQL 15 on 127.0.0.1:5433 in a folder of its own
# (YD6011_PGDATA, default /tmp/yd6011-pg) and loads db/ and the sample data into a new database yd6011,
# owned by the user mate (password mate) that INI/Default.xml names.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
top=$(cd "$here/../.." && pwd)
bin=/usr/lib/postgresql/15/bin
data=${YD6011_PGDATA:-/tmp/yd6011-pg}
port=5433
as_pg() { if [ "$(id -u)" = 0 ]; then su postgres -s /bin/bash -c "$*"; else bash -c "$*"; fi; }
if ! as_pg "$bin/pg_ctl -D $data status" >/dev/null 2>&1; then
  rm -rf "$data" && mkdir -p "$data"
  [ "$(id -u)" = 0 ] && chown postgres "$data"
  as_pg "$bin/initdb -D $data -A trust -U postgres -E UTF8 --locale=C.UTF-8" >/dev/null
  as_pg "$bin/pg_ctl -D $data -o \"-p $port -k /tmp -c listen_addresses=127.0.0.1\" -l $data/log -w start" >/dev/null
fi
psql() { command psql -h 127.0.0.1 -p $port -U postgres -v ON_ERROR_STOP=1 -q "$@"; }
psql -d postgres -c "DROP DATABASE IF EXISTS yd6011 WITH (FORCE)" -c "DO \$\$BEGIN IF NOT EXISTS (SELECT FROM pg_roles WHERE rolname = 'mate') THEN CREATE ROLE mate LOGIN PASSWORD 'mate'; END IF; END\$\$" -c "CREATE DATABASE yd6011 OWNER mate"
PGUSER=mate command psql -h 127.0.0.1 -p $port -d yd6011 -v ON_ERROR_STOP=1 -q -f "$top/db/yd6011.sql" -f "$here/sample.sql"
echo "stand-in database ready on 127.0.0.1:$port"
