#!/bin/bash
# ./site.sh start: builds site/, creates its database when absent, serves it on 127.0.0.1:$PORT (8080).
# ./site.sh test:  builds test-site/ on a new database, serves it on 127.0.0.1:$TEST_PORT (8091),
#                  runs the tests against it and stops it.
set -e
cd "$(dirname "$0")"
export MONO_IOMAP=all

build() { # web root
    dotnet build 002_part/src/App.vbproj -nologo -v q -o "$1/bin"
    [ -f node_modules/jquery/dist/jquery.js ] || npm ci
    mkdir -p "$1/_dev" "$1/jquery" "$1/App_Data"
    cp 001_part/src/Global.asax 001_part/src/web.config "$1/"
    cp 002_part/src/miaAutoprov.aspx 002_part/src/miaAutoprov.ashx "$1/_dev/"
    cp node_modules/jquery/dist/jquery.js "$1/jquery/"
    local db="$1/App_Data/autoprov.db"
    if [ ! -f "$db" ]; then # with a new random 256-bit AES key (Intern.SettingType.AESKey = 1)
        sqlite3 "$db" < 001_part/src/schema.sql
        sqlite3 "$db" "INSERT INTO XWCG_Settings (SettingType, settingValue) VALUES (1, '$(head -c 32 /dev/urandom | base64)')"
    fi
}

serve() { # web root, port
    local run="$PWD/.run/$2" root
    root="$(realpath "$1")"
    mkdir -p "$run"
    fastcgi-mono-server4 /applications=/:"$root"/ /socket=tcp:127.0.0.1:$(($2 + 1000)) > "$run/fastcgi.log" 2>&1 &
    PIDS=$!
    sed -e "s|@RUN@|$run|g; s|@ROOT@|$root|g; s|@PORT@|$2|g; s|@FCGI@|$(($2 + 1000))|g" nginx.conf > "$run/nginx.conf"
    nginx -c "$run/nginx.conf" &
    PIDS="$PIDS $!"
    trap 'kill $PIDS 2> /dev/null' EXIT
    for _ in $(seq 60); do
        curl -sf -o /dev/null "http://127.0.0.1:$2/_dev/miaAutoprov.aspx" && return
        sleep 1
    done
    echo "the site did not start: $run/fastcgi.log" >&2
    return 1
}

case "$1" in
start)
    build site
    serve site "${PORT:=8080}"
    echo "http://127.0.0.1:$PORT/_dev/miaAutoprov.aspx"
    wait ;;
test)
    rm -rf test-site
    build test-site
    serve test-site "${TEST_PORT:=8091}"
    SITE_URL="http://127.0.0.1:$TEST_PORT" SITE_DATA="$PWD/test-site/App_Data" dotnet test tests/Tests.vbproj ;;
*)
    echo "usage: $0 start|test" >&2
    exit 2 ;;
esac
