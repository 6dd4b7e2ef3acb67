#!/bin/bash
# Installs what is missing, starts PostgreSQL with the procedure loaded, builds, runs the tests.
set -e
. "$(dirname "$0")/setup.sh"
dotnet build tests/UDP.Tests.vbproj
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
xvfb-run -a mono "$runner" tests/bin/Debug/net48/UDP.Tests.dll -parallel none
