#!/bin/sh
# Builds the program, brings up the services that it uses (services.sh) and starts it under Mono
# in the exe's folder: on the desktop when there is one, else on a virtual display.
set -e
cd "$(dirname "$0")"
dotnet build src
./services.sh src/bin/Debug/net48
export MONO_IOMAP=all PATH="$PWD/stubs/schtasks:$PATH" SCHTASKS_FOLDER="${SCHTASKS_FOLDER:-$PWD/src/bin/tasks}"
cd src/bin/Debug/net48
if [ -n "$DISPLAY" ]; then exec mono DailySalesReport.exe "$@"; fi
exec xvfb-run -a mono DailySalesReport.exe "$@"
