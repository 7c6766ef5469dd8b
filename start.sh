#!/usr/bin/env bash
# Builds the site and serves it on http://127.0.0.1:PORT/ (default 8080) through nginx and
# fastcgi-mono-server4 until Ctrl-C, which stops both. The database is made on first use.
set -euo pipefail
PORT="${1:-8080}"
ROOT="$(cd "$(dirname "$0")" && pwd)"
RUN="$ROOT/.run/$PORT"
mkdir -p "$RUN"
dotnet build "$ROOT/src/WELNONO.vbproj" -nologo -v q

USER_LINE=""
[ "$(id -u)" = 0 ] && USER_LINE="user root;"
cat > "$RUN/nginx.conf" <<CONF
$USER_LINE
worker_processes 1;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events { worker_connections 64; }
http {
    access_log $RUN/nginx-access.log;
    client_body_temp_path $RUN/body;
    fastcgi_temp_path $RUN/fastcgi;
    proxy_temp_path $RUN/proxy;
    uwsgi_temp_path $RUN/uwsgi;
    scgi_temp_path $RUN/scgi;
    server {
        listen 127.0.0.1:$PORT;
        root $ROOT/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
            fastcgi_pass unix:$RUN/fcgi.sock;
        }
    }
}
CONF

rm -f "$RUN/fcgi.sock"
fastcgi-mono-server4 --applications=/:"$ROOT/src" --socket=unix --filename="$RUN/fcgi.sock" --printlog=false > "$RUN/fastcgi.log" 2>&1 &
MONO_PID=$!
nginx -c "$RUN/nginx.conf" -g 'daemon off;' &
NGINX_PID=$!
trap 'kill $NGINX_PID $MONO_PID 2>/dev/null; wait 2>/dev/null; exit 0' INT TERM
echo "WELNONO on http://127.0.0.1:$PORT/UI_login.aspx (Ctrl-C stops)"
wait
