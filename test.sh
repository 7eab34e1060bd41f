#!/usr/bin/env bash
# The README's test command: installs what is needed, builds everything and runs the tests.
set -e
cd "$(dirname "$0")"
bash stubs/install.sh
export MONO_IOMAP=all
# -noreset: by default Xvfb resets when its last client closes, and refuses a program that opens the
# display at that moment; the test projects run side by side, each opening and closing it.
xvfb-run -a -s "-screen 0 1280x1024x24 -noreset" dotnet test Suite.slnx
