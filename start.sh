#!/usr/bin/env bash
# Starts the search page: MariaDB (where it is not running) with the schema, the build,
# fastcgi-mono-server4 and nginx on 127.0.0.1:$PORT (default 8080). Run it again to restart the page.
set -e
cd "$(dirname "$0")"
PORT=${PORT:-8080}
FASTCGI_PORT=${FASTCGI_PORT:-9000}
run=$PWD/.run
mkdir -p "$run"

if ! mysqladmin ping >/dev/null 2>&1; then
    setsid mysqld_safe >"$run/mysqld.log" 2>&1 < /dev/null &
    for i in $(seq 60); do mysqladmin ping >/dev/null 2>&1 && break; sleep 1; done
fi
mysql -uroot < db/schema.sql

dotnet build src/App.vbproj -nologo -v q

[ -f "$run/nginx.pid" ] && nginx -c "$run/nginx.conf" -s stop 2>/dev/null || true
[ -f "$run/fastcgi.pid" ] && kill "$(cat "$run/fastcgi.pid")" 2>/dev/null || true
sleep 1
MONO_IOMAP=all setsid fastcgi-mono-server4 --applications=/:"$PWD/src" --socket=tcp:127.0.0.1:$FASTCGI_PORT \
    >"$run/fastcgi.log" 2>&1 < /dev/null &
echo $! > "$run/fastcgi.pid"

cat > "$run/nginx.conf" <<CONF
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events {}
http {
    access_log off;
    server {
        listen 127.0.0.1:$PORT;
        root $PWD/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
            fastcgi_pass 127.0.0.1:$FASTCGI_PORT;
        }
    }
}
CONF
nginx -c "$run/nginx.conf"

url="http://127.0.0.1:$PORT/SearchDocumentForPrintBarcode.aspx"
for i in $(seq 60); do curl -s -o /dev/null "$url" && break; sleep 1; done
echo "$url?LangID=2&StaffID=1&StaffRoleID=1&InvenID=1&documentTypeID=12&ROPOAction=0&requestFormID=PrintBarcode&DocumentID=0&DocumentShopID=0"
