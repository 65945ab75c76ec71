#!/usr/bin/env bash
# Builds every project and runs every test under Xvfb and Mono (README). Xvfb runs with -noreset: without it the server
# resets when one test host closes its last window connection, and another test host connecting then finds no display.
set -e
cd "$(dirname "$0")"
export MONO_IOMAP=all ALSA_CONFIG_PATH=$PWD/stubs/alsa-null.conf
dotnet build Armory.sln
xvfb-run -a -s "-screen 0 1280x1024x24 -noreset" dotnet test Armory.sln --no-build
