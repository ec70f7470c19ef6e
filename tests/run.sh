#!/usr/bin/env bash
# Builds the program and its tests, then runs every test under Mono in a virtual X display.
set -eo pipefail
cd "$(dirname "$0")"
dotnet build LogReceiverOPH.Tests.vbproj -nologo -v q
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
status=0
xvfb-run -a -s "-screen 0 1280x1024x24" \
  mono "$runner" bin/Debug/net48/LogReceiverOPH.Tests.dll -noappdomain -parallel none "$@" | tee /tmp/xunit.out || status=$?
awk -F'[:,] *' '/Total: /{print $2-$4-$6-$8 " passed, " $6+$4 " failed, " $8 " skipped"}' /tmp/xunit.out | tail -1
exit $status
