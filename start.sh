#!/usr/bin/env bash
# Installs what the site needs, builds it and serves it at http://127.0.0.1:$PORT/Default.aspx:
# PostgreSQL on 127.0.0.1, fastcgi-mono-server4 with src/ as the application, nginx in front.
# The database is made from db/schema.sql when it does not exist yet. With SQL files as arguments
# it is made anew from db/schema.sql and those files. ./stop.sh stops what this started.
set -euo pipefail
cd "$(dirname "$0")"
PORT=${PORT:-8080}
FASTCGI_PORT=${FASTCGI_PORT:-9000}
# The database, user and password that the connection string in src/Web.config names.
DB=docreg
export PGPASSWORD=docreg

packages="postgresql mono-devel mono-fastcgi-server4 nginx"
if ! dpkg -s $packages >/dev/null 2>&1; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y $packages
fi
dotnet build src/App.vbproj

mkdir -p run
[ -f run/nginx.pid ] && nginx -c "$PWD/run/nginx.conf" -s stop 2>/dev/null || true
[ -f run/fastcgi.pid ] && kill "$(cat run/fastcgi.pid)" 2>/dev/null || true
rm -f run/fastcgi.pid

version=$(ls /usr/lib/postgresql | sort -V | tail -n 1)
pg_lsclusters -h | grep -q "^$version main" || pg_createcluster "$version" main
if ! pg_ctlcluster "$version" main status >/dev/null 2>&1; then
    pg_ctlcluster "$version" main start
    echo "$version" > run/postgresql.started
fi
admin() { runuser -u postgres -- psql -qAtX -v ON_ERROR_STOP=1 "$@"; }
[ -n "$(admin -c "SELECT 1 FROM pg_roles WHERE rolname = '$DB'")" ] ||
    admin -c "CREATE ROLE $DB LOGIN PASSWORD '$PGPASSWORD'"
if [ $# -gt 0 ] || [ -z "$(admin -c "SELECT 1 FROM pg_database WHERE datname = '$DB'")" ]; then
    admin -c "DROP DATABASE IF EXISTS $DB WITH (FORCE)" -c "CREATE DATABASE $DB OWNER $DB"
    for file in db/schema.sql "$@"; do
        psql -qX -v ON_ERROR_STOP=1 -h 127.0.0.1 -U "$DB" -d "$DB" -f "$file"
    done
fi

fastcgi-mono-server4 --applications="/:$PWD/src" --socket="tcp:127.0.0.1:$FASTCGI_PORT" > run/fastcgi.log 2>&1 &
echo $! > run/fastcgi.pid
cat > run/nginx.conf <<CONF
pid $PWD/run/nginx.pid;
error_log $PWD/run/nginx.log;
events {}
http {
    access_log off;
    server {
        listen 127.0.0.1:$PORT;
        root $PWD/src;
        location / {
            include /etc/nginx/fastcgi.conf;
            fastcgi_param PATH_INFO "";
            fastcgi_pass 127.0.0.1:$FASTCGI_PORT;
        }
    }
}
CONF
nginx -c "$PWD/run/nginx.conf"

for _ in $(seq 60); do
    curl -sf -o /dev/null "http://127.0.0.1:$PORT/About.aspx" && break
    sleep 1
done
echo "The site is at http://127.0.0.1:$PORT/Default.aspx"
