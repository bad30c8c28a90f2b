#!/bin/sh
# Builds the program, its stand-ins and the tests, then runs the tests under Xvfb.
set -e
cd "$(dirname "$0")/.."
gcc -shared -fPIC -o stubs/modemlines.so stubs/modemlines.c -ldl
dotnet build -c Release tests
xvfb-run -a env LD_PRELOAD="$PWD/stubs/modemlines.so" MONO_IOMAP=all \
    mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe \
    tests/bin/Release/net48/Elevator1.Tests.dll "$@"
