#!/bin/bash
# Builds every part into bin/, does the installer's part (setup.sh) and runs the tests under Mono,
# in a virtual X display.
set -e
cd "$(dirname "$0")"
export MONO_IOMAP=all MONO_PATH="$PWD/bin"
dotnet build QANet.slnx -v q -nologo
bash setup.sh
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
xvfb-run -a mono "$packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" bin/Tests.dll "$@"
