#!/usr/bin/env bash
# Starts the database side of BizCardWEB on 127.0.0.1: MariaDB on port 3307 and, in front of it,
# the SQL Server stand-in (stubs/SqlServer) on port 1433, where the application's ODBC DSN points.
# The database "bizcard" is dropped and made again from db/schema.sql and db/seed.sql at each start.
# Usage: db/start-db.sh [start|stop]
set -euo pipefail
ROOT=$(cd "$(dirname "$0")/.." && pwd)
RUN=${BIZCARD_DB_DIR:-$ROOT/.run/mariadb}
DB_PORT=${BIZCARD_DB_PORT:-3307}
PORT=${BIZCARD_SQLSERVER_PORT:-1433}
DB_NAME=bizcard
DB_USER=bizcard
DB_PASS=${BIZCARD_DB_PASS:-bizcard}
SOCK=$RUN/mysqld.sock

. "$ROOT/lib.sh"

stop() {
  stop_pid "$RUN/sqlserver.pid"
  stop_pid "$RUN/mysqld.pid"
}

if [ "${1:-start}" = "stop" ]; then stop; exit 0; fi
stop
mkdir -p "$RUN"
# The ODBC driver the DSN names (Debian's, with its UTF-16 length count mended).
"$ROOT/db/odbc-driver.sh"

cat > "$RUN/my.cnf" <<CNF
[mysqld]
datadir=$RUN/data
port=$DB_PORT
bind-address=127.0.0.1
socket=$SOCK
pid-file=$RUN/mysqld.pid
log-error=$RUN/mysqld.err
skip-ssl
skip-name-resolve
sql_mode=NO_BACKSLASH_ESCAPES,NO_ENGINE_SUBSTITUTION
character-set-server=utf8mb4
collation-server=utf8mb4_general_ci
lower_case_table_names=1
max_connections=500
CNF

if [ ! -d "$RUN/data/mysql" ]; then
  mariadb-install-db --defaults-file="$RUN/my.cnf" --user=root --skip-test-db >"$RUN/install.log" 2>&1
fi
mariadbd --defaults-file="$RUN/my.cnf" --user=root >/dev/null 2>&1 &
for _ in $(seq 1 120); do
  mariadb-admin --socket="$SOCK" -uroot ping >/dev/null 2>&1 && break
  sleep 0.5
done
mariadb-admin --socket="$SOCK" -uroot ping >/dev/null 2>&1 || { tail -20 "$RUN/mysqld.err" >&2; exit 1; }

sql() { mariadb --socket="$SOCK" -uroot "$@"; }
sql <<SQL
DROP DATABASE IF EXISTS $DB_NAME;
CREATE DATABASE $DB_NAME CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
CREATE OR REPLACE USER '$DB_USER'@'127.0.0.1' IDENTIFIED BY '$DB_PASS';
CREATE OR REPLACE USER '$DB_USER'@'localhost' IDENTIFIED BY '$DB_PASS';
GRANT ALL PRIVILEGES ON $DB_NAME.* TO '$DB_USER'@'127.0.0.1';
GRANT ALL PRIVILEGES ON $DB_NAME.* TO '$DB_USER'@'localhost';
SQL
for f in schema.sql seed.sql; do
  if [ -f "$ROOT/db/$f" ]; then sql --default-character-set=utf8mb4 "$DB_NAME" < "$ROOT/db/$f"; fi
done

dotnet build "$ROOT/stubs/SqlServer/SqlServer.vbproj" -nologo -v q -c Release -o "$RUN/sqlserver" >"$RUN/sqlserver-build.log" 2>&1 \
  || { cat "$RUN/sqlserver-build.log" >&2; exit 1; }
nohup mono "$RUN/sqlserver/SqlServer.exe" "$PORT" "$DB_PORT" >"$RUN/sqlserver.log" 2>&1 &
echo $! > "$RUN/sqlserver.pid"
wait_port "$PORT"
echo "MariaDB on 127.0.0.1:$DB_PORT, SQL Server stand-in on 127.0.0.1:$PORT (database $DB_NAME, user $DB_USER)"
