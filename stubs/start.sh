#!/usr/bin/env bash
# Starts the host stand-in: builds everything, starts the private database and the PDF printer
# queue, then opens the host window with the door-sign plug-in (under Xvfb where there is no display).
set -eu
cd "$(dirname "$0")/.."
export TORTERIO_PGPORT=${TORTERIO_PGPORT:-55432}
dotnet build GarlaRen.sln -v q -nologo
bash stubs/db/start.sh
bash stubs/cups.sh
export MONO_IOMAP=all
host=stubs/Host/bin/Debug/net48/Host.exe
if [ -n "${DISPLAY:-}" ]; then exec mono "$host" "$@"; else exec xvfb-run -a mono "$host" "$@"; fi
