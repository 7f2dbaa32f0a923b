#!/bin/sh
# Builds the program and starts it under Mono, on the display that DISPLAY names (or run it as
# `xvfb-run -a ./start.sh`). Where the machine has no default printer, the PDF printer of
# stubs/printer stands in (it needs root to start cupsd and add the queue).
set -e
cd "$(dirname "$0")"
dotnet build src/090618.vbproj -nologo -v q
lpstat -d 2>/dev/null | grep -q "destination:" || sh stubs/printer/cups-pdf.sh
exec mono src/bin/Debug/net48/090618.exe "$@"
