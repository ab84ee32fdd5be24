#!/usr/bin/env bash
# Serial device stand-in: a pseudo-terminal pair in place of a real serial device.
# DIR/port is the end the program opens; lines written to DIR/device (text ending in CR LF)
# arrive there as a device sends them. It also builds DIR/modemlines.so, which the program's
# process preloads so that Mono's SerialPort can open a pseudo-terminal (see modemlines.c).
# Runs until it is stopped.
set -euo pipefail
dir=${1:?usage: serial-device.sh DIR}
mkdir -p "$dir"
gcc -shared -fPIC -O2 -o "$dir/modemlines.so" "$(dirname "$0")/modemlines.c" -ldl
exec socat pty,raw,echo=0,link="$dir/port" pty,raw,echo=0,link="$dir/device"
