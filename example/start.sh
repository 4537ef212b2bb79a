#!/usr/bin/env bash
# Builds the example and serves it at http://127.0.0.1:${PORT:-8080}/ until stopped:
# Mono's fastcgi-mono-server4 (on the next port) runs the pages, nginx serves the script stand-ins of ../stubs at /scripts/.
# Extra arguments are more fastcgi applications, as VPATH:DIR (the tests serve their site so).
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
root=$(dirname "$here")
port=${PORT:-8080}
run=$(mktemp -d)
dotnet build "$here/Example.vbproj" -nologo -v q
apps="/:$here/"
for app in "$@"; do apps="$apps,$app"; done
cat > "$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid;
error_log $run/error.log;
events {}
http {
    access_log off;
    client_body_temp_path $run/body;
    fastcgi_temp_path $run/fastcgi;
    proxy_temp_path $run/proxy;
    uwsgi_temp_path $run/uwsgi;
    scgi_temp_path $run/scgi;
    include /etc/nginx/mime.types;
    charset utf-8;
    server {
        listen 127.0.0.1:$port;
        root $here;
        location /scripts/ { alias $root/stubs/; }
        location / {
            fastcgi_pass 127.0.0.1:$((port + 1));
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
        }
    }
}
CONF
fastcgi-mono-server4 /applications="$apps" /socket=tcp:127.0.0.1:$((port + 1)) &
fastcgi=$!
nginx -c "$run/nginx.conf" &
nginx=$!
trap 'kill $fastcgi $nginx 2>/dev/null || true; rm -rf "$run"' EXIT
trap 'exit 130' INT TERM
echo "Serving http://127.0.0.1:$port/"
wait $nginx
