#!/usr/bin/env bash
# bash run.sh install: installs what is missing and builds; start: starts PostgreSQL and the web host;
# test: all three, then the tests.
set -e
cd "$(dirname "$0")"
install() {
    if ! (command -v fastcgi-mono-server4 && command -v nginx && command -v pg_ctlcluster) >/dev/null || [ ! -d /usr/lib/mono/gac/System.Web.Extensions ]; then
        apt-get update -qq
        DEBIAN_FRONTEND=noninteractive apt-get install -y -qq postgresql nginx-light mono-fastcgi-server4 \
            libmono-system-web-extensions4.0-cil libmono-system-data-datasetextensions4.0-cil >/dev/null
    fi
    (cd src && npm install --no-audit --no-fund --silent && dotnet build -nologo -v q)
}
start() {
    pg_ctlcluster 15 main start 2>/dev/null || true
    if ! su postgres -c "psql -tAc \"select 1 from pg_database where datname = 'emr'\"" | grep -q 1; then
        su postgres -c "psql -qc \"create role emr login password 'emr'\" -c 'create database emr owner emr'"
        PGPASSWORD=emr psql -q -h 127.0.0.1 -U emr emr -f src/App_Data/schema.sql
    fi
    pkill -f fastcgi-mono-server4 || true
    [ -f /tmp/emr-nginx.pid ] && nginx -p "$PWD" -c nginx.conf -s stop 2>/dev/null || true
    nohup fastcgi-mono-server4 --applications=/:"$PWD/src" --socket=tcp:127.0.0.1:9000 >/tmp/emr-mono.log 2>&1 &
    nginx -p "$PWD" -c nginx.conf
    for i in $(seq 60); do curl -sf -o /dev/null http://127.0.0.1:8080/SignIn.ashx && break; sleep 1; done
    echo "page:    http://127.0.0.1:8080/EMR/IPTreatmentSummary.aspx?Pt_No=...&IpNo=...&DoCode=..."
    echo "sign-in: http://127.0.0.1:8080/SignIn.ashx"
}
case "$1" in
    install) install ;;
    start) start ;;
    test) install; start; dotnet test tests -nologo ;;
    *) echo "usage: bash run.sh install|start|test"; exit 2 ;;
esac
