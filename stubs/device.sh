#!/bin/bash
# Start script of the device stand-in (stands in for the serial line and the devices on it):
# a socat pty pair with one end linked where the program looks for its port, and the MODBUS
# RTU slave stubs/Device on the other end, answering from the given register maps.
#   stubs/device.sh [LINK [MAP...]]  runs until Ctrl-C or "stop"; LINK defaults to /dev/ttyUSB0
#                                    (App), MAP to stubs/Device/maps/sensor.txt. For
#                                    MODBUS_config give a COMn link in the program's folder.
#   stubs/device.sh stop [LINK]      stops the one started for LINK
here=$(cd "$(dirname "$0")" && pwd)
link=${2:-/dev/ttyUSB0}
[ "$1" != stop ] && link=${1:-/dev/ttyUSB0}
pidf=${TMPDIR:-/tmp}/device$(echo "$link" | tr / _).pid
if [ "$1" = stop ]; then
	[ -f "$pidf" ] && kill "$(cat "$pidf")"
	exit 0
fi
shift
maps=("$@")
[ ${#maps[@]} -eq 0 ] && maps=("$here/Device/maps/sensor.txt")
dir=$(mktemp -d)
socat PTY,link="$link",raw,echo=0 PTY,link="$dir/dev",raw,echo=0 &
sp=$!
for i in $(seq 50); do [ -e "$link" ] && [ -e "$dir/dev" ] && break; sleep 0.1; done
mono "$here/Device/bin/Debug/net48/Device.exe" "$dir/dev" "${maps[@]}" &
dp=$!
echo $$ >"$pidf"
stop() {
	kill $dp $sp 2>/dev/null
	wait
	rm -rf "$dir" "$pidf"
	[ -L "$link" ] && rm -f "$link"
	exit 0
}
trap stop INT TERM
wait $dp
stop
