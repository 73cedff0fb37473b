#!/usr/bin/env bash
# Starts the stand-in vendor server on this machine: MariaDB with the database of vendor-db.sql,
# and the host names that the program pings before it asks the server pointed at 127.0.0.1.
set -e
cd "$(dirname "$0")"
if ! mysqladmin ping --silent > /dev/null 2>&1; then
  service mariadb start >/dev/null
fi
mysql -u root < vendor-db.sql
for host in www.vendor.example www.license-server.example; do
  grep -q "^127\.0\.0\.1[[:space:]].*$host" /etc/hosts || echo "127.0.0.1 $host" >> /etc/hosts
done
