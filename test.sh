#!/bin/bash
# Builds RT360, the stand-ins and the tests, then runs every test under Xvfb.
set -e
cd "$(dirname "$0")"
bash stubs/build.sh
dotnet build -nologo -v q tests/Tests.vbproj
cd tests/bin/Debug/net48
LD_PRELOAD="$OLDPWD/stubs/bin/libptyserial.so" xvfb-run -a mono xunit.console.exe Tests.dll -parallel none -noappdomain
