#!/bin/bash
# Builds BELDATOR and starts it against the logger stand-in (stubs/), on $DISPLAY or under
# xvfb-run. stubs/SETTEI.INI goes beside the exe where none is there.
set -e
cd "$(dirname "$0")"
dotnet build src -v q -nologo
app=src/bin/Debug/net48
[ -f $app/SETTEI.INI ] || cp stubs/SETTEI.INI $app/
/usr/bin/python3 stubs/logger.py > /dev/null 2>&1 &
sleep 1
export MONO_IOMAP=all
if [ -n "$DISPLAY" ]; then exec mono $app/BELDATOR.exe; else exec xvfb-run -a mono $app/BELDATOR.exe; fi
