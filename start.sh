#!/usr/bin/env bash
# Starts Armory under Mono with the stand-ins it needs (README): the SQL Server stand-in on 127.0.0.1:14330,
# the simulated S002 reader on $ARMORY_RUN/ttyS002, the RFID field folder and the handheld folder.
set -e
cd "$(dirname "$0")"
export ARMORY_RUN=${ARMORY_RUN:-/tmp/armory}
export ARMORY_RFID_FIELD=${ARMORY_RFID_FIELD:-$ARMORY_RUN/field} ARMORY_HANDHELD=${ARMORY_HANDHELD:-$ARMORY_RUN/handheld} MONO_IOMAP=all ALSA_CONFIG_PATH=$PWD/stubs/alsa-null.conf
mkdir -p "$ARMORY_RFID_FIELD" "$ARMORY_HANDHELD"
[ -f 003_Armory/src/bin/Debug/Armory.exe ] || dotnet build Armory.sln
bash stubs/SqlServer/start.sh "${ARMORY_SQL_PORT:-14330}"
[ -f "$ARMORY_RUN/S002Reader.pid" ] && kill "$(cat "$ARMORY_RUN/S002Reader.pid")" 2>/dev/null || true
sh stubs/S002Reader/start.sh
run=; [ -n "$DISPLAY" ] || run="xvfb-run -a"
LD_PRELOAD=$PWD/stubs/S002Reader/ptyshim.so $run mono 003_Armory/src/bin/Debug/Armory.exe
