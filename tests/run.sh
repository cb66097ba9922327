#!/usr/bin/env bash
# Builds the solution and runs every test under Mono and Xvfb, installing them when missing.
set -euo pipefail
cd "$(dirname "$0")/.."
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete xvfb xauth >/dev/null
fi
dotnet build GisAddIn.sln -nologo -v q
export MONO_IOMAP=all
set +e
xvfb-run -a -s "-screen 0 1280x800x24" mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  tests/bin/Debug/net48/Tests.dll -noappdomain -parallel none | tee /tmp/gis-tests.log
rc=${PIPESTATUS[0]}
set -e
awk '/Tests  Total:/ { gsub(",", ""); print ($3 - $5 - $7 - $9) " passed, " ($5 + $7) " failed, " $9 " skipped" }' /tmp/gis-tests.log
exit "$rc"
