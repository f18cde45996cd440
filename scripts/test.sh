#!/usr/bin/env bash
# Builds everything and runs the tests (MariaDB and the stand-ins are started first).
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
# The tests' files (and the file dialogs that open on them) go to a folder of their own.
export TMPDIR="$(mktemp -d)"
trap 'rm -rf "$TMPDIR"' EXIT
scripts/services.sh
dotnet build milaVia.slnx
xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test milaVia.slnx --no-build
