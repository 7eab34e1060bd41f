#!/usr/bin/env bash
# PcReader's start command: start.sh [COMPUTER] [HARDDRIVES] [PROCESSES] [SERVICES] [MANUAL]
# Run as root: builds PcReader with its stand-ins for the Windows host, seeds Mono's registry with
# the values Windows would hold (stubs/RegistrySeed), serves https://ip.example/ip/ from the web
# stand-in while PcReader runs, and runs PcReader in its folder, where it writes Settings.ini and
# its XML files.
set -e
here=$(cd "$(dirname "$0")" && pwd)
stubs=$(cd "$here/../stubs" && pwd)
for project in "$here/src/PcReader.vbproj" "$stubs/RegistrySeed/RegistrySeed.vbproj" "$stubs/WebStandIn/WebStandIn.vbproj"; do
  dotnet build -nologo -v q "$project" >/dev/null
done

mono "$stubs/RegistrySeed/bin/Debug/net48/RegistrySeed.exe"

(cd "$stubs/WebStandIn/bin/Debug/net48" && exec mono WebStandIn.exe >/dev/null) &
web=$!
trap 'kill $web 2>/dev/null' EXIT
for i in $(seq 40); do (exec 3<>/dev/tcp/127.0.0.1/443) 2>/dev/null && break; sleep 0.25; done

cd "$here/src/bin/Debug/net48"
export MONO_IOMAP=all
if [ -n "$DISPLAY" ]; then
  mono PcReader.exe "$@"
else
  xvfb-run -a mono PcReader.exe "$@"
fi
