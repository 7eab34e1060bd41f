#!/usr/bin/env bash
# Starts RALDANEX against the console stand-in: bash 002_RALDANEX/start.sh [version]
# Builds both, starts the stand-in (stubs/ConsoleStandIn) on 127.0.0.1:8081 with the page flow of
# raldaNex VERSION (2, 3, 4 or 5; 5 when left out) for as long as the program runs, and points
# [RALDANEX] of Settings.ini beside RALDANEX.exe at it through the stand-in's "seed" helper (address
# and version; its log-on, the password encrypted by RALDANEX's own modCrypt, when none is stored).
# Runs RALDANEX under Mono with the browser engine stand-in (under xvfb-run when there is no display).
set -e
cd "$(dirname "$0")/.."
version=${1:-5}
port=8081
dotnet build -v q -nologo stubs/ConsoleStandIn/ConsoleStandIn.vbproj
dotnet build -v q -nologo 002_RALDANEX/src/RALDANEX.vbproj
console=stubs/ConsoleStandIn/bin/Debug/net48/ConsoleStandIn.exe
program=002_RALDANEX/src/bin/Debug/net48/RALDANEX.exe
mono "$console" seed "$program" "$port" "$version"
mono "$console" "$port" "$version" &
console_pid=$!
trap 'kill $console_pid 2>/dev/null' EXIT
sleep 1
export MONO_IOMAP=all MONO_BROWSER_ENGINE=webkit
if [ -n "$DISPLAY" ]; then
  mono "$program"
else
  xvfb-run -a mono "$program"
fi
