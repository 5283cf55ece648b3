#!/bin/bash
# Starts RT360 from its own folder with the stand-ins of stubs/: the charger on COM1 and the
# update server (version 101, so an update is offered), and stops them when RT360 closes.
set -e
cd "$(dirname "$0")"
bash stubs/build.sh
stubs=$PWD/stubs
mkdir -p stubs/bin/server
cp stubs/bin/updater/net48/updater.exe stubs/bin/server/
echo "RT360 aggiornamento 101" > stubs/bin/server/rt360update.dat
cd src/bin/Debug/net48
socat pty,raw,echo=0,link=COM1 pty,raw,echo=0,link=charger1 &
pids=$!
trap 'kill $pids 2>/dev/null' EXIT
sleep 1
mono "$stubs/bin/Charger/net48/Charger.exe" charger1 "$stubs/charger.txt" &
pids="$pids $!"
mono "$stubs/bin/UpdateServer/net48/UpdateServer.exe" 18080 101 "$stubs/bin/server" &
pids="$pids $!"
http_proxy=http://127.0.0.1:18080 LD_PRELOAD="$stubs/bin/libptyserial.so" mono RT360.exe
