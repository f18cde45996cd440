#!/usr/bin/env bash
# Starts milaVia with MariaDB and the stand-ins; opens the window on $DISPLAY, or under Xvfb when there is none.
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
scripts/services.sh
dotnet build milaVia.slnx
cd src/bin/Debug/net48
if [ -n "${DISPLAY:-}" ]; then
  exec mono milaVia.exe
else
  exec xvfb-run -a -s "-screen 0 1280x1024x24" mono milaVia.exe
fi
