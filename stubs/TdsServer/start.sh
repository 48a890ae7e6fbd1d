#!/bin/bash
# Stand-in for SQL Server for this project's tries and tests: starts a PostgreSQL cluster and the TDS listener.
# Settings (environment): PGDATA_DIR (default /tmp/tds_pg), PG_PORT (default 54330), TDS_PORT (default 14330),
#   SA_LOGIN (default sa), SA_PASSWORD (default Sa_12345), TDS_DATABASES (space-separated databases to create, default testdb)
set -e
HERE="$(cd "$(dirname "$0")" && pwd)"
PGBIN="${PGBIN:-$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)}"
PGDATA_DIR="${PGDATA_DIR:-/tmp/tds_pg}"
PG_PORT="${PG_PORT:-54330}"
TDS_PORT="${TDS_PORT:-14330}"
SA_LOGIN="${SA_LOGIN:-sa}"
SA_PASSWORD="${SA_PASSWORD:-Sa_12345}"
TDS_DATABASES="${TDS_DATABASES-testdb}"
AS_PG=""; [ "$(id -u)" = 0 ] && AS_PG="runuser -u postgres --"

if [ ! -f "$PGDATA_DIR/PG_VERSION" ]; then
  mkdir -p "$PGDATA_DIR"; [ -n "$AS_PG" ] && chown postgres "$PGDATA_DIR"
  $AS_PG "$PGBIN/initdb" -D "$PGDATA_DIR" -A trust -U postgres -E UTF8 --locale=C.UTF-8 >"$PGDATA_DIR.initdb.log"
fi
# a lock file left by a server that is gone (the machine restarted; its number may now be another
# process's) makes the cluster look running, or keeps it from starting: drop it
for lock in "$PGDATA_DIR/postmaster.pid" "/tmp/.s.PGSQL.$PG_PORT.lock"; do
  pid="$(head -1 "$lock" 2>/dev/null)" || continue
  grep -aqs -- "$PGDATA_DIR" "/proc/$pid/cmdline" || rm -f "$lock"
done
if ! $AS_PG "$PGBIN/pg_ctl" -D "$PGDATA_DIR" status >/dev/null 2>&1; then
  $AS_PG "$PGBIN/pg_ctl" -D "$PGDATA_DIR" -l "$PGDATA_DIR.log" -w \
    -o "-c listen_addresses=127.0.0.1 -p $PG_PORT -k /tmp -c max_connections=200" start
fi
PSQL="$AS_PG $PGBIN/psql -h /tmp -p $PG_PORT -U postgres -v ON_ERROR_STOP=1 -q"
$PSQL -d postgres -c "DO \$\$ BEGIN IF NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname = lower('$SA_LOGIN')) THEN
  CREATE ROLE \"$(echo "$SA_LOGIN" | tr A-Z a-z)\" LOGIN SUPERUSER; END IF; END \$\$;"
$PSQL -d postgres -c "ALTER ROLE \"$(echo "$SA_LOGIN" | tr A-Z a-z)\" PASSWORD '$SA_PASSWORD'"
# host logins over TCP need the password from now on (local socket stays trust for the postgres user)
if ! grep -q '^host all all 127.0.0.1/32 scram' "$PGDATA_DIR/pg_hba.conf" 2>/dev/null; then
  $AS_PG sed -i 's/^host\(.*\)trust$/host\1scram-sha-256/' "$PGDATA_DIR/pg_hba.conf"
  $AS_PG "$PGBIN/pg_ctl" -D "$PGDATA_DIR" reload >/dev/null
fi
for db in $TDS_DATABASES; do
  db=$(echo "$db" | tr A-Z a-z)
  $AS_PG "$PGBIN/psql" -h /tmp -p "$PG_PORT" -d postgres -tAc "SELECT 1 FROM pg_database WHERE datname='$db'" | grep -q 1 \
    || $AS_PG "$PGBIN/createdb" -h /tmp -p "$PG_PORT" -O "$(echo "$SA_LOGIN" | tr A-Z a-z)" "$db"
done

DLL="$HERE/bin/Release/net10.0/TdsServer.dll"
if [ ! -f "$DLL" ] || [ -n "$(find "$HERE" -maxdepth 1 \( -name '*.vb' -o -name '*.vbproj' \) -newer "$DLL")" ]; then
  dotnet build "$HERE/TdsServer.vbproj" -c Release -nologo -v q >/tmp/tds_build.log 2>&1 || { cat /tmp/tds_build.log; exit 1; }
fi
LOG="${TDS_LOG:-/tmp/tds_server.log}"
# stop the listener that an earlier start left on this port (only that one: others may run on other ports)
PID_FILE="/tmp/tds_server_$TDS_PORT.pid"
if [ -f "$PID_FILE" ] && kill "$(cat "$PID_FILE")" 2>/dev/null; then
  for i in $(seq 1 50); do kill -0 "$(cat "$PID_FILE")" 2>/dev/null || break; sleep 0.1; done
fi
TDS_PORT="$TDS_PORT" PG_HOST=127.0.0.1 PG_PORT="$PG_PORT" TDS_SUPPORT_SQL="$HERE/mssql_support.sql" \
  nohup dotnet "$DLL" >"$LOG" 2>&1 &
PID=$!
echo "$PID" >"$PID_FILE"
for i in $(seq 1 50); do grep -q 'listening' "$LOG" 2>/dev/null && break; sleep 0.2; done
echo "TdsServer pid $PID, log $LOG, port $TDS_PORT (PostgreSQL port $PG_PORT, data $PGDATA_DIR, login $SA_LOGIN)"
