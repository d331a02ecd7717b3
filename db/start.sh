#!/usr/bin/env bash
# Starts the program's two MariaDB servers on 127.0.0.1 and loads db/schema.sql and db/seed.sql:
#   production      port 23306  datadir /var/lib/mysql-23306
#   pre-production  port 43306  datadir /var/lib/mysql-43306
# Needs root, Debian's mariadb-server and the certificate that scripts/correo.sh makes. Server
# settings come from db/mariadb.cnf.
# Usage: db/start.sh          start what is not running, then recreate and load `intranet` on both
#        db/start.sh --data   only recreate and load `intranet` (servers must be up)
#        db/start.sh --stop   stop both servers
set -euo pipefail

DB_DIR="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
CNF="$DB_DIR/mariadb.cnf"
PORTS=(23306 43306)
APP_USER='app.usuario'
APP_PASS='<DB_PASSWORD>'   # as ClaveBD in src/app.config
RUN_DIR=/run/mysqld

sock() { echo "$RUN_DIR/mysqld-$1.sock"; }
datadir() { echo "/var/lib/mysql-$1"; }
root_sql() { mariadb --no-defaults --protocol=socket --socket="$(sock "$1")" -uroot "${@:2}"; }
alive() { mariadb-admin --no-defaults --protocol=socket --socket="$(sock "$1")" -uroot ping >/dev/null 2>&1; }

start_server() {
    local port=$1 dd; dd=$(datadir "$port")
    if alive "$port"; then echo "MariaDB $port: already running"; return; fi
    mkdir -p "$RUN_DIR"; chown mysql:mysql "$RUN_DIR"
    if [ ! -d "$dd/mysql" ]; then
        echo "MariaDB $port: initialising $dd"
        mkdir -p "$dd"; chown mysql:mysql "$dd"
        mariadb-install-db --defaults-file="$CNF" --user=mysql --datadir="$dd" \
            --auth-root-authentication-method=socket --skip-test-db >"$dd.install.log" 2>&1 \
            || { cat "$dd.install.log"; exit 1; }
    fi
    echo "MariaDB $port: starting"
    # TLS (Conexion asks for SslMode=Required) with the localhost certificate of scripts/correo.sh,
    # copied where the mysql user can read it
    install -d -o mysql -m 700 /etc/mysql/tls
    install -o mysql -m 600 /etc/ssl/private/correo-localhost.key /etc/mysql/tls/clave.pem
    install -o mysql -m 644 /etc/ssl/certs/correo-localhost.pem /etc/mysql/tls/cert.pem
    setsid mariadbd --defaults-file="$CNF" --user=mysql --datadir="$dd" --port="$port" \
        --ssl-cert=/etc/mysql/tls/cert.pem --ssl-key=/etc/mysql/tls/clave.pem \
        --socket="$(sock "$port")" --pid-file="$RUN_DIR/mysqld-$port.pid" \
        --log-error="$dd/error.log" </dev/null >/dev/null 2>&1 &
    for _ in $(seq 1 60); do
        alive "$port" && { echo "MariaDB $port: up"; return; }
        sleep 1
    done
    echo "MariaDB $port: did not start; see $dd/error.log" >&2
    tail -n 20 "$dd/error.log" >&2 || true
    exit 1
}

stop_server() {
    local port=$1
    if alive "$port"; then
        mariadb-admin --no-defaults --protocol=socket --socket="$(sock "$port")" -uroot shutdown
        echo "MariaDB $port: stopped"
    fi
}

load_data() {
    local port=$1 label=$2
    root_sql "$port" <<SQL
DROP DATABASE IF EXISTS intranet;
CREATE DATABASE intranet CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
CREATE USER IF NOT EXISTS '$APP_USER'@'%' IDENTIFIED BY '$APP_PASS';
CREATE USER IF NOT EXISTS '$APP_USER'@'localhost' IDENTIFIED BY '$APP_PASS';
ALTER USER '$APP_USER'@'%' IDENTIFIED BY '$APP_PASS';
ALTER USER '$APP_USER'@'localhost' IDENTIFIED BY '$APP_PASS';
GRANT ALL PRIVILEGES ON intranet.* TO '$APP_USER'@'%';
GRANT ALL PRIVILEGES ON intranet.* TO '$APP_USER'@'localhost';
FLUSH PRIVILEGES;
SQL
    root_sql "$port" intranet <"$DB_DIR/schema.sql"
    root_sql "$port" intranet <"$DB_DIR/seed.sql"
    for extra in "$DB_DIR"/seed_*.sql; do
        [ -e "$extra" ] && root_sql "$port" intranet <"$extra"
    done
    if [ "$label" = PRE ]; then
        # Mark the pre-production copy, so the two environments can be told apart in the program.
        root_sql "$port" intranet -e "UPDATE cptcn_proceso_seleccion SET cod_proceso_seleccion = CONCAT(cod_proceso_seleccion, ' [PRE]');"
    fi
    echo "MariaDB $port: database intranet loaded ($label)"
}

[ "$(id -u)" -eq 0 ] || { echo "db/start.sh must run as root" >&2; exit 1; }
command -v mariadbd >/dev/null || { echo "mariadb-server is not installed (apt-get install -y mariadb-server)" >&2; exit 1; }

case "${1:-}" in
    --stop) for p in "${PORTS[@]}"; do stop_server "$p"; done; exit 0 ;;
    --data) for p in "${PORTS[@]}"; do alive "$p" || { echo "MariaDB $p is not running; run $0 first" >&2; exit 1; }; done ;;
    "") for p in "${PORTS[@]}"; do start_server "$p"; done ;;
    *) echo "usage: $0 [--data|--stop]" >&2; exit 2 ;;
esac
load_data 23306 PRO
load_data 43306 PRE
