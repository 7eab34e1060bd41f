#!/usr/bin/env bash
# The README's test command: installs what is needed, builds everything and runs the tests.
set -e
cd "$(dirname "$0")"
bash stubs/install.sh
export MONO_IOMAP=all
xvfb-run -a dotnet test Suite.slnx
