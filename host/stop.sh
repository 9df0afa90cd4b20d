#!/bin/bash
# Stops what host/start.sh started (RUN as there).
RUN=${RUN:-$(cd "$(dirname "$0")/.." && pwd)/run}
[ -f "$RUN/nginx.pid" ] && kill "$(cat "$RUN/nginx.pid")" 2>/dev/null
[ -f "$RUN/fastcgi.pid" ] && kill "$(cat "$RUN/fastcgi.pid")" 2>/dev/null
rm -f "$RUN/nginx.pid" "$RUN/fastcgi.pid"
exit 0
