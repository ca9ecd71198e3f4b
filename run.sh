#!/usr/bin/env bash
# Builds the site and serves it at http://127.0.0.1:$PORT/ (8080 unless PORT is set) with
# fastcgi-mono-server4 behind nginx, until Ctrl+C. "bash run.sh test" runs the tests against it instead.
set -eu
cd "$(dirname "$0")"
export PORT=${PORT:-8080}
dotnet build src/App.vbproj
dotnet build stubs/Stubs.vbproj
(cd src && npm ci --no-audit --no-fund)
run=$(mktemp -d)
trap 'kill $(jobs -p) 2>/dev/null; rm -rf "$run"' EXIT INT TERM
cat > "$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid;
error_log $run/error.log;
events {}
http {
  access_log off;
  server {
    listen 127.0.0.1:$PORT;
    root $PWD/src;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:$((PORT + 1));
    }
  }
}
CONF
fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:$((PORT + 1)) &
nginx -c "$run/nginx.conf" &
curl -sfo /dev/null --retry 60 --retry-connrefused --retry-delay 1 "http://127.0.0.1:$PORT/html/PageLoad.html"
echo "Serving http://127.0.0.1:$PORT/Login.aspx"
if [ "${1:-}" = test ]; then dotnet test tests; else wait; fi
