#!/usr/bin/env bash
# bash run.sh start | test | stop
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD
PAGE=http://127.0.0.1:8080/PharmacyStore/OutletMonthlyIssueLimit.aspx
export MONO_IOMAP=all

install() {
    local need=""
    command -v mono >/dev/null || need="$need mono-devel"
    command -v fastcgi-mono-server4 >/dev/null || need="$need mono-fastcgi-server4"
    command -v nginx >/dev/null || need="$need nginx-light"
    command -v pg_ctlcluster >/dev/null || need="$need postgresql"
    if [ -n "$need" ]; then
        apt-get update -qq
        DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null
    fi
}

database() {
    local version
    version=$(ls /usr/lib/postgresql | sort -n | tail -1)
    pg_lsclusters -h | grep -q "^$version main" || pg_createcluster "$version" main >/dev/null
    pg_ctlcluster "$version" main start 2>/dev/null || true
    until su postgres -c "psql -qAtc 'SELECT 1'" >/dev/null 2>&1; do sleep 1; done
    su postgres -c "psql -qAtc \"SELECT 1 FROM pg_roles WHERE rolname = 'pharmacy'\"" | grep -q 1 ||
        su postgres -c "psql -qc \"CREATE ROLE pharmacy LOGIN PASSWORD 'pharmacy'\""
    su postgres -c "psql -qAtc \"SELECT 1 FROM pg_database WHERE datname = 'pharmacystore'\"" | grep -q 1 ||
        su postgres -c "createdb -O pharmacy pharmacystore"
    PGPASSWORD=pharmacy psql -q -h 127.0.0.1 -U pharmacy -d pharmacystore -v ON_ERROR_STOP=1 -f db/schema.sql -f db/master_data.sql
}

build() {
    dotnet build src/App.vbproj -nologo -v q
}

serve() {
    mkdir -p run
    fastcgi-mono-server4 --applications=/:"$ROOT/src/" --socket=tcp:127.0.0.1:9000 >run/fastcgi.log 2>&1 &
    echo $! >run/fastcgi.pid
    nginx -p "$ROOT/" -c host/nginx.conf
    for _ in $(seq 120); do
        curl -sf -o /dev/null "$PAGE" && return 0
        sleep 1
    done
    echo "the page did not answer; see run/fastcgi.log" >&2
    return 1
}

stop() {
    [ -f run/nginx.pid ] && nginx -p "$ROOT/" -c host/nginx.conf -s stop 2>/dev/null || true
    [ -f run/fastcgi.pid ] && kill "$(cat run/fastcgi.pid)" 2>/dev/null || true
    rm -f run/fastcgi.pid
}

case "${1:-}" in
start)
    install; database; build; stop; serve
    echo "Open $PAGE?Counter=1&Hocode=HO1&User=u1"
    ;;
test)
    install; database; build
    dotnet build tests/App.Tests.vbproj -nologo -v q
    started=""; mkdir -p run
    if ! curl -sf -o /dev/null "$PAGE"; then serve; started=1; fi
    rc=0
    mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/bin/App.Tests.dll | tee run/tests.log || rc=$?
    [ -n "$started" ] && stop
    grep -o "Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*" run/tests.log | tail -1 |
        awk -F'[:,] *' '{ print $2 - $4 - $6 - $8 " passed, " $4 + $6 " failed, " $8 " skipped" }'
    exit $rc
    ;;
stop) stop ;;
*) echo "usage: bash run.sh start | test | stop" >&2; exit 2 ;;
esac
