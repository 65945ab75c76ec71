#!/usr/bin/env bash
# Builds every project and runs every test under Xvfb and Mono (README).
set -e
cd "$(dirname "$0")"
export MONO_IOMAP=all ALSA_CONFIG_PATH=$PWD/stubs/alsa-null.conf
dotnet build Armory.sln
xvfb-run -a dotnet test Armory.sln --no-build
