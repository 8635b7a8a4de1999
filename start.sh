#!/usr/bin/env bash
# ./start.sh       installs what is missing, starts MariaDB, builds and serves the site on 127.0.0.1
# ./start.sh test  the same on a throwaway database, runs the tests, stops it all again
# Settings: FORMS_PORT (site), FORMS_FCGI_PORT, FORMS_DB_PORT and FORMS_DB_DIR (database folder).
set -eu
cd "$(dirname "$0")"
root=$PWD
mode=${1:-serve}
if [ "$mode" = test ]; then
  : "${FORMS_PORT:=18080}" "${FORMS_FCGI_PORT:=19000}" "${FORMS_DB_PORT:=13307}"
  FORMS_DB_DIR=${FORMS_DB_DIR:-$(mktemp -d /tmp/forms-test.XXXXXX)}
else
  : "${FORMS_PORT:=8080}" "${FORMS_FCGI_PORT:=9000}" "${FORMS_DB_PORT:=3307}" "${FORMS_DB_DIR:=$HOME/.forms-db}"
fi
export FORMS_PORT FORMS_DB_PORT
run=$FORMS_DB_DIR
mkdir -p "$run/tmp"

missing=""
for p in mono-devel mono-fastcgi-server4 nginx-light mariadb-server; do
  dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"
done
if [ -n "$missing" ]; then
  apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q --no-install-recommends $missing
fi

pids=""
stop() {
  [ -z "$pids" ] || kill $pids 2>/dev/null || true
  wait 2>/dev/null || true
  [ "$mode" != test ] || rm -rf "$run"
}
trap stop EXIT
trap 'exit 130' INT TERM

[ -d "$run/data" ] || mariadb-install-db --no-defaults --user=root --datadir="$run/data" \
  --auth-root-authentication-method=normal --skip-test-db >"$run/install.log"
mariadbd --no-defaults --user=root --datadir="$run/data" --socket="$run/db.sock" --port="$FORMS_DB_PORT" \
  --bind-address=127.0.0.1 --pid-file="$run/db.pid" --log-error="$run/db.err" \
  --character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci &
pids="$pids $!"
sql="mariadb --no-defaults -uroot --socket=$run/db.sock --default-character-set=utf8mb4"
for _ in $(seq 100); do mariadb-admin --no-defaults -uroot --socket="$run/db.sock" ping >/dev/null 2>&1 && break; sleep 0.2; done
$sql -e "CREATE DATABASE IF NOT EXISTS forms"
$sql forms <db/schema.sql

dotnet build src/App.vbproj -nologo -v q

PATH="$root/stubs:$PATH" fastcgi-mono-server4 /applications=/:"$root/src/" \
  /socket=tcp:127.0.0.1:"$FORMS_FCGI_PORT" >"$run/fastcgi.log" 2>&1 &
pids="$pids $!"
cat >"$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid;
error_log $run/nginx.err;
events {}
http {
  include /etc/nginx/mime.types;
  access_log off;
  charset utf-8;
  client_body_temp_path $run/tmp; fastcgi_temp_path $run/tmp; proxy_temp_path $run/tmp;
  uwsgi_temp_path $run/tmp; scgi_temp_path $run/tmp;
  server {
    listen 127.0.0.1:$FORMS_PORT;
    root $root/src;
    index default.aspx;
    location ~ \.(vb|vbproj|config|ascx)$ { return 404; }
    location ~ \.(aspx|axd)$ {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:$FORMS_FCGI_PORT;
    }
  }
}
CONF
nginx -c "$run/nginx.conf" &
pids="$pids $!"
url="http://127.0.0.1:$FORMS_PORT/"
for _ in $(seq 120); do curl -sf -o /dev/null "$url" && break; sleep 1; done

if [ "$mode" = test ]; then
  export FORMS_URL=$url
  set +e
  dotnet test tests/Tests.vbproj -nologo 2>&1 | tee "$run/test.log"
  rc=${PIPESTATUS[0]}
  set -e
  passed=$(grep -oE 'Passed: +[0-9]+' "$run/test.log" | tail -n 1 | grep -oE '[0-9]+' || echo 0)
  failed=$(grep -oE 'Failed: +[0-9]+' "$run/test.log" | tail -n 1 | grep -oE '[0-9]+' || echo 0)
  echo "$passed passed, $failed failed"
  exit "$rc"
fi
echo "The site is at $url (Ctrl-C stops it)"
wait
