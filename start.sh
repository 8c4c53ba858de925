#!/bin/bash
# Builds WELNONO and serves src/ as the application at / through fastcgi-mono-server4 behind nginx,
# both on 127.0.0.1. The port is the setting WELNONO_PORT (default 8080); WELNONO_NOBUILD=1 skips the build.
set -e
cd "$(dirname "$0")"
ROOT=$(pwd)
PORT=${WELNONO_PORT:-8080}
if [ "$WELNONO_NOBUILD" != 1 ]; then
    dotnet build src/WELNONO.vbproj -nologo -v q
fi
RUN=$(mktemp -d /tmp/welnono.XXXXXX)
mkdir -p "$RUN/temp"
USERLINE=""
[ "$(id -u)" = 0 ] && USERLINE="user root;"
cat > "$RUN/nginx.conf" <<CONF
$USERLINE
daemon off;
worker_processes 1;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events { worker_connections 64; }
http {
    include /etc/nginx/mime.types;
    access_log off;
    client_body_temp_path $RUN/temp/body;
    fastcgi_temp_path $RUN/temp/fastcgi;
    proxy_temp_path $RUN/temp/proxy;
    uwsgi_temp_path $RUN/temp/uwsgi;
    scgi_temp_path $RUN/temp/scgi;
    server {
        listen 127.0.0.1:$PORT;
        root $ROOT/src;
        location ~* \.(js|css|png|gif|htm)$ { }
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
            fastcgi_pass unix:$RUN/fcgi.sock;
        }
    }
}
CONF
cleanup() { kill $(jobs -p) 2>/dev/null; wait 2>/dev/null; rm -rf "$RUN"; }
trap cleanup EXIT
trap 'exit 0' TERM INT
export MONO_IOMAP=all
fastcgi-mono-server4 /applications=/:"$ROOT/src/" /socket=unix:"$RUN/fcgi.sock" > "$RUN/fastcgi.log" 2>&1 &
nginx -c "$RUN/nginx.conf" -p "$RUN" &
echo "WELNONO is served at http://127.0.0.1:$PORT/UI_login.aspx"
wait
