#!/bin/bash
# Builds the program, its stand-ins and the tests, then runs the tests under mono on a virtual display.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build Tests.vbproj -nologo -v q -clp:ErrorsOnly
RUNNER="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net48"
cd bin/Debug/net48
# The runner is run from beside VJControl.exe, which finds its ini and programs in its own folder.
cp "$RUNNER"/* .
MONO_IOMAP=all xvfb-run -a -s "-screen 0 1400x900x24" mono xunit.console.exe Tests.dll -noshadow -parallel none "$@"
