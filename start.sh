#!/bin/bash
# Starts the kiosk beside the device and LINE Pay stand-in (build first: ./test.sh).
# The stand-in stays in the foreground: type "bill 500" or "coin 10" to pay.
cd "$(dirname "$0")"
export MONO_IOMAP=all
for s in DB/*.sql; do [ -f "${s%.sql}.db" ] || sqlite3 "${s%.sql}.db" < "$s"; done
cd EXE
mono DeviceSim.exe ../DAT/AP7.ini 0<&0 &
sleep 1
mono AVM03.exe "$@" &
wait %1
