#!/usr/bin/env bash
# Builds everything (the stand-ins in stubs/ and the program) and runs the tests under Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
mkdir -p stubs/bin
gcc -shared -fPIC -O2 -o stubs/bin/libwinpath.so stubs/winpath.c -ldl
gcc -shared -fPIC -O2 -o stubs/bin/libwin32stub.so stubs/win32.c
gcc -O2 -o stubs/bin/format.com stubs/format.c
dotnet build src/USBCopy.vbproj
xvfb-run -a dotnet test tests/USBCopy.Tests.vbproj --blame-hang-timeout 5m \
  -e LD_PRELOAD="$PWD/stubs/bin/libwinpath.so" \
  -e PATH="$PWD/stubs/bin:$PATH"
