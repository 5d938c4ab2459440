#!/usr/bin/env bash
# Installs what is missing (as root, from Debian's packages), loads db/schema.sql into a fresh
# database, builds, and serves src/ at http://127.0.0.1:8080/ in the background.
set -euo pipefail
cd "$(dirname "$0")"
if ! command -v fastcgi-mono-server4 nginx mariadb >/dev/null; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y mono-fastcgi-server4 nginx mariadb-server
fi
service mariadb start
mariadb <<'SQL'
DROP DATABASE IF EXISTS materialyield;
CREATE DATABASE materialyield CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'yield'@'localhost' IDENTIFIED BY 'yield';
GRANT ALL ON materialyield.* TO 'yield'@'localhost';
SQL
mariadb materialyield < db/schema.sql
dotnet build src/ManageMaterialYield.vbproj
./stop.sh
mkdir -p run
nohup fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:9000 > run/fastcgi.log 2>&1 &
echo $! > run/fastcgi.pid
nginx -p "$PWD" -c deploy/nginx.conf
for _ in $(seq 60); do curl -sf -o /dev/null http://127.0.0.1:8080/ && break; sleep 1; done
echo "Serving http://127.0.0.1:8080/"
