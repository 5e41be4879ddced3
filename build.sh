#!/bin/sh
# Builds every part of Lanmelix into bin/ and runs all tests under Mono (in a virtual X display,
# since the screens' tests open windows). The last line is the test runner's totals.
set -e
cd "$(dirname "$0")"
dotnet build Lanmelix.slnx -nologo -v:q -clp:ErrorsOnly
export MONO_IOMAP=all
RUNNER=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$RUNNER" bin/CSharpTests.dll bin/VBTests.dll -noshadow -noappdomain -parallel none
