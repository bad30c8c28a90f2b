#!/bin/sh
# Starts the stand-in controller (stubs/Controller) on one end of a socat pty pair. The program
# opens the other end, /tmp/elevator-pty. Usage: stubs/controller.sh [file.set]
dir=$(cd "$(dirname "$0")" && pwd)
[ -f "$dir/modemlines.so" ] || gcc -shared -fPIC -o "$dir/modemlines.so" "$dir/modemlines.c" -ldl || exit 1
exe=$dir/Controller/bin/Release/net48/Controller.exe
[ -f "$exe" ] || dotnet build -c Release "$dir/Controller" >/dev/null || exit 1
socat pty,raw,echo=0,link=/tmp/elevator-ctl pty,raw,echo=0,link=/tmp/elevator-pty &
trap 'kill $!' EXIT
sleep 1
LD_PRELOAD=$dir/modemlines.so mono "$exe" /tmp/elevator-ctl "$@"
