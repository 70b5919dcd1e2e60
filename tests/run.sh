#!/bin/bash
# Builds SmallReader, PJK, the stand-ins in stubs/ and the tests, then runs the tests under Mono
# (with Xvfb when no display is set). The tests start the stand-ins that they need themselves.
set -e
cd "$(dirname "$0")/.."
dotnet build stubs/pohoda/pohoda.vbproj -nologo -v q
dotnet build stubs/sqlserver/sqlserver.vbproj -nologo -v q
dotnet build tests/SmallReader.Tests/SmallReader.Tests.vbproj -nologo -v q
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
export MONO_IOMAP=all
cmd=(mono "$runner" tests/SmallReader.Tests/bin/Debug/net48/SmallReader.Tests.dll -noshadow -parallel none "$@")
if [ -z "${DISPLAY:-}" ]; then
    xvfb-run -a -s "-screen 0 1600x1000x24" "${cmd[@]}"
else
    "${cmd[@]}"
fi
