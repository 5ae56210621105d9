#!/bin/bash
# Serves the built site in src/ on http://127.0.0.1:PORT (default 8080): Mono's
# fastcgi-mono-server4 behind nginx, each with its files in a temporary folder.
set -e
cd "$(dirname "$0")"
port=${1:-8080}
fastcgi=$((port + 1))
run=$(mktemp -d)
sed -e "s|@PORT@|$port|; s|@FASTCGI@|$fastcgi|; s|@ROOT@|$PWD/src|; s|@RUN@|$run|g" nginx.conf > "$run/nginx.conf"
trap 'kill $(jobs -p) 2>/dev/null; rm -rf "$run"' EXIT
trap 'exit 0' TERM INT
MONO_IOMAP=all fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:$fastcgi &
nginx -e "$run/error.log" -c "$run/nginx.conf" &
wait -n
