#!/usr/bin/env bash
# Builds the TCV site and runs it on this machine: the SQL Server stand-in (stubs/SqlServer),
# fastcgi-mono-server4 serving site/ at /tcv, and nginx in front of it.
#   ./tcv.sh start   build and start; the site answers at http://127.0.0.1:$TCV_PORT/tcv/
#   ./tcv.sh stop    stop what start started
#   ./tcv.sh test    build, start on the test ports with a new database, run the tests, stop
# Settings (environment): TCV_PORT (8080), TCV_FASTCGI_PORT (9000), TCV_SQL_PORT (1433),
# TCV_RUN (run/: logs, database files, registry, nginx config).
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD

build() {
    npm ci --no-audit --no-fund --loglevel=error
    local m=node_modules s=site/Scripts
    cp $m/jquery/dist/jquery.js $s/jquery.js
    cp $m/datatables/media/js/jquery.dataTables.min.js $s/jquery.dataTables.min.js
    cp $m/jquery-ui-dist/jquery-ui.min.js $s/jquery-ui-1.8.15.custom.min.js
    cp $m/jquery-ui-dist/jquery-ui.min.css $s/jquery-ui.min.css
    cp -r $m/jquery-ui-dist/images $s/
    cp $m/jquery.fancybox/source/jquery.fancybox.js $s/jquery.fancybox-1.3.4.js
    cp $m/jquery.maskedinput/src/jquery.maskedinput.js $s/jquery.maskedinput-1.2.2.min.js
    cp stubs/Scripts/jquery.thickbox.js $s/jquery.thickbox.js
    for p in src/TCV.Master/App.vbproj src/TCV.Paginas/App.vbproj stubs/SqlServer/SqlServer.vbproj "$@"; do
        dotnet build "$p" -nologo -v q
    done
}

start() {
    mkdir -p "$TCV_RUN/data" "$TCV_RUN/nginx-temp" "$TCV_RUN/registry/LocalMachine/software/vellaro/vellaro"
    cat > "$TCV_RUN/registry/LocalMachine/software/vellaro/vellaro/values.xml" <<XML
<values>
<value name="BaseDatos" type="string">TCV</value>
<value name="ServidorSQL" type="string">127.0.0.1,$TCV_SQL_PORT</value>
</values>
XML
    mono stubs/SqlServer/bin/SqlServer.exe "$TCV_SQL_PORT" "$TCV_RUN/data" > "$TCV_RUN/sqlserver.log" 2>&1 &
    echo $! > "$TCV_RUN/sqlserver.pid"
    MONO_REGISTRY_PATH="$TCV_RUN/registry" fastcgi-mono-server4 /applications=/tcv:"$ROOT/site/" \
        /socket=tcp:127.0.0.1:"$TCV_FASTCGI_PORT" > "$TCV_RUN/fastcgi.log" 2>&1 &
    echo $! > "$TCV_RUN/fastcgi.pid"
    sed -e "s#@RUN@#$TCV_RUN#g" -e "s#@SITE@#$ROOT/site#g" -e "s#@PORT@#$TCV_PORT#g" \
        -e "s#@FASTCGI_PORT@#$TCV_FASTCGI_PORT#g" nginx.conf > "$TCV_RUN/nginx.conf"
    nginx -e "$TCV_RUN/nginx-error.log" -c "$TCV_RUN/nginx.conf"
    for i in $(seq 120); do
        curl -sf -o /dev/null "http://127.0.0.1:$TCV_PORT/tcv/Login.aspx" && break
        sleep 1
    done
    echo "TCV: http://127.0.0.1:$TCV_PORT/tcv/"
}

stop() {
    [ -f "$TCV_RUN/nginx.pid" ] && nginx -e "$TCV_RUN/nginx-error.log" -c "$TCV_RUN/nginx.conf" -s stop || true
    for f in fastcgi sqlserver; do
        if [ -f "$TCV_RUN/$f.pid" ]; then
            local pid; pid=$(cat "$TCV_RUN/$f.pid")
            kill "$pid" 2>/dev/null || true
            # Its port must be free before the next start.
            for i in $(seq 50); do kill -0 "$pid" 2>/dev/null || break; sleep 0.2; done
            rm -f "$TCV_RUN/$f.pid"
        fi
    done
}

case "${1:-}" in
    start|stop)
        : "${TCV_PORT:=8080}" "${TCV_FASTCGI_PORT:=9000}" "${TCV_SQL_PORT:=1433}" "${TCV_RUN:=$ROOT/run}"
        [ "$1" = start ] && build && stop
        $1 ;;
    test)
        : "${TCV_PORT:=8090}" "${TCV_FASTCGI_PORT:=9010}" "${TCV_SQL_PORT:=1443}" "${TCV_RUN:=$ROOT/run/test}"
        build tests/Tests.vbproj
        stop; rm -rf "$TCV_RUN"
        start
        trap stop EXIT
        TCV_URL="http://127.0.0.1:$TCV_PORT/tcv/" TCV_SQL="127.0.0.1,$TCV_SQL_PORT" TCV_SITE="$ROOT/site" \
            mono "$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" tests/bin/Tests.dll ;;
    *)
        sed -n '2,9p' "$0"; exit 2 ;;
esac
