#!/bin/bash
# Starts the kiosk beside the device and LINE Pay stand-in (build first: ./test.sh).
# A window manager (openbox) keeps the dialogs on top. The stand-in stays in the foreground: type "bill 500" or "coin 10" to pay.
cd "$(dirname "$0")"
export MONO_IOMAP=all
for s in DB/*.sql; do [ -f "${s%.sql}.db" ] || sqlite3 "${s%.sql}.db" < "$s"; done
cd EXE
command -v openbox >/dev/null && [ -n "$DISPLAY" ] && { openbox & }
mono DeviceSim.exe ../DAT/AP7.ini 0<&0 &
sim=$!
sleep 1
mono AVM03.exe "$@" &
wait $sim
