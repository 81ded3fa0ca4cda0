#!/usr/bin/env bash
# Starts the program (build.sh first). On a machine without a display: xvfb-run -a ./run.sh
# USBCOPY_DRIVES: the folder of the stick stand-ins (default: drives beside the exe).
# USBCOPY_HUB: 7 (a 7-port hub, default) or 10 (the V2+ hub, 10-port window).
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
bin="$here/src/bin/Debug/net48"
export USBCOPY_DRIVES="${USBCOPY_DRIVES:-$bin/drives}"
mkdir -p "$USBCOPY_DRIVES"
export PATH="$here/stubs/bin:$PATH"
cd "$bin"
LD_PRELOAD="$here/stubs/bin/libwinpath.so" exec mono USB_Copy.exe "$@"
