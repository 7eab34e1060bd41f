#!/usr/bin/env bash
# Starts MikroRead against the router stand-in: bash 001_MikroRead/start.sh [auto|any]
# Builds both, starts the stand-in (stubs/RouterStandIn) on 127.0.0.1:8728 for as long as the
# program runs, and runs MikroRead under Mono (under xvfb-run when there is no display).
# For auto mode, when Settings.ini beside MikroRead.exe holds no [Mikrotik] Password yet, the
# stand-in's "seed" helper writes IP=127.0.0.1 and its log-in there, the password encrypted
# by MikroRead's own modCrypt.
set -e
cd "$(dirname "$0")/.."
dotnet build -v q -nologo stubs/RouterStandIn/RouterStandIn.vbproj >/dev/null
dotnet build -v q -nologo 001_MikroRead/src/MikroRead.vbproj >/dev/null
router=stubs/RouterStandIn/bin/Debug/net48/RouterStandIn.exe
program=001_MikroRead/src/bin/Debug/net48/MikroRead.exe
mono "$router" seed "$program"
mono "$router" &
router_pid=$!
trap 'kill $router_pid 2>/dev/null' EXIT
for i in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/8728) 2>/dev/null && break; sleep 0.2; done
export MONO_IOMAP=all
if [ -n "$DISPLAY" ]; then
  mono "$program" "$@"
else
  xvfb-run -a mono "$program" "$@"
fi
