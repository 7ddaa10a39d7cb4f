#!/usr/bin/env bash
# Installs what the machine lacks (Mono, Xvfb, MariaDB, the ODBC drivers), registers the ODBC driver
# name the program's connection string asks for, starts MariaDB and creates the campaign database
# from db/schema.sql (user and password as in the shipped settings file).
set -euo pipefail
cd "$(dirname "$0")/.."
need=""
for p in mono-devel xvfb xauth mariadb-server odbc-mariadb unixodbc libsqliteodbc sqlite3; do
  dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null
fi
if ! grep -q "MySQL ODBC 3.51 Driver" /etc/odbcinst.ini; then
  printf '[MySQL ODBC 3.51 Driver]\nDescription=MariaDB Connector/ODBC under the name the program asks for\nDriver=libmaodbc.so\n' > /tmp/mysql-odbc.ini
  odbcinst -i -d -f /tmp/mysql-odbc.ini >/dev/null
fi
if ! mysqladmin ping >/dev/null 2>&1; then
  service mariadb start >/dev/null 2>&1 || (mysqld_safe >/dev/null 2>&1 &)
  for i in $(seq 1 30); do mysqladmin ping >/dev/null 2>&1 && break; sleep 1; done
fi
bash db/create.sh mysql
# the folders the shipped settings file names
mkdir -p /tmp/solvonex/missions /tmp/solvonex/logs /tmp/solvonex/cmdlogs
