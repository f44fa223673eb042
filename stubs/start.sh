#!/usr/bin/env bash
# Starts the host stand-in: builds everything, starts the private database and the PDF printer
# queue, then opens the host window with the door-sign plug-in (under Xvfb where there is no display).
set -eu
source "$(dirname "$0")/setup.sh"
host=stubs/Host/bin/Debug/net48/Host.exe
if [ -n "${DISPLAY:-}" ]; then exec mono "$host" "$@"; else exec xvfb-run -a mono "$host" "$@"; fi
