#!/bin/bash
# Starts what the programs and tests need, once (safe to call again):
#  - Debian's PostgreSQL 15 cluster "main" (the role postgres gets the password the stand-in uses),
#  - the SQL Server stand-in (stubs/SqlServer) on 127.0.0.1:${SQLSERVER_PORT:-1433} + SQL Browser on UDP 1434,
#    built first when needed, logging to /tmp/sqlserver-standin.log,
#  - builds stubs/SQLCMD (put stubs/SQLCMD on PATH to use it: export PATH="$ROOT/stubs/SQLCMD:$PATH"),
#  - makes the database BraveTraV2 from 004_DalmeNex/src/App_Data/BraveTraDataBaseScript.sql through SQLCMD
#    (as 002_SQLConfiguration does) when the database is missing or the script changed since it was loaded;
#    SQLCMD's output goes to /tmp/SQLOutput.txt.
set -e
ROOT=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
PORT=${SQLSERVER_PORT:-1433}
PGPASS=${SQLSERVER_PG_PASSWORD:-postgres}
LOG=/tmp/sqlserver-standin.log

port_open() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }

# PostgreSQL
if ! pg_lsclusters -h 2>/dev/null | grep -q '^15 *main .*online'; then
  pg_ctlcluster 15 main start || true
fi
for i in $(seq 1 30); do pg_isready -q -h 127.0.0.1 -p 5432 && break; sleep 1; done
runuser -u postgres -- psql -qXc "ALTER ROLE postgres PASSWORD '$PGPASS'" >/dev/null

# build the stand-ins when a source is newer than the output
build_if_needed() { # project dir, output dll
  local dir=$1 dll=$2
  if [ ! -f "$dll" ] || [ -n "$(find "$dir" \( -name '*.vb' -o -name '*.vbproj' -o -name '*.sql' \) -newer "$dll" -not -path '*/obj/*' -not -path '*/bin/*' | head -1)" ]; then
    dotnet build "$dir" -nologo -v q -clp:ErrorsOnly
  fi
}
build_if_needed "$ROOT/stubs/SQLCMD" "$ROOT/stubs/SQLCMD/bin/Debug/net10.0/SQLCMD.dll"

if port_open "$PORT"; then
  echo "SQL Server stand-in already listening on 127.0.0.1,$PORT"
else
  build_if_needed "$ROOT/stubs/SqlServer" "$ROOT/stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll"
  : > "$LOG"
  setsid nohup dotnet "$ROOT/stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll" --port "$PORT" \
    --pg "Host=127.0.0.1;Port=5432;Username=postgres;Password=$PGPASS" --log "$LOG" >>"$LOG" 2>&1 < /dev/null &
  for i in $(seq 1 60); do port_open "$PORT" && break; sleep 1; done
  if ! port_open "$PORT"; then echo "SQL Server stand-in did not start; see $LOG" >&2; exit 1; fi
  echo "SQL Server stand-in listening on 127.0.0.1,$PORT (log $LOG)"
fi

# the application's database, made by its own script (not with SERVICES_NO_DB=1: 002 makes it then)
SCRIPT="$ROOT/004_DalmeNex/src/App_Data/BraveTraDataBaseScript.sql"
STAMP="$ROOT/stubs/SqlServer/bin/BraveTraV2.sha256"
if [ -f "$SCRIPT" ] && [ -z "${SERVICES_NO_DB:-}" ]; then
  SUM=$(sha256sum "$SCRIPT" | cut -d' ' -f1)
  HAVE=$(runuser -u postgres -- psql -tAXc "SELECT 1 FROM pg_database WHERE datname = 'bravetrav2'")
  if [ "$HAVE" != "1" ] || [ "$(cat "$STAMP" 2>/dev/null)" != "$SUM" ]; then
    SQLCMD="$ROOT/stubs/SQLCMD/SQLCMD"
    "$SQLCMD" -S "127.0.0.1,$PORT" -Q "DROP DATABASE IF EXISTS BraveTraV2" >/dev/null
    "$SQLCMD" -S "127.0.0.1,$PORT" -i "$SCRIPT" -o /tmp/SQLOutput.txt
    if grep -q '^Msg ' /tmp/SQLOutput.txt; then
      echo "BraveTraDataBaseScript.sql reported errors (see /tmp/SQLOutput.txt):" >&2
      grep -A1 '^Msg ' /tmp/SQLOutput.txt | head -20 >&2
    fi
    echo "$SUM" > "$STAMP"
    echo "database BraveTraV2 loaded from BraveTraDataBaseScript.sql"
  fi
fi
exit 0
