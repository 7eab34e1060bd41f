#!/usr/bin/env bash
# The README's test command: installs what is needed, builds everything and runs the tests.
set -e
cd "$(dirname "$0")"
bash stubs/install.sh
export MONO_IOMAP=all
# Fresh MSBuild nodes under xvfb-run: a node left by an earlier build has no DISPLAY for the tests.
export MSBUILDDISABLENODEREUSE=1
xvfb-run -a dotnet test Suite.slnx
