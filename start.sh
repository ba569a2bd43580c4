#!/usr/bin/env bash
# Starts the site on 127.0.0.1:8080: MariaDB (when it isn't running), the database, its user and tables
# (when missing), the build, fastcgi-mono-server4 (ASP.NET on Mono) and nginx. Run as root.
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD
bash stop.sh
mysqladmin ping --silent >/dev/null 2>&1 || service mariadb start >/dev/null
mysql <<'SQL'
CREATE DATABASE IF NOT EXISTS inventory CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'inventory'@'127.0.0.1' IDENTIFIED BY 'inventory';
GRANT ALL ON inventory.* TO 'inventory'@'127.0.0.1';
SQL
mysql inventory < db/schema.sql
dotnet build src/App.vbproj -nologo -v q
mkdir -p run/tmp
MONO_IOMAP=all setsid fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:9000 > run/fastcgi.log 2>&1 &
echo $! > run/fastcgi.pid
nginx -p "$root/run" -c "$root/host/nginx.conf"
url="http://127.0.0.1:8080/PackingManagementSummary.aspx?InvenID=1&LangID=2&StaffID=2&StaffRoleID=2&DocumentTypeID=3"
for i in $(seq 60); do curl -sf -o /dev/null "$url" && break; sleep 1; done
echo "$url"
