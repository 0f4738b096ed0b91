#!/usr/bin/env bash
# Starts the stand-in device (stubs/Device) on one end of a pseudo-terminal pair, whose other end is
# linked at $PDU_PORT (/dev/ttyUSB0 unless set, where Mono's SerialPort lists it), then runs the
# given command with the stand-in for the modem lines (stubs/modemlines.c) preloaded, and ends what
# it started when that command ends. The device prints what it receives to $PDU_DIR/out
# (/tmp/pdu/out unless set) and takes tag=value readings written to $PDU_DIR/in.
set -eu
here=$(cd "$(dirname "$0")" && pwd)
export PDU_PORT=${PDU_PORT:-/dev/ttyUSB0} PDU_DIR=${PDU_DIR:-/tmp/pdu}
mkdir -p "$PDU_DIR"
[ "$PDU_DIR/modemlines.so" -nt "$here/modemlines.c" ] || gcc -shared -fPIC -o "$PDU_DIR/modemlines.so" "$here/modemlines.c" -ldl
dotnet build -nologo -v q "$here/Device" >/dev/null
export LD_PRELOAD=$PDU_DIR/modemlines.so
rm -f "$PDU_DIR/in" "$PDU_DIR/device" "$PDU_PORT"
mkfifo "$PDU_DIR/in"
socat pty,rawer,link="$PDU_PORT" pty,rawer,link="$PDU_DIR/device" &
socat_pid=$!
until [ -e "$PDU_PORT" ] && [ -e "$PDU_DIR/device" ]; do sleep 0.1; done
mono "$here/Device/bin/Debug/net48/Device.exe" "$PDU_DIR/device" <>"$PDU_DIR/in" >"$PDU_DIR/out" &
device_pid=$!
trap 'kill $device_pid $socat_pid' EXIT
"$@"
