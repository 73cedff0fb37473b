#!/usr/bin/env bash
# The README's test command: starts the stand-in vendor server, builds, and runs the tests under
# Xvfb with REG on PATH and a registry of their own.
set -e
cd "$(dirname "$0")/.."
bash stubs/start-server.sh
dotnet build tests/DPHwMig.Tests.vbproj
export MONO_IOMAP=all PATH="$PWD/stubs/REG:$PATH" MONO_REGISTRY_PATH="$(mktemp -d)" XDG_DATA_HOME="$(mktemp -d)"
xvfb-run -a -s "-screen 0 1024x768x24" mono tests/bin/xunit.console.exe tests/bin/DPHwMig.Tests.dll -noappdomain
