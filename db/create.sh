#!/bin/sh
# Creates the campaign database from db/schema.sql (tables that exist are kept).
#   db/create.sh mysql        MariaDB: database solvonex, user solvonex/solvonex (as root, server running)
#   db/create.sh sqlite FILE  SQLite file that stands in for the MS Access .mdb
# The code's SQL was written for MySQL's old lax mode (e.g. '' or '12.5' into numbers), so the
# MariaDB server's sql_mode is set to that here; it lasts until the server restarts.
set -e
dir=$(dirname "$0")
case "$1" in
mysql)
    mysql -e "CREATE DATABASE IF NOT EXISTS solvonex;
        CREATE USER IF NOT EXISTS 'solvonex'@'localhost' IDENTIFIED BY 'solvonex';
        CREATE USER IF NOT EXISTS 'solvonex'@'127.0.0.1' IDENTIFIED BY 'solvonex';
        GRANT ALL PRIVILEGES ON solvonex.* TO 'solvonex'@'localhost';
        GRANT ALL PRIVILEGES ON solvonex.* TO 'solvonex'@'127.0.0.1';
        GRANT FILE ON *.* TO 'solvonex'@'localhost';
        GRANT FILE ON *.* TO 'solvonex'@'127.0.0.1';
        SET GLOBAL sql_mode = 'NO_ENGINE_SUBSTITUTION';"
    mysql solvonex < "$dir/schema.sql" ;;
sqlite)
    [ -n "$2" ] || { echo "usage: $0 sqlite FILE" >&2; exit 2; }
    sqlite3 "$2" < "$dir/schema.sql" ;;
*)
    echo "usage: $0 mysql | sqlite FILE" >&2; exit 2 ;;
esac
