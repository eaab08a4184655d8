#!/bin/sh
# Builds the program and its tests, brings up the services that they use (services.sh) and runs
# the tests under Mono on a virtual display.
set -e
cd "$(dirname "$0")"
dotnet build tests
./services.sh tests/bin/Debug/net48
export MONO_IOMAP=all PATH="$PWD/stubs/schtasks:$PATH" SCHTASKS_FOLDER="${SCHTASKS_FOLDER:-$PWD/tests/bin/tasks}"
xvfb-run -a dotnet test tests --no-build
