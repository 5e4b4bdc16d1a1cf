#!/bin/bash
# Starts IxriVia with its stand-ins: builds and lays out run/ (build.sh), starts the update
# server stand-in on port 8765 over run/package, and runs the program from run/c, the working
# folder that stands for drive C: (backups land in run/c/C:/SytemexData/Update).
# OFFLINE=1 leaves the proxy unset, so the outside site can't be reached and the program asks
# for a folder; run/package is then copied to $HOME/Desktop/TorbenorUpdate to be chosen there.
set -e
cd "$(dirname "$0")"
./build.sh run
RUN="$(pwd)/run"
mkdir -p "$RUN/c"
mono "$RUN/server/UpdateServer.exe" "$RUN/package" 8765 > "$RUN/server.log" 2>&1 &
SERVER=$!
trap 'kill $SERVER' EXIT
if [ "$OFFLINE" = 1 ]; then
    mkdir -p "$HOME/Desktop" && rm -rf "$HOME/Desktop/TorbenorUpdate"
    cp -r "$RUN/package" "$HOME/Desktop/TorbenorUpdate"
else
    export http_proxy=http://127.0.0.1:8765 no_proxy=127.0.0.1,localhost
fi
cd "$RUN/c"
LOCPATH="$RUN/lib" LANG=ja_JP.SJIS LD_PRELOAD="$RUN/lib/libwinpath.so" MONO_IOMAP=all mono "$RUN/app/IxriVia.exe" "$@"
