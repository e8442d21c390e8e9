#!/usr/bin/env bash
# Builds everything in the solution and runs all the tests under Mono and Xvfb, with a window
# manager (Mono raises Form.Activated, where the programs start their work, only under one).
# Arguments go to xunit's console runner, e.g. bash test.sh -class Tests.VelnerioJobTests
set -euo pipefail
cd "$(dirname "$0")"
dotnet build LCIC-4CH.slnx -nologo -v q
cd tests/bin/Debug/net48
export MONO_IOMAP=all   # the programs' paths use backslashes
xvfb-run -a -s "-screen 0 1280x1024x24" bash -c 'openbox >/dev/null 2>&1 & sleep 1; exec mono "$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" Tests.dll "$@"' bash "$@"
