#!/usr/bin/env bash
# Builds and starts DPM60win with the radio stand-in (stubs/) on a linked pair of serial ports:
# the stand-in answers on /dev/ttyUSB20, and the program finds /dev/ttyUSB21 in its port list.
# The stand-in keeps its flash in radio/; "./start.sh locked" starts it locked.
set -e
cd "$(dirname "$0")"
dotnet build -nologo -v q src/DPM60win.vbproj
dotnet build -nologo -v q stubs/Radio.vbproj
gcc -shared -fPIC -o stubs/bin/modemlines.so stubs/modemlines.c -ldl
mkdir -p radio
socat pty,raw,echo=0,link=/dev/ttyUSB20 pty,raw,echo=0,link=/dev/ttyUSB21 &
socat_pid=$!
trap 'kill $radio_pid $socat_pid 2>/dev/null' EXIT
while [ ! -e /dev/ttyUSB20 ] || [ ! -e /dev/ttyUSB21 ]; do sleep 0.1; done
mono stubs/bin/Debug/net48/Radio.exe /dev/ttyUSB20 radio "$@" &
radio_pid=$!
LD_PRELOAD="$PWD/stubs/bin/modemlines.so" mono src/bin/Debug/net48/DPM60win.exe
