#!/bin/bash
# Serves 003_Html5Asp's example page (003_Html5Asp/example/Default.aspx) with Debian's
# fastcgi-mono-server4 (on 127.0.0.1:9081) behind nginx on http://127.0.0.1:8081/ .
# Builds 003 if its DLL is missing and copies it into example/bin. Run files go to RUN
# (default /tmp/html5example). "html5example.sh stop" stops both servers.
set -e
ROOT=$(cd "$(dirname "$0")/.." && pwd)
EX=$ROOT/003_Html5Asp/example
RUN=${RUN:-/tmp/html5example}
DLL=$ROOT/003_Html5Asp/src/bin/Debug/net48/Html5Asp.dll
mkdir -p "$RUN"
[ -f "$RUN/nginx.pid" ] && kill "$(cat "$RUN/nginx.pid")" 2>/dev/null || true
[ -f "$RUN/fastcgi.pid" ] && kill "$(cat "$RUN/fastcgi.pid")" 2>/dev/null || true
rm -f "$RUN/nginx.pid" "$RUN/fastcgi.pid"
[ "$1" = stop ] && exit 0
[ -f "$DLL" ] || dotnet build -nologo -v q "$ROOT/003_Html5Asp/src/Html5Asp.vbproj"
mkdir -p "$EX/bin" && cp "$DLL" "$EX/bin/"
nohup fastcgi-mono-server4 --applications=/:"$EX" --socket=tcp:127.0.0.1:9081 \
  --logfile="$RUN/fastcgi.log" > "$RUN/fastcgi.out" 2>&1 &
echo $! > "$RUN/fastcgi.pid"
cat > "$RUN/nginx.conf" <<CONF
daemon on;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events { worker_connections 64; }
http {
  access_log $RUN/nginx-access.log;
  client_body_temp_path $RUN/body; fastcgi_temp_path $RUN/fastcgi; proxy_temp_path $RUN/proxy;
  uwsgi_temp_path $RUN/uwsgi; scgi_temp_path $RUN/scgi;
  server {
    listen 127.0.0.1:8081;
    root $EX;
    index Default.aspx;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_index Default.aspx;
      fastcgi_pass 127.0.0.1:9081;
    }
  }
}
CONF
nginx -c "$RUN/nginx.conf"
for i in $(seq 1 60); do (exec 3<>/dev/tcp/127.0.0.1/9081) 2>/dev/null && break; sleep 0.5; done
echo "Html5Asp example: http://127.0.0.1:8081/Default.aspx"
