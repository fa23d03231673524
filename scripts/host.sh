# Sourced by start.sh and test.sh: builds the site, starts PostgreSQL with the
# site's database, and starts or stops the site (fastcgi-mono-server4 behind nginx).
set -e
ROOT=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
RUN=$ROOT/run

build_site() {
    dotnet build "$ROOT/src/App.vbproj" -nologo -v q
    (cd "$ROOT" && npm install --no-audit --no-fund --loglevel=error)
    local ui=$ROOT/src/jqueryui
    rm -rf "$ui" && mkdir -p "$ui/css"
    cp "$ROOT/node_modules/jquery/jquery.min.js" "$ROOT/node_modules/jquery-ui-dist/jquery-ui.min.js" "$ui/"
    cp -r "$ROOT/node_modules/jquery-ui-themes/themes/cupertino" "$ui/css/"
    cp "$ui/css/cupertino/jquery-ui.css" "$ui/css/cupertino/jquery-ui-1.10.0.custom.css"
}

start_database() {
    local version
    version=$(ls /usr/lib/postgresql | sort -n | tail -n 1)
    pg_ctlcluster "$version" main status >/dev/null || pg_ctlcluster "$version" main start
    local psql="runuser -u postgres -- psql -q -v ON_ERROR_STOP=1"
    $psql -tAc "SELECT 1 FROM pg_roles WHERE rolname = 'emr'" | grep -q 1 ||
        $psql -c "CREATE ROLE emr LOGIN PASSWORD 'emr'"
    $psql -tAc "SELECT 1 FROM pg_database WHERE datname = 'emr'" | grep -q 1 ||
        $psql -c "CREATE DATABASE emr OWNER emr"
    PGPASSWORD=emr PGOPTIONS=--client-min-messages=warning psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U emr -d emr -f "$ROOT/src/App_Data/antenatal.sql"
}

# start_site PORT: the site on http://127.0.0.1:PORT/, the mono server on PORT+1000
start_site() {
    local port=$1
    mkdir -p "$RUN"
    printf 'listen 127.0.0.1:%s;\nset $fastcgi 127.0.0.1:%s;\n' "$port" $((port + 1000)) > "$RUN/ports.conf"
    PATH="$ROOT/stubs:$PATH" MONO_IOMAP=all setsid fastcgi-mono-server4 /applications=/:"$ROOT/src/" \
        /socket=tcp:127.0.0.1:$((port + 1000)) > "$RUN/mono.log" 2>&1 &
    echo $! > "$RUN/mono.pid"
    nginx -p "$ROOT/" -c host/nginx.conf -e run/error.log
    for _ in $(seq 1 120); do
        curl -sf -o /dev/null "http://127.0.0.1:$port/Antenatalcourse.aspx" && return 0
        sleep 1
    done
    echo "the site did not start; see $RUN" >&2
    return 1
}

stop_site() {
    [ -f "$RUN/nginx.pid" ] && nginx -p "$ROOT/" -c host/nginx.conf -e run/error.log -s stop || true
    [ -f "$RUN/mono.pid" ] && kill -- -"$(cat "$RUN/mono.pid")" 2>/dev/null || true
    rm -f "$RUN/mono.pid"
}
