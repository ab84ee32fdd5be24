#!/usr/bin/env bash
# Installs what the tests need, builds the program, the serial device stand-in and the tests,
# and runs the tests under Mono inside Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
export DEBIAN_FRONTEND=noninteractive
apt-get update
apt-get install -y mono-complete xvfb xauth socat gcc fonts-wqy-zenhei
dotnet build tests -nologo -v q
out=tests/bin/Debug/net48
cp "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/* "$out"
work=$(mktemp -d)
bash stubs/serial-device.sh "$work/serial" &
trap 'kill $!; rm -rf "$work"' EXIT
while [ ! -e "$work/serial/port" ]; do sleep 0.1; done
# HOME keeps the settings that the tests save away from the user's own.
xvfb-run -a env HOME="$work" SERIAL_STANDIN="$work/serial" MONO_IOMAP=all \
  LD_PRELOAD="$work/serial/modemlines.so" mono "$out/xunit.console.exe" "$out/SerialPortLogFilterin.Tests.dll" -noappdomain
