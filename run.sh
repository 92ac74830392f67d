#!/usr/bin/env bash
# bash run.sh test  : installs what the tests need, starts PostgreSQL with the schema, builds, runs the tests
# bash run.sh start : the same services, then the site; prints the page's URL
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD
STATE=${OPCONSULT_STATE:-/tmp/opconsult}
PGBIN=/usr/lib/postgresql/15/bin

install_packages() {
    local missing=""
    for p in mono-complete postgresql; do
        dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"
    done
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

install_packages
start_database
case "${1:-test}" in
    test)
        dotnet test tests/App.Tests.vbproj
        ;;
    start)
        dotnet build src/App.vbproj
        ;;
esac
