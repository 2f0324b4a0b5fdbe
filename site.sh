#!/usr/bin/env bash
# ./site.sh start: installs what is missing, starts MariaDB with the schema and sample data, builds
#                  the site and serves src/ with fastcgi-mono-server4 behind nginx on 127.0.0.1.
# ./site.sh stop:  stops what start started.
# ./site.sh test:  starts afresh, adds the tests' users and runs the tests, then stops.
# Everything that runs keeps its data and logs in .run/, which start clears first.
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD
RUN=$ROOT/.run
URL=http://127.0.0.1:8080
export MONO_IOMAP=all

install() {
    local missing=()
    for package in mono-devel mono-fastcgi-server4 nginx-light mariadb-server curl; do
        dpkg -s "$package" >/dev/null 2>&1 || missing+=("$package")
    done
    if [ ${#missing[@]} -gt 0 ]; then
        apt-get update -q
        DEBIAN_FRONTEND=noninteractive apt-get install -y -q "${missing[@]}"
    fi
}

stop() {
    for name in nginx fastcgi mariadb; do
        if [ -f "$RUN/$name.pid" ]; then
            local pid
            pid=$(cat "$RUN/$name.pid")
            kill "$pid" 2>/dev/null || true
            for _ in $(seq 30); do kill -0 "$pid" 2>/dev/null || break; sleep 1; done
            rm -f "$RUN/$name.pid"
        fi
    done
}

sql() {
    mariadb --socket="$RUN/mariadb.sock" "$@"
}

start() {
    install
    stop
    rm -rf "$RUN"
    mkdir -p "$RUN/db" "$RUN/mail" "$RUN/nginx"

    mariadb-install-db --user=root --datadir="$RUN/db" >"$RUN/mariadb-install.log" 2>&1
    mariadbd --user=root --datadir="$RUN/db" --socket="$RUN/mariadb.sock" --port=3307 \
        --bind-address=127.0.0.1 --skip-name-resolve --pid-file="$RUN/mariadb.pid" >"$RUN/mariadb.log" 2>&1 &
    for _ in $(seq 60); do sql -e 'SELECT 1' >/dev/null 2>&1 && break; sleep 1; done
    sql -e "CREATE DATABASE step2; CREATE USER step2@'127.0.0.1' IDENTIFIED BY 'step2';
            GRANT ALL ON step2.* TO step2@'127.0.0.1';"
    sql step2 <db/schema.sql
    sql step2 <db/sample-data.sql

    dotnet build src/App.vbproj -nologo -v q

    fastcgi-mono-server4 /applications=/:"$ROOT/src" /socket=tcp:127.0.0.1:9000 >"$RUN/fastcgi.log" 2>&1 &
    echo $! >"$RUN/fastcgi.pid"

    cat >"$RUN/nginx.conf" <<CONF
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events {}
http {
    access_log off;
    client_body_temp_path $RUN/nginx/body;
    fastcgi_temp_path $RUN/nginx/fastcgi;
    proxy_temp_path $RUN/nginx/proxy;
    uwsgi_temp_path $RUN/nginx/uwsgi;
    scgi_temp_path $RUN/nginx/scgi;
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
    nginx -c "$RUN/nginx.conf" -e "$RUN/nginx-error.log"

    # The first request compiles the markup; wait for the sign-in page.
    for _ in $(seq 120); do
        [ "$(curl -s -o /dev/null -w '%{http_code}' "$URL/CydeTec/Login.aspx")" = 200 ] && break
        sleep 1
    done
    echo "Step 2 is served at $URL/CydeTec/User/Step2.aspx (sign in as alice, bob or carol; the password is the name)."
}

case "${1:-}" in
    start) start ;;
    stop) stop ;;
    test)
        start
        trap stop EXIT
        sql step2 <tests/test-data.sql
        STEP2_URL=$URL STEP2_MAIL="$RUN/mail" dotnet test tests/Step2.Tests.vbproj -nologo
        ;;
    *) echo "usage: $0 start|stop|test" >&2; exit 2 ;;
esac
