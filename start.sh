#!/bin/bash
# Starts the built site (src/, or SITE_ROOT) on http://127.0.0.1:PORT/ : nginx in front of
# fastcgi-mono-server4, both on 127.0.0.1, in the foreground until stopped.
# Usage: ./start.sh [PORT (8080)] [SITE_ROOT (src)]
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
port=${1:-${PORT:-8080}}
site=$(cd "${2:-$here/src}" && pwd)
fcgi_port=$((port + 1000))
run=$(mktemp -d)
trap 'kill $(jobs -p) 2>/dev/null; rm -rf "$run"' EXIT
[ "$(id -u)" = 0 ] && user="user root;" || user=""
cat > "$run/nginx.conf" <<CONF
$user
worker_processes 1;
pid $run/nginx.pid;
error_log $run/error.log;
events {}
http {
    include /etc/nginx/mime.types;
    access_log off;
    client_body_temp_path $run/body;
    fastcgi_temp_path $run/fastcgi;
    proxy_temp_path $run/proxy;
    uwsgi_temp_path $run/uwsgi;
    scgi_temp_path $run/scgi;
    server {
        listen 127.0.0.1:$port;
        root $site;
        location = /favicon.ico { return 204; }
        location /css/ {}
        location /img/ {}
        location /js/ { alias $here/node_modules/jquery/dist/; }
        location = /CSS/jquery.datetimepicker.css { alias $here/node_modules/jquery-datetimepicker/build/jquery.datetimepicker.min.css; }
        location / {
            fastcgi_pass 127.0.0.1:$fcgi_port;
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
        }
    }
}
CONF
fastcgi-mono-server4 /applications=/:"$site" /socket=tcp:127.0.0.1:$fcgi_port /printlog=False &
nginx -p "$run" -c "$run/nginx.conf" -g 'daemon off;' &
echo "Site: http://127.0.0.1:$port/DynHTMLForm.aspx"
wait -n
