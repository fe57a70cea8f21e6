#!/bin/bash
# Builds the solution and runs every test (xunit.console under Mono, windows under Xvfb).
set -e
cd "$(dirname "$0")/.."
dotnet build WeatherCommander.slnx -c Debug -nologo -v q
bash stubs/setup.sh
RUNNER="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
export MONO_IOMAP=all MONO_REGISTRY_PATH="$PWD/stubs/registry"
RUN="mono $RUNNER tests/CsTests/bin/Debug/net48/CsTests.dll tests/VbTests/bin/Debug/net48/VbTests.dll -verbose -parallel none"
if [ -z "$DISPLAY" ]; then xvfb-run -a -s "-screen 0 1600x1200x24" $RUN; else $RUN; fi
