#!/usr/bin/env bash
# Starts the stand-in controller (stubs/Controller) behind a pseudo-terminal at $PORT (default
# /dev/ttyS90, a name that File > Port lists; making it there needs root), then the program with
# the pseudo-terminal shim (stubs/ptyshim). Arguments go to the stand-in, such as --refuse.
set -eu
cd "$(dirname "$0")/.."
port=${PORT:-/dev/ttyS90}
dotnet build -nologo -v q
gcc -shared -fPIC -o stubs/ptyshim/libptyshim.so stubs/ptyshim/ptyshim.c -ldl
socat pty,raw,echo=0,link="$port" "EXEC:dotnet stubs/Controller/bin/Debug/net10.0/Controller.dll $*" &
trap 'kill $! 2>/dev/null' EXIT
while [ ! -e "$port" ]; do sleep 0.1; done
LD_PRELOAD="$PWD/stubs/ptyshim/libptyshim.so" mono src/bin/Debug/net48/PridaLio.exe
