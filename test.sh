#!/usr/bin/env bash
# Builds NordeDor.sln and runs every test assembly under Mono inside a virtual X display.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build NordeDor.sln -c Debug -nologo -v:q -clp:ErrorsOnly
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
export MONO_IOMAP=all
status=0
for t in tests/*/bin/Debug/NordeDor*.Tests.dll; do
  # a hung GUI test (a dialog nobody closes) must not hold CI past its limit
  timeout 1800 xvfb-run -a mono "$runner" "$t" -noshadow -parallel none || status=1
done
exit $status
