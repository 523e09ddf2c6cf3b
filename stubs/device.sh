#!/usr/bin/env bash
# Starts the device stand-in. The serial cable is a pseudo-terminal pair made by socat, the
# program's end linked as $PORT (default /dev/ttyUSB0); the pair stays when the device stops, as a
# cable does. The device serves the records file given (default stubs/device/sample.csv).
# Usage: bash stubs/device.sh [records.csv]
set -e
records=$(realpath "${1:-$(dirname "$0")/device/sample.csv}")
cd "$(dirname "$0")"
port=${PORT:-/dev/ttyUSB0}
end=/tmp/$(basename "$port").device
if [ ! -e "$port" ]; then
  socat pty,raw,echo=0,link="$port" pty,raw,echo=0,link="$end" &
  while [ ! -e "$end" ]; do sleep 0.1; done
fi
dotnet build device -c Release -v q -nologo
exec mono device/bin/Release/net48/Device.exe "$end" "$records"
