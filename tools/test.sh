#!/usr/bin/env bash
# Builds the program and its tests and runs the tests under Mono with a virtual display.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/SOLVONEX.Tests.vbproj -nologo -v q
export MONO_IOMAP=all
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
xvfb-run -a mono "$runner" tests/bin/Debug/net48/SOLVONEX.Tests.dll -noshadow -parallel none
