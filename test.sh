#!/usr/bin/env bash
# Builds everything in the solution and runs all the tests under Mono and Xvfb (README.md).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build LCIC-4CH.slnx -nologo -v q
cd tests/bin/Debug/net48
xvfb-run -a mono "$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" Tests.dll
