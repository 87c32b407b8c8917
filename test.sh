#!/usr/bin/env bash
# Builds both programs, the stand-ins in stubs/ and the tests, then runs the tests under Mono.
# MariaDB (database/schema.sql loaded) and an X display (DISPLAY, Xvfb) must be up.
set -u
cd "$(dirname "$0")"
dotnet build tests/Tests.vbproj -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
for saida in 002_IDAccess/src 001_RepIDX/src tests; do
  gcc -shared -fPIC -o "$saida/bin/Debug/net48/libftrScanAPI.so" stubs/ftrScanAPI/ftrScanAPI.c || exit 1
done
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
DISPLAY="${DISPLAY:-:99}" MONO_IOMAP=all mono "$runner" tests/bin/Debug/net48/Tests.dll -noshadow | tee /tmp/idtests.log
total=$(grep -o 'Total: [0-9]*' /tmp/idtests.log | tail -1 | grep -o '[0-9]*')
failed=$(grep -o 'Failed: [0-9]*' /tmp/idtests.log | tail -1 | grep -o '[0-9]*')
errors=$(grep -o 'Errors: [0-9]*' /tmp/idtests.log | tail -1 | grep -o '[0-9]*')
failed=$(( ${failed:-0} + ${errors:-0} ))
[ -n "${total:-}" ] || failed=1
echo "$(( ${total:-0} - failed )) passed, $failed failed"
[ "$failed" = 0 ]
