#!/bin/bash
# Starts the stand-ins that tries and tests need, on this machine only (127.0.0.1):
#  - the SQL Server stand-in (PostgreSQL + stubs/TdsServer) with a fresh Subiekt database made by
#    stubs/SubiektDb/create_db.sh (dropped and made anew at each start);
#  - an SMTP server (Debian's python3-aiosmtpd) that keeps each message in a Maildir.
# Source it (". stubs/start-all.sh") to get the settings the tests read:
#   OBVIRIO_SQLSRV, OBVIRIO_SQLLOGIN, OBVIRIO_SQLPASS, OBVIRIO_SQLDB, OBVIRIO_SMTP_PORT, OBVIRIO_MAILDIR
ALL_HERE="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
export TDS_PORT="${TDS_PORT:-14330}" PG_PORT="${PG_PORT:-54330}" SA_LOGIN="${SA_LOGIN:-sa}" SA_PASSWORD="${SA_PASSWORD:-Sa_12345}"
export OBVIRIO_SQLSRV="127.0.0.1,$TDS_PORT" OBVIRIO_SQLLOGIN="$SA_LOGIN" OBVIRIO_SQLPASS="$SA_PASSWORD"
export OBVIRIO_SQLDB="${OBVIRIO_SQLDB:-subiekt_test}"
export OBVIRIO_SMTP_PORT="${OBVIRIO_SMTP_PORT:-2525}" OBVIRIO_MAILDIR="${OBVIRIO_MAILDIR:-/tmp/obvirio_maildir}"

# stop whatever still holds these ports, and only these (others may run stand-ins on other ports),
# e.g. a listener that knew the database before it was made anew
fuser -k -n tcp "$TDS_PORT" "$OBVIRIO_SMTP_PORT" "${OAUTH_PORT:-14380}" >/dev/null 2>&1 || true
TDS_DATABASES="" bash "$ALL_HERE/TdsServer/start.sh"
PGBIN_ALL="$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)"
runuser -u postgres -- "$PGBIN_ALL/dropdb" -h /tmp -p "$PG_PORT" --if-exists --force "$OBVIRIO_SQLDB"
bash "$ALL_HERE/SubiektDb/create_db.sh" "$OBVIRIO_SQLDB"

rm -rf "$OBVIRIO_MAILDIR"
nohup /usr/bin/python3 -m aiosmtpd -n -l "127.0.0.1:$OBVIRIO_SMTP_PORT" -c aiosmtpd.handlers.Mailbox "$OBVIRIO_MAILDIR" \
  >"/tmp/obvirio_smtp_$OBVIRIO_SMTP_PORT.log" 2>&1 &
for i in $(seq 1 50); do (echo > "/dev/tcp/127.0.0.1/$OBVIRIO_SMTP_PORT") 2>/dev/null && break; sleep 0.2; done
echo "SMTP stand-in on 127.0.0.1:$OBVIRIO_SMTP_PORT, messages in $OBVIRIO_MAILDIR"

# Outside services the program names, pointed at this machine: the time servers of the licence
# check (nothing answers there, so the time comes from SQL) and the sign-in stand-in.
export OBVIRIO_NTP_SERVERS="127.0.0.1" OBVIRIO_TIME_URL="http://127.0.0.1:9/"
# the new-version check at start (nothing answers there either: the status bar says so)
export OBVIRIO_UPDATE_URL="http://127.0.0.1:9/AktualneWersje.xml"
OAUTH_PORT="${OAUTH_PORT:-14380}"
export OBVIRIO_OAUTH_GOOGLE_AUTH_URL="http://127.0.0.1:$OAUTH_PORT/o/oauth2/v2/auth" \
  OBVIRIO_OAUTH_GOOGLE_TOKEN_URL="http://127.0.0.1:$OAUTH_PORT/token" \
  OBVIRIO_OAUTH_GOOGLE_USERINFO_URL="http://127.0.0.1:$OAUTH_PORT/v1/userinfo" \
  OBVIRIO_OAUTH_M365_AUTHORITY="http://127.0.0.1:$OAUTH_PORT/common"
OAUTH_EXE="$ALL_HERE/OAuthStandIn/bin/Debug/net48/OAuthStandIn.exe"
if [ -f "$OAUTH_EXE" ]; then
  nohup mono "$OAUTH_EXE" "$OAUTH_PORT" >/tmp/obvirio_oauth.log 2>&1 &
  echo "sign-in stand-in on 127.0.0.1:$OAUTH_PORT"
fi
