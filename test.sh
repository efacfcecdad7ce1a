#!/usr/bin/env bash
# Installs what is missing, builds every part and runs the tests against a directory stand-in
# of their own (port 3891), which the tests restart with fresh data.
set -euo pipefail
cd "$(dirname "$0")"
./build.sh
DIRECTORY_PORT=3891
. ./settings.sh
stubs/directory/start.sh "$DIRECTORY_PORT"
xvfb-run -a dotnet test --no-build -nologo tests/StandardProject.Tests/StandardProject.Tests.vbproj
