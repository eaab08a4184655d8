#!/bin/sh
# Builds the program and its tests and runs the tests under Mono.
set -e
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet test tests
