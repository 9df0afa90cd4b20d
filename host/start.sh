#!/bin/bash
# Builds the site, makes its database from the schema when there is none, and serves it on
# 127.0.0.1 through fastcgi-mono-server4 behind nginx. May be set: PORT (8080), FCGI_PORT (9000),
# SITE (the site's folder, src/) and RUN (the folder for pids, logs and the filled-in configs, run/).
set -e
ROOT=$(cd "$(dirname "$0")/.." && pwd)
PORT=${PORT:-8080}
FCGI=${FCGI_PORT:-9000}
SITE=$(cd "${SITE:-$ROOT/src}" && pwd)
export RUN=${RUN:-$ROOT/run}
cd "$ROOT"
[ -n "$NO_BUILD" ] || dotnet build stubs/Stubs.vbproj -nologo -v q
if [ ! -f "$SITE/App_Data/cas.db" ]; then
    sqlite3 "$SITE/App_Data/cas.db" < src/App_Data/schema.sql
fi
bash host/stop.sh
mkdir -p "$RUN"
for f in nginx.conf site.webapp; do
    sed -e "s#@SITE@#$SITE#g" -e "s#@RUN@#$RUN#g" -e "s#@PORT@#$PORT#g" -e "s#@FCGI@#$FCGI#g" host/$f > "$RUN/$f"
done
MONO_IOMAP=all nohup fastcgi-mono-server4 /appconfigfile="$RUN/site.webapp" \
    /socket=tcp:127.0.0.1:$FCGI > "$RUN/fastcgi.log" 2>&1 &
echo $! > "$RUN/fastcgi.pid"
nginx -p "$RUN" -c "$RUN/nginx.conf"
for i in $(seq 90); do
    curl -sf -o /dev/null "http://127.0.0.1:$PORT/Login.aspx" && break
    sleep 1
done
echo "Site: http://127.0.0.1:$PORT/IP/IPAdvance.aspx"
