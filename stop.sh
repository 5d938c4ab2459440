#!/usr/bin/env bash
# Stops the nginx and fastcgi-mono-server4 that start.sh started.
cd "$(dirname "$0")"
[ -f run/nginx.pid ] && nginx -p "$PWD" -c deploy/nginx.conf -s stop
[ -f run/fastcgi.pid ] && kill "$(cat run/fastcgi.pid)" 2>/dev/null
rm -f run/fastcgi.pid
exit 0
