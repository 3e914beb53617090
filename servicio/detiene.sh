#!/usr/bin/env bash
# Stops what servicio/inicia.sh started, by the pids it recorded in .run/.
RAIZ=$(cd "$(dirname "$0")/.." && pwd)
RUN=$RAIZ/.run
[ -f "$RUN/nginx.pid" ] && kill -QUIT "$(cat "$RUN/nginx.pid")" 2>/dev/null
for n in fastcgi cups correo servicios sqlserver postgresql; do
    [ -f "$RUN/$n.pid" ] || continue
    kill -TERM "$(cat "$RUN/$n.pid")" 2>/dev/null
    for _ in $(seq 1 50); do kill -0 "$(cat "$RUN/$n.pid")" 2>/dev/null || break; sleep 0.1; done
    rm -f "$RUN/$n.pid"
done
rm -f "$RUN/nginx.pid"
exit 0
