#!/usr/bin/env bash
# Builds and serves the Pending Assessment List at http://127.0.0.1:8080/: its own PostgreSQL cluster on 127.0.0.1:5433,
# fastcgi-mono-server4 on 127.0.0.1:9000 behind nginx (standing in for IIS).
#   bash run.sh        build and start      bash run.sh stop    stop what it started
#   bash run.sh test   start, run the tests, stop
set -e
cd "$(dirname "$(readlink -f "$0")")"
ROOT=$PWD RUN=$PWD/.run PGBIN=$(ls -d /usr/lib/postgresql/*/bin | tail -1)
# The cluster lives where the postgres user can reach it whatever the checkout's folder allows.
PGDATA=/tmp/pending-assessment-pg-$(echo "$ROOT" | md5sum | cut -c1-8)

stop() {
    [ -f "$RUN/nginx.pid" ] && nginx -c "$RUN/nginx.conf" -s stop
    [ -f "$RUN/fastcgi.pid" ] && kill "$(cat "$RUN/fastcgi.pid")" && rm "$RUN/fastcgi.pid"
    [ -f "$PGDATA/postmaster.pid" ] && runuser -u postgres -- "$PGBIN/pg_ctl" -D "$PGDATA" -m fast -w stop >/dev/null
    return 0
}

start() {
    stop
    dotnet build src/App.vbproj -nologo -v q
    (cd src && npm install --no-audit --no-fund --silent)
    mkdir -p "$RUN"
    if [ ! -d "$PGDATA" ]; then
        install -d -o postgres "$PGDATA"
        runuser -u postgres -- "$PGBIN/initdb" -D "$PGDATA" -A trust -U postgres >/dev/null
        NEWDB=1
    fi
    runuser -u postgres -- "$PGBIN/pg_ctl" -D "$PGDATA" -l "$PGDATA/log" -w start \
        -o "-p 5433 -k /tmp -c listen_addresses=127.0.0.1" >/dev/null
    [ -z "$NEWDB" ] || psql -h 127.0.0.1 -p 5433 -U postgres -q -v ON_ERROR_STOP=1 -f src/App_Data/schema.sql
    cp stubs/Login.aspx src/Login.aspx
    PATH="$ROOT/stubs:$PATH" setsid fastcgi-mono-server4 /applications=/:"$ROOT/src" \
        /socket=tcp:127.0.0.1:9000 >"$RUN/fastcgi.log" 2>&1 &
    echo $! >"$RUN/fastcgi.pid"
    cat >"$RUN/nginx.conf" <<CONF
pid $RUN/nginx.pid;
error_log $RUN/nginx.log;
events {}
http {
    access_log off;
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
    nginx -c "$RUN/nginx.conf"
    for i in $(seq 60); do curl -sfo /dev/null http://127.0.0.1:8080/Login.aspx && break; sleep 2; done
    echo "Open http://127.0.0.1:8080/PAssessment/BillsForAssessment.aspx?SURFILTER=S1,S2&RoomCatCode=RC1&ADMNFILTER=R1"
}

case "$1" in
    stop) stop ;;
    test) trap stop EXIT; start; dotnet test tests/App.Tests ;;
    *) start ;;
esac
