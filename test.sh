#!/usr/bin/env bash
# Installs what the machine lacks (Mono and Xvfb from Debian's packages), builds both programs
# and the tests, and runs the tests under Xvfb with the stand-in of stubs/.
set -euo pipefail
cd "$(dirname "$0")"
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v gcc >/dev/null; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-devel xvfb xauth gcc >/dev/null
fi
dotnet build Converters.sln -v q -nologo
runner=$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472" -name xunit.console.exe)
status=0
xvfb-run -a timeout 900 stubs/mono.sh --debug "$runner" Tests/bin/Debug/net48/Tests.dll -noshadow -parallel none | tee Tests/bin/run.log || status=$?
# The closing line in the plain form: N passed, N failed.
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' Tests/bin/run.log |
  awk '{ print $1 - $2 - $3 - $4 " passed, " $2 + $3 " failed" }'
exit "$status"
