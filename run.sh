#!/usr/bin/env bash
# bash run.sh start : installs what the site needs, starts PostgreSQL with the schema, builds,
#                     starts fastcgi-mono-server4 behind nginx on 127.0.0.1:8080 and prints the page's URL
# bash run.sh test  : the same, then runs the tests
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD
STATE=${OPCONSULT_STATE:-/tmp/opconsult}
PGBIN=/usr/lib/postgresql/15/bin

install_packages() {
    local missing=""
    for p in mono-complete postgresql nginx-light mono-fastcgi-server4 curl; do
        dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"
    done
    command -v npm >/dev/null || missing="$missing npm"
    if [ -n "$missing" ]; then
        apt-get update -q
        DEBIAN_FRONTEND=noninteractive apt-get install -y -q $missing
    fi
}

start_database() {
    mkdir -p "$STATE/pg" "$STATE/sock"
    chown postgres: "$STATE/pg" "$STATE/sock"
    if [ ! -f "$STATE/pg/PG_VERSION" ]; then
        runuser -u postgres -- $PGBIN/initdb -D "$STATE/pg" -U postgres --auth-local=trust \
            --auth-host=scram-sha-256 -E UTF8 --locale=C.UTF-8 >/dev/null
    fi
    if ! runuser -u postgres -- $PGBIN/pg_ctl -D "$STATE/pg" status >/dev/null; then
        runuser -u postgres -- $PGBIN/pg_ctl -D "$STATE/pg" -l "$STATE/pg/server.log" \
            -o "-p 5433 -k $STATE/sock -c listen_addresses=127.0.0.1" -w start
    fi
    local su="psql -q -h $STATE/sock -p 5433 -U postgres -v ON_ERROR_STOP=1"
    if [ -z "$($su -tAc "SELECT 1 FROM pg_roles WHERE rolname = 'opconsult'")" ]; then
        $su -c "CREATE ROLE opconsult LOGIN PASSWORD 'opconsult'"
        $su -c "CREATE DATABASE opconsult OWNER opconsult"
    fi
    PGPASSWORD=opconsult psql -q -h 127.0.0.1 -p 5433 -U opconsult -d opconsult -v ON_ERROR_STOP=1 \
        -f src/App_Data/schema.sql
}

start_site() {
    (cd src && npm ci --no-audit --no-fund --loglevel=error)
    dotnet build src/App.vbproj
    mkdir -p "$STATE/nginx"
    for pidfile in "$STATE/fastcgi.pid" "$STATE/nginx/nginx.pid"; do
        if [ -f "$pidfile" ]; then kill "$(cat "$pidfile")" 2>/dev/null || true; rm -f "$pidfile"; fi
    done
    sleep 1
    setsid fastcgi-mono-server4 /applications=/:"$ROOT/src" /socket=tcp:127.0.0.1:9000 \
        >"$STATE/fastcgi.log" 2>&1 < /dev/null &
    echo $! > "$STATE/fastcgi.pid"
    cat > "$STATE/nginx/nginx.conf" <<CONF
user root;
worker_processes 1;
pid $STATE/nginx/nginx.pid;
error_log $STATE/nginx/error.log;
events {}
http {
    access_log off;
    client_body_temp_path $STATE/nginx/body;
    fastcgi_temp_path $STATE/nginx/fastcgi;
    proxy_temp_path $STATE/nginx/proxy;
    uwsgi_temp_path $STATE/nginx/uwsgi;
    scgi_temp_path $STATE/nginx/scgi;
    server {
        listen 127.0.0.1:8080;
        root $ROOT/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:9000;
        }
    }
}
CONF
    nginx -c "$STATE/nginx/nginx.conf"
    for i in $(seq 60); do
        curl -sf -o /dev/null http://127.0.0.1:8080/Login.aspx && break
        sleep 1
    done
}

install_packages
start_database
start_site
case "${1:-test}" in
    test)
        dotnet test tests/App.Tests.vbproj
        ;;
    start)
        echo "The page: http://127.0.0.1:8080/CareDesk/OPConsult.aspx?pt_no=...&VisitNo=...&DoCode=...&VisitDate=dd/MM/yyyy&VisitStatus=..."
        ;;
esac
