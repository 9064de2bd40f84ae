#!/usr/bin/env bash
# Builds both parts and serves the example site on http://localhost:$PORT/ (default 8080) with
# fastcgi-mono-server4 behind nginx, both on loopback, until stopped. Given a command, it runs
# that command while the site is up and stops the site after it, e.g. ./serve.sh dotnet test
set -e
cd "$(dirname "$0")"
PORT=${PORT:-8080}
ROOT=$PWD/001_TelerikWindowExamplesVB/src
RUN=$(mktemp -d)
dotnet build TelerikWindow.slnx
cat > "$RUN/nginx.conf" <<CONF
daemon off;
pid $RUN/nginx.pid;
error_log $RUN/error.log;
events {}
http {
  access_log off;
  client_body_temp_path $RUN; proxy_temp_path $RUN; fastcgi_temp_path $RUN; uwsgi_temp_path $RUN; scgi_temp_path $RUN;
  include /etc/nginx/mime.types;
  server {
    listen 127.0.0.1:$PORT;
    root $ROOT;
    location / {
      fastcgi_pass 127.0.0.1:$((PORT + 1));
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
    }
  }
}
CONF
fastcgi-mono-server4 --applications=/:"$ROOT" --socket=tcp:127.0.0.1:$((PORT + 1)) --printlog=false &
FASTCGI=$!
nginx -c "$RUN/nginx.conf" &
NGINX=$!
trap 'kill $NGINX $FASTCGI 2>/dev/null; rm -rf "$RUN"' EXIT
echo "Serving $ROOT on http://localhost:$PORT/"
if [ $# -eq 0 ]; then
  wait
else
  for i in $(seq 60); do curl -s -o /dev/null "http://localhost:$PORT/web.config" && break; sleep 1; done
  "$@"
fi
