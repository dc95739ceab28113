#!/usr/bin/env bash
# Stand-in for the RD2 module on COM1, for tests and tries without the hardware: runs the given
# command with the module's boot loader (RD2Module) at the far end of a pseudo-terminal pair and
# the cable's modem lines and RMV3 reset circuit played by modemlines.so (LD_PRELOAD). COM2..COM4
# have nothing behind them. The module's flash image and lock state are written to the folder
# $RD2_PORT_DIR (flash.bin, state), which is made anew for each run and removed afterwards.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
mkdir -p "$here/bin"
gcc -shared -fPIC -O2 -Wall -o "$here/bin/modemlines.so" "$here/modemlines.c" -ldl
dotnet build "$here/RD2Module/RD2Module.vbproj" -nologo -v q -o "$here/bin/RD2Module" >/dev/null

export RD2_PORT_DIR
RD2_PORT_DIR=$(mktemp -d)
socat pty,raw,echo=0,link="$RD2_PORT_DIR/COM1" pty,raw,echo=0,link="$RD2_PORT_DIR/module" &
pids=$!
trap 'kill $pids 2>/dev/null; rm -rf "$RD2_PORT_DIR"' EXIT
while [ ! -e "$RD2_PORT_DIR/COM1" ] || [ ! -e "$RD2_PORT_DIR/module" ]; do sleep 0.1; done
mono "$here/bin/RD2Module/RD2Module.exe" "$RD2_PORT_DIR/module" "$RD2_PORT_DIR" &
pids="$pids $!"
while [ ! -e "$RD2_PORT_DIR/state" ]; do sleep 0.1; done

LD_PRELOAD="$here/bin/modemlines.so" MONO_IOMAP=all "$@"
