#!/bin/bash
# Starts the web application 004_DalmeNex (site root 004_DalmeNex/src):
#  - start/services.sh: PostgreSQL, the SQL Server stand-in and, on first start, the database
#    BraveTraV2 made by SQLCMD from App_Data/BraveTraDataBaseScript.sql,
#  - the licence server's stand-in stubs/Activation on 127.0.0.1:8091 (always refuses),
#  - the mail server's stand-in stubs/SmtpPickup on 127.0.0.1:25 (writes each message into /tmp/DalmeNex/mail),
#  - fastcgi-mono-server4 for the site on 127.0.0.1:(PORT+1000), MONO_IOMAP=all,
#  - nginx on 127.0.0.1:PORT (default 8080) with its own configuration under /tmp/DalmeNex/PORT,
# then prints the URL. Builds DalmeNex.dll and the stand-in first when they are missing or older
# than their sources.
#   start/web.sh [--site DIR] [--port N]     start (does nothing more when already running)
#   start/web.sh stop [--port N]             stop what it started on that port
set -e
ROOT=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
SITE=$ROOT/004_DalmeNex/src
PORT=8080
ACTION=start
while [ $# -gt 0 ]; do
  case "$1" in
    stop) ACTION=stop ;;
    --site) SITE=$(cd "$2" && pwd); shift ;;
    --port) PORT=$2; shift ;;
    *) echo "usage: $0 [stop] [--site DIR] [--port N]" >&2; exit 2 ;;
  esac
  shift
done
FCGI_PORT=$((PORT + 1000))
ACT_PORT=8091
RUN=/tmp/DalmeNex/$PORT
export MONO_IOMAP=all

port_open() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }
stop_pid() { # pid file
  if [ -f "$1" ]; then kill "$(cat "$1")" 2>/dev/null || true; rm -f "$1"; fi
}

if [ "$ACTION" = stop ]; then
  [ -f "$RUN/nginx.pid" ] && nginx -c "$RUN/nginx.conf" -p "$RUN" -s stop 2>/dev/null || true
  stop_pid "$RUN/fastcgi.pid"
  for i in $(seq 1 20); do port_open "$FCGI_PORT" || port_open "$PORT" || break; sleep 0.5; done
  echo "stopped the site on 127.0.0.1:$PORT"
  exit 0
fi

bash "$ROOT/start/services.sh"

build_if_needed() { # project file, output file (SKIP_BUILD=1: use what is built)
  local proj=$1 out=$2 dir
  [ "${SKIP_BUILD:-}" = 1 ] && [ -f "$out" ] && return 0
  dir=$(dirname "$proj")
  if [ ! -f "$out" ] || [ -n "$(find "$dir" \( -name '*.vb' -o -name '*.vbproj' \) -newer "$out" -not -path '*/obj/*' -not -path '*/bin/*' | head -1)" ]; then
    dotnet build "$proj" -nologo -v q -clp:ErrorsOnly
  fi
}
build_if_needed "$ROOT/004_DalmeNex/src/DalmeNex.vbproj" "$ROOT/004_DalmeNex/src/bin/DalmeNex.dll"
build_if_needed "$ROOT/stubs/Activation/Activation.vbproj" "$ROOT/stubs/Activation/bin/Debug/net10.0/Activation.dll"
build_if_needed "$ROOT/stubs/SmtpPickup/SmtpPickup.vbproj" "$ROOT/stubs/SmtpPickup/bin/Debug/net10.0/SmtpPickup.dll"

mkdir -p "$RUN/tmp" "$RUN/logs" /tmp/DalmeNex/mail "$SITE/App_Data/Upload"
chmod 1777 "$RUN/tmp" /tmp/DalmeNex/mail

# the licence server's stand-in (one for every site on this machine)
if ! port_open "$ACT_PORT"; then
  setsid nohup dotnet "$ROOT/stubs/Activation/bin/Debug/net10.0/Activation.dll" "$ACT_PORT" \
    >> /tmp/DalmeNex/activation.log 2>&1 < /dev/null &
  echo $! > /tmp/DalmeNex/activation.pid
  for i in $(seq 1 30); do port_open "$ACT_PORT" && break; sleep 0.5; done
fi

# the mail server's stand-in: SMTP on 127.0.0.1:25 into the pickup folder Web.config names
if ! port_open 25; then
  setsid nohup dotnet "$ROOT/stubs/SmtpPickup/bin/Debug/net10.0/SmtpPickup.dll" 25 /tmp/DalmeNex/mail \
    >> /tmp/DalmeNex/smtp.log 2>&1 < /dev/null &
  for i in $(seq 1 30); do port_open 25 && break; sleep 0.5; done
fi

# time zones: the code names the Windows id "AUS Eastern Standard Time", which Mono looks up as a
# zoneinfo file; a zoneinfo folder with that name beside Debian's (TZDIR) lets the lookup find it
TZDIR=/tmp/DalmeNex/zoneinfo
if [ ! -e "$TZDIR/AUS Eastern Standard Time" ]; then
  mkdir -p "$TZDIR"
  for f in /usr/share/zoneinfo/*; do ln -sfn "$f" "$TZDIR/$(basename "$f")"; done
  ln -sfn /usr/share/zoneinfo/Australia/Sydney "$TZDIR/AUS Eastern Standard Time"
fi
export TZDIR

# Mono's ASP.NET behind FastCGI
if ! port_open "$FCGI_PORT"; then
  setsid nohup fastcgi-mono-server4 "/applications=/:$SITE/" "/socket=tcp:127.0.0.1:$FCGI_PORT" \
    /loglevels=Standard "/logfile=$RUN/fastcgi.log" > "$RUN/fastcgi.out" 2>&1 < /dev/null &
  echo $! > "$RUN/fastcgi.pid"
  for i in $(seq 1 60); do port_open "$FCGI_PORT" && break; sleep 0.5; done
fi

# nginx with its own configuration (not the system's default site)
cat > "$RUN/nginx.conf" <<EOF
worker_processes 1;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events { worker_connections 256; }
http {
  access_log $RUN/nginx-access.log;
  client_max_body_size 20m;
  client_body_temp_path $RUN/tmp/body;
  proxy_temp_path $RUN/tmp/proxy;
  fastcgi_temp_path $RUN/tmp/fastcgi;
  uwsgi_temp_path $RUN/tmp/uwsgi;
  scgi_temp_path $RUN/tmp/scgi;
  server {
    listen 127.0.0.1:$PORT;
    root $SITE;
    location = / { return 302 /Login.aspx; }
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_read_timeout 300s;
      fastcgi_pass 127.0.0.1:$FCGI_PORT;
    }
  }
}
EOF
if ! port_open "$PORT"; then
  nginx -c "$RUN/nginx.conf" -p "$RUN" -g 'daemon on;'
  for i in $(seq 1 20); do port_open "$PORT" && break; sleep 0.5; done
fi
port_open "$PORT" || { echo "nginx did not start; see $RUN/nginx-error.log" >&2; exit 1; }
echo "DalmeNex: http://127.0.0.1:$PORT/Login.aspx   (logs in $RUN)"
