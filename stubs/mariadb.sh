#!/usr/bin/env bash
# Stand-in for the Oracle server: a private MariaDB (Debian's mariadb-server) on 127.0.0.1, with
# the database and user of src/INI/初期設定.xml, the Oracle compatibility function and the schema.
# Usage: stubs/mariadb.sh start|stop   (idempotent)
set -e
here=$(cd "$(dirname "$0")" && pwd)
data=${SY0761_DB_DIR:-/tmp/sy0761-mariadb}
port=3406
sock=$data/mysqld.sock
sql() { mariadb --socket="$sock" -uroot "$@"; }
case "$1" in
start)
  if ! mariadb-admin --socket="$sock" -uroot ping >/dev/null 2>&1; then
    if [ ! -d "$data/mysql" ]; then
      mkdir -p "$data"
      mariadb-install-db --user=root --datadir="$data" --auth-root-authentication-method=socket >/dev/null
    fi
    mariadbd --user=root --datadir="$data" --socket="$sock" --port=$port --bind-address=127.0.0.1 \
      --pid-file="$data/mysqld.pid" --log-error="$data/error.log" --character-set-server=utf8mb4 >/dev/null 2>&1 &
    for _ in $(seq 60); do mariadb-admin --socket="$sock" -uroot ping >/dev/null 2>&1 && break; sleep 0.5; done
  fi
  sql -e "CREATE DATABASE IF NOT EXISTS sy0761 CHARACTER SET utf8mb4;
    CREATE USER IF NOT EXISTS 'sy0761'@'127.0.0.1' IDENTIFIED BY 'sy0761';
    GRANT ALL ON sy0761.* TO 'sy0761'@'127.0.0.1';"
  sql sy0761 < "$here/oracle-compat.sql"
  sql --default-character-set=utf8mb4 sy0761 < "$here/../src/db/schema.sql"
  ;;
stop)
  mariadb-admin --socket="$sock" -uroot shutdown 2>/dev/null || true
  ;;
*) echo "usage: $0 start|stop" >&2; exit 2 ;;
esac
