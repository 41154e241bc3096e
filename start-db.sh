#!/usr/bin/env bash
# Starts the SQL Server stand-in: a private MariaDB server in MSSQL mode, run from .mariadb/ in
# this checkout, with the metadata database dbo loaded afresh from src/schema.sql. Installs
# Debian's mariadb-server when it is missing. Prints the line that sets the connection string:
#   eval "$(bash start-db.sh)"
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
data=$here/.mariadb
# A short socket path, since a unix socket path may not exceed about 100 characters.
sock=/tmp/dbe-$(printf %s "$here" | md5sum | cut -c1-12).sock
if [ ! -x /usr/sbin/mariadbd ]; then
  { apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mariadb-server; } >&2
fi
if ! mariadb-admin --socket="$sock" -uroot ping >/dev/null 2>&1; then
  rm -rf "$data" && mkdir -p "$data"
  mariadb-install-db --no-defaults --datadir="$data/db" --user=root --auth-root-authentication-method=normal >"$data/install.log" 2>&1
  /usr/sbin/mariadbd --no-defaults --datadir="$data/db" --socket="$sock" --skip-networking --user=root \
    --pid-file="$data/mysqld.pid" --log-error="$data/error.log" --sql-mode=MSSQL --lower-case-table-names=1 \
    --character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci >/dev/null 2>&1 &
  for _ in $(seq 60); do
    mariadb-admin --socket="$sock" -uroot ping >/dev/null 2>&1 && break
    sleep 1
  done
fi
mariadb --socket="$sock" -uroot -e "DROP DATABASE IF EXISTS dbo; CREATE DATABASE dbo"
mariadb --socket="$sock" -uroot dbo <"$here/src/schema.sql"
echo "export DBE_CONNECTION_STRING='Server=$sock;Protocol=Unix;User ID=root;Database=dbo'"
