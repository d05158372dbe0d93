#!/usr/bin/env bash
# Builds the program and its tests, runs them with xunit's console runner under Mono on an X
# display (xvfb-run gives one when none is set), and ends with a line "N passed, N failed".
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests -c Release -nologo -v q
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
run=(mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/bin/Release/net48/ImagingProto.Tests.dll)
if [ -z "${DISPLAY:-}" ]; then
  run=(xvfb-run -a -s "-screen 0 1280x1024x24" "${run[@]}")
fi
log=$(mktemp)
status=0
"${run[@]}" | tee "$log" || status=$?
awk -F'[:,] *' '/Total: /{print $2-$6-$8 " passed, " $6+$4 " failed, " $8 " skipped"}' "$log"
rm -f "$log"
exit $status
