#!/usr/bin/env bash
# Builds everything and runs the tests under Mono and Xvfb against the database stand-in.
set -euo pipefail
cd "$(dirname "$0")/.."
stubs/start-database.sh
dotnet build EvteTor.slnx -v q -nologo
export MONO_IOMAP=all
xvfb-run -a mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  tests/bin/Debug/net48/Tests.dll -parallel none -noshadow "$@"
