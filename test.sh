#!/bin/bash
# Builds the program, the replacements, the device stand-in and the tests; runs all tests under Xvfb.
set -e
cd "$(dirname "$0")"
export MONO_IOMAP=all
for s in DB/*.sql; do [ -f "${s%.sql}.db" ] || sqlite3 "${s%.sql}.db" < "$s"; done
dotnet build stubs/DeviceSim/DeviceSim.vbproj -nologo -v q
dotnet build tests/tests.vbproj -nologo -v q
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
set +e
timeout 900 xvfb-run -a -s "-screen 0 1280x720x24" mono "$runner" EXE/AVM03.Tests.dll -noshadow | tee /tmp/avm03-tests.txt
rc=${PIPESTATUS[0]}
grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*' /tmp/avm03-tests.txt | tail -1 |
  awk -F'[:,] *' '{ print $2 - $6 - $4 " passed, " $6 + $4 " failed" }'
exit $rc
