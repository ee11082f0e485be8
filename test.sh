#!/bin/bash
# Builds BELDATOR and its tests, starts the logger stand-in (stubs/logger.py) and runs the
# tests one at a time under Xvfb.
set -e
cd "$(dirname "$0")"
dotnet build tests -v q -nologo
/usr/bin/python3 stubs/logger.py > /dev/null 2>&1 &
trap "kill $! 2> /dev/null || true" EXIT
sleep 1
MONO_IOMAP=all xvfb-run -a mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe \
    tests/bin/Debug/net48/BELDATOR.Tests.dll -parallel none -noshadow
