#!/bin/bash
# Builds RT360 and the stand-ins of stubs/: the charger, the update server, updater.exe and the
# LD_PRELOAD library ptyserial (see README).
set -e
cd "$(dirname "$0")/.."
dotnet build -nologo -v q src/RT360.vbproj
for s in Charger UpdateServer updater; do
    dotnet build -nologo -v q stubs/Stubs.vbproj -p:Stub=$s
done
gcc -shared -fPIC -o stubs/bin/libptyserial.so stubs/ptyserial.c -ldl
