#!/bin/bash
# Builds SmallReader, PJK, the stand-ins in stubs/ and the tests, then runs the tests under Mono,
# on an Xvfb display with a window manager when no display is set. The tests start the stand-ins
# that they need themselves.
set -e
cd "$(dirname "$0")/.."
if [ -z "${DISPLAY:-}" ]; then
    exec xvfb-run -a -s "-screen 0 1600x1000x24" bash "$0" "$@"
fi
dotnet build stubs/pohoda/pohoda.vbproj -nologo -v q
dotnet build stubs/sqlserver/sqlserver.vbproj -nologo -v q
dotnet build tests/SmallReader.Tests/SmallReader.Tests.vbproj -nologo -v q
if command -v openbox >/dev/null; then
    openbox >/dev/null 2>&1 &  # gives up by itself where a window manager runs already
    sleep 1
    trap 'kill %1 2>/dev/null' EXIT
fi
export MONO_IOMAP=all
mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe \
    tests/SmallReader.Tests/bin/Debug/net48/SmallReader.Tests.dll -noshadow -parallel none "$@"
