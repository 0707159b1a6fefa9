#!/bin/sh
# Starts the add-in as Excel would, in the host example (stubs/ExcelHost), with the stand-in web server
# (stubs/QuoteServer) on 127.0.0.1:8642 in the background; the server stops when the host window closes.
# Builds first when a program is missing (or always with --build). Uses the current DISPLAY, else a
# virtual one (xvfb-run -a).
set -e
cd "$(dirname "$0")"
HOST=stubs/ExcelHost/bin/Debug/net48/ExcelHost.exe
SERVER=stubs/QuoteServer/bin/Debug/net48/QuoteServer.exe
if [ "$1" = "--build" ] || [ ! -f "$HOST" ]; then dotnet build stubs/ExcelHost/ExcelHost.vbproj; fi
if [ "$1" = "--build" ] || [ ! -f "$SERVER" ]; then dotnet build stubs/QuoteServer/QuoteServer.vbproj; fi
export MONO_IOMAP=all
mono "$SERVER" 8642 &
SERVER_PID=$!
trap 'kill $SERVER_PID 2>/dev/null' EXIT INT TERM
if [ -n "$DISPLAY" ]; then
    mono "$HOST"
else
    xvfb-run -a mono "$HOST"
fi
