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

CREATE TABLE IF NOT EXISTS certification.certificateattr (
  ca_attrcode VARCHAR(100) NOT NULL DEFAULT '',
  ca_attrname VARCHAR(100) NOT NULL DEFAULT '',
  ca_type VARCHAR(20) NOT NULL DEFAULT '',
  ca_encoding VARCHAR(10) NOT NULL DEFAULT '',
  ca_base VARCHAR(255) NOT NULL DEFAULT '',
  ca_length INT NOT NULL DEFAULT 0,
  ca_basetext TEXT NOT NULL DEFAULT '',
  ca_button VARCHAR(10) NOT NULL DEFAULT '',
  ca_multiline VARCHAR(10) NOT NULL DEFAULT '',
  ca_negdigit INT NOT NULL DEFAULT 0,
  ca_textinput VARCHAR(10) NOT NULL DEFAULT '',
  ca_width INT NOT NULL DEFAULT 0,
  ca_height INT NOT NULL DEFAULT 0,
  ca_etc1 VARCHAR(255) NOT NULL DEFAULT '',
  ca_etc2 VARCHAR(255) NOT NULL DEFAULT '',
  PRIMARY KEY (ca_attrcode)
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS certification.certificateattrsitem (
  cai_attrcode VARCHAR(100) NOT NULL DEFAULT '',
  cai_seq INT NOT NULL DEFAULT 0,
  cai_item TEXT NOT NULL DEFAULT '',
  PRIMARY KEY (cai_attrcode, cai_seq)
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS certification.certificateform (
  cf_form VARCHAR(50) NOT NULL DEFAULT '',
  cf_version VARCHAR(50) NOT NULL DEFAULT '',
  cf_formname VARCHAR(100) NOT NULL DEFAULT '',
  cf_class VARCHAR(100) NOT NULL DEFAULT '',
  cf_jungji VARCHAR(10) NOT NULL DEFAULT '',
  cf_file LONGBLOB NULL DEFAULT NULL,
  PRIMARY KEY (cf_form, cf_version)
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS certification.certificateformattr (
  cfa_form VARCHAR(50) NOT NULL DEFAULT '',
  cfa_version VARCHAR(50) NOT NULL DEFAULT '',
  cfa_seq INT NOT NULL DEFAULT 0,
  cfa_formname VARCHAR(100) NOT NULL DEFAULT '',
  cfa_attrcode VARCHAR(100) NOT NULL DEFAULT '',
  cfa_index VARCHAR(10) NOT NULL DEFAULT '',
  cfa_attrname VARCHAR(100) NOT NULL DEFAULT '',
  cfa_type VARCHAR(20) NOT NULL DEFAULT '',
  cfa_encoding VARCHAR(10) NOT NULL DEFAULT '',
  cfa_row INT NOT NULL DEFAULT 0,
  cfa_col INT NOT NULL DEFAULT 0,
  cfa_size INT NOT NULL DEFAULT 0,
  cfa_maxrows INT NOT NULL DEFAULT 0,
  cfa_caltype VARCHAR(20) NOT NULL DEFAULT '',
  cfa_calculation TEXT NOT NULL DEFAULT '',
  PRIMARY KEY (cfa_form, cfa_version, cfa_seq)
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS cpm.versionlist (
  vl_version VARCHAR(20) NOT NULL DEFAULT '',
  PRIMARY KEY (vl_version)
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS test.pronew (
  pro_index VARCHAR(50) NOT NULL DEFAULT '',
  pro_code VARCHAR(50) NOT NULL DEFAULT '',
  pro_group VARCHAR(100) NOT NULL DEFAULT '',
  pro_subgroup VARCHAR(100) NOT NULL DEFAULT '',
  pro_myung VARCHAR(100) NOT NULL DEFAULT '',
  pro_seq INT NOT NULL DEFAULT 0,
  pro_groupseq INT NOT NULL DEFAULT 0,
  pro_subgroupseq INT NOT NULL DEFAULT 0,
  pro_remark VARCHAR(255) NOT NULL DEFAULT '',
  pro_hanbang VARCHAR(10) NOT NULL DEFAULT '',
  pro_kind VARCHAR(10) NOT NULL DEFAULT '',
  pro_dismenu VARCHAR(10) NOT NULL DEFAULT '',
  pro_dislogin VARCHAR(10) NOT NULL DEFAULT '',
  pro_etc1 VARCHAR(255) NOT NULL DEFAULT '',
  pro_etc2 VARCHAR(255) NOT NULL DEFAULT '',
  pro_etc3 VARCHAR(255) NOT NULL DEFAULT '',
  pro_etc4 VARCHAR(255) NOT NULL DEFAULT '',
  pro_etc5 VARCHAR(255) NOT NULL DEFAULT '',
  PRIMARY KEY (pro_code)
) DEFAULT CHARSET=utf8mb4;
SQL

wait_ready
