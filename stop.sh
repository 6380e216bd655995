#!/usr/bin/env bash
# Stops what start.sh started: nginx, fastcgi-mono-server4 and, if it started it, PostgreSQL.
cd "$(dirname "$0")/run" 2>/dev/null || exit 0
[ -f nginx.pid ] && nginx -c "$PWD/nginx.conf" -s stop 2>/dev/null
[ -f fastcgi.pid ] && kill "$(cat fastcgi.pid)" && rm fastcgi.pid
[ -f postgresql.started ] && pg_ctlcluster "$(cat postgresql.started)" main stop && rm postgresql.started
exit 0
