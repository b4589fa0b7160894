#!/bin/bash
# Builds the library and its tests, then runs the tests under Mono (Boehm collector, see README) with no display.
set -eo pipefail
cd "$(dirname "$0")"
dotnet build -nologo -v q LorroZoDatabases.Tests.vbproj
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
set +e
env -u DISPLAY mono --gc=boehm "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    bin/Debug/net48/LorroZoDatabases.Tests.dll -noshadow "$@" | tee /tmp/lorrozo-tests.log
status=${PIPESTATUS[0]}
set -e
summary=$(grep -E "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+" /tmp/lorrozo-tests.log | tail -1)
total=$(echo "$summary" | sed -E 's/.*Total: ([0-9]+).*/\1/')
errors=$(echo "$summary" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
failed=$(echo "$summary" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
skipped=$(echo "$summary" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
[ -n "$summary" ] && echo "$((total - failed - errors - skipped)) passed, $((failed + errors)) failed, $skipped skipped"
exit $status
