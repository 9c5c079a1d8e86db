#!/bin/bash
# Stand-in for the maker's central server (svCon: databases certification, cpm, test).
# A second MariaDB instance on 127.0.0.1:3108, root password literally <db-password>,
# holding the server tables the program reads. No rows are seeded: tests insert their own.
# Idempotent: when the instance already answers it is not started again.
set -e

DIR=/tmp/elrenor/server
PORT=3108
PASSWORD='<db-password>'
SOCK=$DIR/mysqld.sock
PID=$DIR/mysqld.pid
LOG=$DIR/mysqld.log

ping_server() {
    mariadb-admin --no-defaults -h127.0.0.1 -P$PORT -uroot "-p$PASSWORD" --connect-timeout=2 ping >/dev/null 2>&1
}

wait_ready() {
    for i in $(seq 1 60); do
        ping_server && return 0
        sleep 1
    done
    echo "server stand-in did not answer on port $PORT; see $LOG" >&2
    exit 1
}

if ping_server; then
    wait_ready
    exit 0
fi

mkdir -p "$DIR"
if [ ! -d "$DIR/data/mysql" ]; then
    mariadb-install-db --no-defaults --user=root --datadir="$DIR/data" --skip-test-db \
        --auth-root-authentication-method=socket >"$DIR/install.log" 2>&1
fi

setsid /usr/sbin/mariadbd --no-defaults --user=root --datadir="$DIR/data" \
    --bind-address=127.0.0.1 --port=$PORT --socket="$SOCK" --pid-file="$PID" \
    --log-error="$LOG" --character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci \
    --skip-name-resolve --max-allowed-packet=64M --sql-mode='' \
    </dev/null >/dev/null 2>&1 &

for i in $(seq 1 60); do
    mariadb-admin --no-defaults -S "$SOCK" -uroot --connect-timeout=2 ping >/dev/null 2>&1 && break
    sleep 1
done

mariadb --no-defaults -S "$SOCK" -uroot <<SQL
ALTER USER root@localhost IDENTIFIED VIA unix_socket OR mysql_native_password USING PASSWORD('$PASSWORD');
CREATE USER IF NOT EXISTS root@'127.0.0.1' IDENTIFIED VIA mysql_native_password USING PASSWORD('$PASSWORD');
GRANT ALL PRIVILEGES ON *.* TO root@'127.0.0.1' WITH GRANT OPTION;
FLUSH PRIVILEGES;

CREATE DATABASE IF NOT EXISTS certification DEFAULT CHARACTER SET utf8mb4;
CREATE DATABASE IF NOT EXISTS cpm DEFAULT CHARACTER SET utf8mb4;
CREATE DATABASE IF NOT EXISTS test DEFAULT CHARACTER SET utf8mb4;

CREATE TABLE IF NOT EXISTS certification.certificateform (
  cf_form VARCHAR(50) NOT NULL DEFAULT '',
  cf_version VARCHAR(50) NOT NULL DEFAULT '',
  cf_formname VARCHAR(100) NOT NULL DEFAULT '',
  cf_class VARCHAR(100) NOT NULL DEFAULT '',
  cf_jungji VARCHAR(10) NOT NULL DEFAULT '',
  cf_file LONGBLOB NULL DEFAULT NULL,
  PRIMARY KEY (cf_form, cf_version)
) DEFAULT CHARSET=utf8mb4;
SQL

# The other server tables have the layout of the program's own copies (src/Schema).
SCHEMA="$(dirname "$0")/../../src/Schema"
for t in certification.certificateattr certification.certificateattrsitem certification.certificateformattr cpm.versionlist test.pronew; do
    sed "s/@table/$t/" "$SCHEMA/${t#*.}.sql"
done | mariadb --no-defaults -S "$SOCK" -uroot

wait_ready
