#!/bin/bash
# Builds WELNONO and its tests, then runs the tests with xunit.runner.console's net48 runner under mono.
set -e
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build src/WELNONO.vbproj -nologo -v q
dotnet build tests/WELNONO.Tests.vbproj -nologo -v q
RUNNER=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48)
mono "$RUNNER/xunit.console.exe" tests/bin/WELNONO.Tests.dll -noappdomain -parallel none "$@"
