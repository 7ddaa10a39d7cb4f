#!/usr/bin/env bash
# Starts the program with what it needs: MariaDB with the schema, the ODBC driver name, the settings
# file beside the exe, the stand-in browser command on the PATH, a display (Xvfb when there is none).
set -euo pipefail
cd "$(dirname "$0")/.."
bash tools/setup.sh
dotnet build src/SOLVONEX.vbproj -nologo -v q
export MONO_IOMAP=all PATH="$PWD/stubs/bin:$PATH"
cd src/bin/Debug/net48
if [ -n "${DISPLAY:-}" ]; then exec mono SOLVONEX.exe "$@"; fi
exec xvfb-run -a -s "-screen 0 1280x1024x24" mono SOLVONEX.exe "$@"
