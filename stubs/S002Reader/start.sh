#!/bin/sh
# Starts the simulated S002 reader (a stand-in for the serial S002 reader, see S002Reader.vb) in the background:
# builds the LD_PRELOAD shim (ptyshim.so) and the reader program when missing, then has socat make a pty whose link
# ($ARMORY_RUN/ttyS002, or the first argument) is the port for S002ComPort, with the reader on the other end.
# Tags come from $ARMORY_RFID_FIELD. The program that opens the port needs LD_PRELOAD=<this folder>/ptyshim.so.
# Stop it with: kill $(cat $ARMORY_RUN/S002Reader.pid)
set -e
HERE=$(cd "$(dirname "$0")" && pwd)
RUN=${ARMORY_RUN:-/tmp/armory}
PORT=${1:-$RUN/ttyS002}
: "${ARMORY_RFID_FIELD:?set ARMORY_RFID_FIELD to the RFID field folder}"
mkdir -p "$RUN" "$ARMORY_RFID_FIELD" "$(dirname "$PORT")"
[ -f "$HERE/ptyshim.so" ] || gcc -shared -fPIC -o "$HERE/ptyshim.so" "$HERE/ptyshim.c" -ldl
[ -f "$HERE/bin/Debug/S002Reader.exe" ] || dotnet build "$HERE/S002Reader.vbproj" >/dev/null
rm -f "$PORT"
socat pty,raw,echo=0,link="$PORT" EXEC:"mono $HERE/bin/Debug/S002Reader.exe" &
echo $! > "$RUN/S002Reader.pid"
while [ ! -e "$PORT" ]; do sleep 0.1; done
echo "S002 reader on $PORT (LD_PRELOAD=$HERE/ptyshim.so)"
