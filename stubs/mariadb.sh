#!/bin/bash
# Starts (if needed) a private MariaDB for the ADODB stand-in and loads the SCOTT sample schema.
set -euo pipefail

DIR="${SLP_DB_DIR:-/tmp/sqlloaderplus-db}"
PORT="${SLP_DB_PORT:-3307}"
HERE="$(cd "$(dirname "$0")" && pwd)"
SOCK="$DIR/sock"

ping_db() { mariadb-admin --no-defaults --user=root --socket="$SOCK" ping >/dev/null 2>&1; }

if ! ping_db; then
    if [ ! -d "$DIR/mysql" ]; then
        mkdir -p "$DIR"
        mariadb-install-db --no-defaults --user=root --datadir="$DIR" >"$DIR/install.log" 2>&1 \
            || { echo "mariadb-install-db failed, see $DIR/install.log" >&2; exit 1; }
    fi
    nohup mariadbd --no-defaults --user=root --datadir="$DIR" --socket="$SOCK" \
        --pid-file="$DIR/mariadbd.pid" --log-error="$DIR/error.log" \
        --port="$PORT" --bind-address=127.0.0.1 >/dev/null 2>&1 &
    PID=$!
    for _ in $(seq 1 60); do
        ping_db && break
        kill -0 "$PID" 2>/dev/null || break
        sleep 0.5
    done
    ping_db || { echo "MariaDB did not answer, see $DIR/error.log" >&2; exit 1; }
fi

sql() { mariadb --no-defaults --user=root --socket="$SOCK" "$@"; }

sql <<'EOF'
DROP USER IF EXISTS 'SCOTT'@'localhost', 'SCOTT'@'%';
CREATE USER 'SCOTT'@'localhost' IDENTIFIED BY 'TIGER';
CREATE USER 'SCOTT'@'%' IDENTIFIED BY 'TIGER';
DROP DATABASE IF EXISTS SCOTT;
CREATE DATABASE SCOTT CHARACTER SET utf8mb4;
GRANT ALL PRIVILEGES ON SCOTT.* TO 'SCOTT'@'localhost', 'SCOTT'@'%';
EOF
sql --default-character-set=utf8mb4 SCOTT <"$HERE/sample_schema.sql"
sql --default-character-set=utf8mb4 SCOTT <"$HERE/oracle_dictionary.sql"

echo "export ADODB_STUB_SERVER=\"Server=127.0.0.1;Port=$PORT\""
