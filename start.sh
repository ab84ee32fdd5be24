#!/usr/bin/env bash
# Builds the program and starts it beside the serial device stand-in (stubs/serial-device.sh).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src -v q -nologo
dir=${SERIAL_STANDIN:-/tmp/serial-standin}
rm -f "$dir/port"
bash stubs/serial-device.sh "$dir" &
trap 'kill $!' EXIT
while [ ! -e "$dir/port" ]; do sleep 0.1; done
echo "Port name to type into 串口名: $dir/port"
echo "Send a line from the device: printf 'AB123\r\n' > $dir/device"
LD_PRELOAD="$dir/modemlines.so" MONO_IOMAP=all mono src/bin/Debug/net48/SerialPortLogFilterin.exe
