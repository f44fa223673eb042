#!/usr/bin/env bash
# Stand-in printer: starts the CUPS scheduler where it is not running and makes the cups-pdf
# queue "PDF" the default printer. Printed pages arrive as PDF files in the cups-pdf output folder.
set -eu
export LC_ALL=C
if ! lpstat -r 2>/dev/null | grep -q "is running"; then
  mkdir -p /run/cups
  setsid cupsd -f >/dev/null 2>&1 </dev/null &
  for i in $(seq 1 50); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 0.2; done
fi
lpadmin -p PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
mkdir -p ~/PDF
lpadmin -d PDF
