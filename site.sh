#!/bin/bash
# ./site.sh: builds the page and serves it until stopped. ./site.sh test: the same, then runs the tests and stops.
set -e
root=$(cd "$(dirname "$0")" && pwd)
run=$root/.run
url='http://127.0.0.1:8080/SearchDocumentPrefinish.aspx?LangID=2&StaffID=1&StaffRoleID=1&requestFormID=PrefinishDocument&documentTypeID=12&InvenID=1'
packages="mono-fastcgi-server4 nginx-light mariadb-server curl"
if ! dpkg -s $packages >/dev/null 2>&1; then
    apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q $packages
fi
dotnet build "$root/src/App.vbproj" -nologo -v q
rm -rf "$run" && mkdir -p "$run"
trap 'kill $(jobs -p) 2>/dev/null; wait' EXIT
mariadb-install-db --no-defaults --datadir="$run/db" --user=root --skip-test-db >/dev/null
mariadbd --no-defaults --datadir="$run/db" --socket="$run/db.sock" --bind-address=127.0.0.1 --port=13306 --skip-name-resolve --user=root 2>"$run/db.log" &
until mariadb-admin --no-defaults --socket="$run/db.sock" ping >/dev/null 2>&1; do sleep 1; done
mariadb --no-defaults --socket="$run/db.sock" <"$root/db/inventory.sql"
MONO_IOMAP=all PATH="$root/stubs:$PATH" fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:19000 >"$run/mono.log" 2>&1 &
cat >"$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid;
events {}
http {
    server {
        listen 127.0.0.1:8080;
        root $root/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
            fastcgi_pass 127.0.0.1:19000;
        }
    }
}
CONF
nginx -p "$run" -e "$run/nginx.log" -c "$run/nginx.conf" &
for i in $(seq 120); do curl -so /dev/null -m 120 "$url" && break; sleep 1; done
echo "Open $url"
if [ "$1" = test ]; then
    dotnet test "$root/tests" -nologo
else
    wait
fi
