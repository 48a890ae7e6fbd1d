#!/bin/bash
# Stand-in database for tries and tests: creates a PostgreSQL database holding the stand-in
# Subiekt GT schema subset (written from the program's own SQL), for the TdsServer listener.
# Usage: create_db.sh DBNAME        (the name is folded to lower case, as start.sh does)
# Applies ../TdsServer/mssql_support.sql, then subiekt_schema.sql, stopping at the first error.
# Settings (environment, as ../TdsServer/start.sh uses them):
#   PG_HOST (default /tmp, the server's socket directory; 127.0.0.1 works with PGPASSWORD set)
#   PG_PORT (default 54330), PG_USER (default postgres),
#   SA_LOGIN (default sa): the database owner when that role exists, so the listener's login owns it.
#   MSSQL_SUPPORT_SQL (default ../TdsServer/mssql_support.sql)
# Run as root, the commands run as the postgres system user (as start.sh does).
set -e
HERE="$(cd "$(dirname "$0")" && pwd)"
[ -n "$1" ] || { echo "usage: $0 DBNAME" >&2; exit 2; }
DB="$(echo "$1" | tr A-Z a-z)"
PGBIN="${PGBIN:-$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)}"
PG_HOST="${PG_HOST:-/tmp}"
PG_PORT="${PG_PORT:-54330}"
PG_USER="${PG_USER:-postgres}"
OWNER="$(echo "${SA_LOGIN:-sa}" | tr A-Z a-z)"
SUPPORT="${MSSQL_SUPPORT_SQL:-$HERE/../TdsServer/mssql_support.sql}"
SCHEMA="$HERE/subiekt_schema.sql"
[ -f "$SUPPORT" ] || { echo "missing $SUPPORT" >&2; exit 1; }
AS_PG=""; [ "$(id -u)" = 0 ] && AS_PG="runuser -u postgres --"
PSQL="$AS_PG $PGBIN/psql -h $PG_HOST -p $PG_PORT -U $PG_USER -v ON_ERROR_STOP=1 -q -X"

OWNER_OPT=""
if [ "$($PSQL -d postgres -tAc "SELECT 1 FROM pg_roles WHERE rolname = '$OWNER'")" = 1 ]; then
  OWNER_OPT="-O $OWNER"
fi
$AS_PG "$PGBIN/createdb" -h "$PG_HOST" -p "$PG_PORT" -U "$PG_USER" $OWNER_OPT "$DB"
# The objects are created as the owner, so the listener's login can change them. Files are
# read through stdin, so the postgres user needs no access to this folder.
[ -n "$OWNER_OPT" ] && export PGOPTIONS="-c role=$OWNER"
$PSQL -d "$DB" -1 <"$SUPPORT"
$PSQL -d "$DB" -1 <"$SCHEMA"
echo "database $DB created on $PG_HOST:$PG_PORT"
