#!/bin/bash
# Starts the vendor server's replacement: MariaDB on this machine, loaded with schema.sql when its database is not there yet.
set -e
command -v mariadbd >/dev/null || apt-get install -y mariadb-server
if ! mariadb -e "select 1" >/dev/null 2>&1; then
  service mariadb start >/dev/null 2>&1 || (mkdir -p /run/mysqld && chown mysql /run/mysqld && (mysqld_safe >/dev/null 2>&1 &))
  for i in $(seq 60); do mariadb -e "select 1" >/dev/null 2>&1 && break; sleep 1; done
fi
mariadb -e "USE lawyer" 2>/dev/null || mariadb < "$(dirname "$0")/schema.sql"
