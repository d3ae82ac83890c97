#!/bin/sh
# Stand-in for the Oracle server: starts MariaDB on 127.0.0.1 in its own data folder (no system
# service), creates the database and user that src/Ini.xml names, and loads db/schema.sql and the
# sample data (stubs/sample.sql) in ORACLE sql_mode.
# Usage: stubs/mariadb-start.sh [data folder] [port]    (defaults: .mariadb, 3307)
set -e
ROOT=$(cd "$(dirname "$0")/.." && pwd)
DATA=${1:-$ROOT/.mariadb}
PORT=${2:-3307}
SOCK=$DATA/mariadb.sock
if [ ! -d "$DATA/mysql" ]; then
  mkdir -p "$DATA"
  mariadb-install-db --user=root --datadir="$DATA" --auth-root-authentication-method=normal >/dev/null
fi
if ! mariadb-admin --socket="$SOCK" -uroot ping >/dev/null 2>&1; then
  mariadbd --user=root --datadir="$DATA" --socket="$SOCK" --bind-address=127.0.0.1 --port="$PORT" \
    --pid-file="$DATA/mariadb.pid" --log-error="$DATA/mariadb.err" &
  for i in $(seq 1 60); do
    mariadb-admin --socket="$SOCK" -uroot ping >/dev/null 2>&1 && break
    sleep 1
  done
fi
mariadb --socket="$SOCK" -uroot <<SQL
DROP DATABASE IF EXISTS h8412mt;
CREATE DATABASE h8412mt CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'h8412mt'@'127.0.0.1' IDENTIFIED BY 'h8412mt';
CREATE USER IF NOT EXISTS 'h8412mt'@'localhost' IDENTIFIED BY 'h8412mt';
GRANT ALL ON *.* TO 'h8412mt'@'127.0.0.1';
GRANT ALL ON *.* TO 'h8412mt'@'localhost';
SQL
{
  echo "SET sql_mode='ORACLE'; SET @IMGURL='$ROOT/stubs/images/';"
  cat "$ROOT/db/schema.sql" "$ROOT/stubs/sample.sql"
} | mariadb --socket="$SOCK" -uroot --default-character-set=utf8mb4 h8412mt
echo "MariaDB up on 127.0.0.1:$PORT (socket $SOCK)"
