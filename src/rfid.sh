#!/usr/bin/env bash
# Starts RFID from its output folder under a display, with both reader lines ready: socat makes
# COM1 (entry) and COM2 (exit) here, each with a reader end, reader1 and reader2, that a badge can
# be written to and the reply read from. The database is made from schema.sql when it is missing.
cd "$(dirname "$0")" || exit 1
[ -e "Baza danych.mdb" ] || sqlite3 "Baza danych.mdb" < schema.sql
for n in 1 2; do
    socat pty,raw,echo=0,link=COM$n pty,raw,echo=0,link=reader$n &
done
trap 'kill $(jobs -p) 2> /dev/null' EXIT
sleep 1
export MONO_IOMAP=all LD_PRELOAD="$PWD/libptyserial.so"
if [ -n "$DISPLAY" ]; then mono RFID.exe; else xvfb-run -a mono RFID.exe; fi
