#!/bin/bash
# The test command: builds the program and its tests, then runs them under Mono and Xvfb against
# the module stand-in (stubs/start.sh).
set -e
cd "$(dirname "$0")/.."
dotnet build -nologo -v q tests/ESPProg.Tests.vbproj
packages=$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: //')
bash stubs/start.sh mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/bin/Debug/net48/ESPProg.Tests.dll "$@"
