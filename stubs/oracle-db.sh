#!/usr/bin/env bash
# Stand-in for the Oracle server: a PostgreSQL 15 server on localhost, at the port, user, password
# and database that OutMstDataTool/src/setting.xml names, with OutMstDataTool/db/schema.sql
# loaded. Run as root; the server itself runs as the postgres user. Its data folder is outside the
# source tree (OUTMST_PGDATA, /var/tmp/outmstdata-pg by default).
#   oracle-db.sh [start]   make the cluster when missing, start it when down, load the schema
#   oracle-db.sh stop      stop it
set -eu
here=$(cd "$(dirname "$0")" && pwd)
main=$here/../OutMstDataTool
data=${OUTMST_PGDATA:-/var/tmp/outmstdata-pg}
bin=/usr/lib/postgresql/15/bin
key() { sed -n "s:.*<$1>\(.*\)</$1>.*:\1:p" "$main/src/setting.xml"; }
source=$(key Source)                       # host:port/database
port=${source#*:}; port=${port%%/*}; db=${source##*/}
user=$(key UserID); export PGPASSWORD; PGPASSWORD=$(key Password)
pg() { runuser -u postgres -- "$@"; }
if [ "${1:-start}" = stop ]; then
  pg "$bin/pg_ctl" -D "$data" status >/dev/null 2>&1 || exit 0
  pg "$bin/pg_ctl" -D "$data" -m fast -w stop >/dev/null; exit
fi
if [ ! -f "$data/PG_VERSION" ]; then
  pg mkdir -p "$data"
  pg "$bin/initdb" -D "$data" -U postgres --auth-local=trust --auth-host=scram-sha-256 >/dev/null
fi
if ! pg "$bin/pg_ctl" -D "$data" status >/dev/null 2>&1; then
  pg "$bin/pg_ctl" -D "$data" -l "$data/server.log" -w \
    -o "-p $port -k /tmp -c listen_addresses=localhost" start >/dev/null
fi
admin() { pg psql -h /tmp -p "$port" -U postgres -v ON_ERROR_STOP=1 -qtA "$@"; }
[ -n "$(admin -c "SELECT 1 FROM pg_roles WHERE rolname = '$user'")" ] ||
  admin -c "CREATE ROLE \"$user\" LOGIN PASSWORD '$PGPASSWORD'"
[ -n "$(admin -c "SELECT 1 FROM pg_database WHERE datname = '$db'")" ] ||
  admin -c "CREATE DATABASE \"$db\" OWNER \"$user\""
PGOPTIONS="-c client_min_messages=warning" psql -h localhost -p "$port" -U "$user" -d "$db" -v ON_ERROR_STOP=1 -q -f "$main/db/schema.sql"
