#!/usr/bin/env bash
# Stops the site's nginx and fastcgi-mono-server4 that start.sh started.
cd "$(dirname "$0")"
[ -f run/nginx.pid ] && nginx -p "$PWD/run" -c "$PWD/host/nginx.conf" -s stop 2>/dev/null
[ -f run/fastcgi.pid ] && kill "$(cat run/fastcgi.pid)" 2>/dev/null
rm -f run/fastcgi.pid
exit 0
