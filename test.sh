#!/bin/bash
# Builds every part into bin/ and runs the tests under Mono, in a virtual X display.
set -e
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build QANet.slnx -v q -nologo
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
xvfb-run -a mono "$packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" tests/bin/Tests.dll "$@"
