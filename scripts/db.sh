#!/usr/bin/env bash
# MariaDB for the project: scripts/db.sh start | create [NAME] | stop
# Runs its own server on 127.0.0.1:${MM_DB_PORT:-3307} with its data in .data/mariadb, and creates
# database NAME (default lanmetec) from SQLDBGenerate/src/MMDBScript.sql.
set -e
cd "$(dirname "$0")/.."
ROOT=$PWD
PORT=${MM_DB_PORT:-3307}
DATA=$ROOT/.data/mariadb
SOCK=$ROOT/.data/mariadb.sock
client() {
  if [ -S "$SOCK" ]; then mariadb --socket="$SOCK" -uroot "$@"; else mariadb -h127.0.0.1 -P"$PORT" -umm -pmm "$@"; fi
}
case "$1" in
start)
  command -v mariadbd >/dev/null || { apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mariadb-server >/dev/null; }
  if ! client -e "select 1" >/dev/null 2>&1; then
  if [ ! -d "$DATA/mysql" ]; then
    mkdir -p "$DATA"
    mariadb-install-db --no-defaults --user=root --datadir="$DATA" --auth-root-authentication-method=socket >/dev/null
  fi
  (mariadbd --no-defaults --user=root --datadir="$DATA" --socket="$SOCK" --bind-address=127.0.0.1 --port="$PORT" \
     --lower-case-table-names=1 --pid-file="$ROOT/.data/mariadb.pid" >"$ROOT/.data/mariadb.log" 2>&1 &)
  for i in $(seq 60); do client -e "select 1" >/dev/null 2>&1 && break; sleep 1; done
  fi
  if [ -S "$SOCK" ]; then client -e "DROP USER IF EXISTS ''@'localhost'; CREATE USER IF NOT EXISTS 'mm'@'%' IDENTIFIED BY 'mm'; GRANT ALL ON *.* TO 'mm'@'%';"; fi
  ;;
create)
  NAME=${2:-lanmetec}
  client -e "DROP DATABASE IF EXISTS \`$NAME\`; CREATE DATABASE \`$NAME\`;"
  client "$NAME" < SQLDBGenerate/src/MMDBScript.sql
  ;;
stop)
  [ -f "$ROOT/.data/mariadb.pid" ] && kill "$(cat "$ROOT/.data/mariadb.pid")" 2>/dev/null || true
  ;;
esac
