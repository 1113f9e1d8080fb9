#!/usr/bin/env bash
# ./run.sh test   installs what is missing, builds, starts MariaDB and the site, runs the tests, stops what it started
# ./run.sh start  the same up to a running site on http://127.0.0.1:8080/ (./run.sh stop stops it)
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
state=$here/run
mkdir -p "$state"

install() {
    need=""
    for p in mono-complete mono-fastcgi-server4 nginx mariadb-server; do
        dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
    done
    if [ -n "$need" ]; then
        apt-get update
        DEBIAN_FRONTEND=noninteractive apt-get install -y $need
    fi
    (cd "$here/src" && npm ci --no-audit --no-fund)
}

start() {
    install
    dotnet build "$here/src/App.vbproj" -nologo -v q
    service mariadb start
    mariadb -e "CREATE DATABASE IF NOT EXISTS pharmacystore;
        CREATE USER IF NOT EXISTS 'pharmacy'@'localhost' IDENTIFIED BY 'pharmacy';
        GRANT ALL ON pharmacystore.* TO 'pharmacy'@'localhost';"
    mariadb pharmacystore < "$here/src/App_Data/QuotationEnquiry.sql"
    PATH="$here/stubs:$PATH" nohup mono /usr/lib/mono/4.5/fastcgi-mono-server4.exe /applications=/:"$here/src" \
        /socket=tcp:127.0.0.1:9000 </dev/null >"$state/fastcgi.log" 2>&1 &
    echo $! >"$state/fastcgi.pid"
    cat >"$state/nginx.conf" <<CONF
worker_processes 1; pid nginx.pid; error_log error.log;
events { worker_connections 64; }
http { access_log off;
  server { listen 127.0.0.1:8080; root $here/src;
    location / { fastcgi_pass 127.0.0.1:9000; include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name; fastcgi_param PATH_INFO ""; } } }
CONF
    nginx -p "$state" -c nginx.conf
    for _ in $(seq 60); do
        curl -s -o /dev/null http://127.0.0.1:8080/SignIn.aspx && return 0
        sleep 1
    done
    echo "the site did not start: see $state/fastcgi.log" >&2
    return 1
}

stop() {
    [ -f "$state/nginx.pid" ] && nginx -p "$state" -c nginx.conf -s stop || true
    [ -f "$state/fastcgi.pid" ] && kill "$(cat "$state/fastcgi.pid")" 2>/dev/null || true
    rm -f "$state/fastcgi.pid"
    service mariadb stop || true
}

case "${1:-}" in
    start) start && echo "site: http://127.0.0.1:8080/SignIn.aspx" ;;
    stop) stop ;;
    test)
        trap 'stop >/dev/null 2>&1' EXIT
        start
        rc=0
        dotnet test "$here/tests/Tests.vbproj" -nologo | tee "$state/test.log" || rc=$?
        # the totals as a plain closing line
        sed -n 's/.*Failed: *\([0-9]*\), Passed: *\([0-9]*\).*/\2 passed, \1 failed/p' "$state/test.log"
        exit $rc ;;
    *) echo "usage: $0 start|stop|test" >&2; exit 2 ;;
esac
