#!/usr/bin/env bash
# Stand-in for the Oracle server: installs Debian's mariadb-server if it is missing, starts it on
# loopback, creates the database SAINYU (binary no-pad collation, as Oracle compares strings) and
# the user sainyu that the tests and the example connect as, and loads src/SAINYU.sql in Oracle
# mode. Running it again while the server runs is harmless.
set -euo pipefail
cd "$(dirname "$0")/.."
if ! command -v mariadbd >/dev/null; then
  apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y mariadb-server
fi
if ! mariadb-admin ping --silent >/dev/null 2>&1; then
  mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
  (mariadbd --user=mysql --bind-address=127.0.0.1 >/tmp/mariadb.log 2>&1 &)
  for i in $(seq 30); do mariadb-admin ping --silent >/dev/null 2>&1 && break; sleep 1; done
fi
mariadb <<'SQL'
CREATE DATABASE IF NOT EXISTS SAINYU CHARACTER SET utf8mb4 COLLATE utf8mb4_nopad_bin;
CREATE USER IF NOT EXISTS 'sainyu'@'localhost' IDENTIFIED BY 'sainyu';
GRANT ALL ON SAINYU.* TO 'sainyu'@'localhost';
SQL
mariadb SAINYU -e 'SELECT 1 FROM SAINYU LIMIT 0' 2>/dev/null ||
  mariadb --init-command="SET sql_mode = 'ORACLE'" SAINYU < src/SAINYU.sql
