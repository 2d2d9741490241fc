#!/bin/sh
# Builds the solution and runs the tests under Mono and Xvfb.
set -e
cd "$(dirname "$0")"
dotnet build Dorribex.sln
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
cd tests/Dorribex.Tests/bin/Debug/net48
MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" mono "$packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" Dorribex.Tests.dll -noshadow -parallel none
