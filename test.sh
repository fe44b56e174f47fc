#!/usr/bin/env bash
# Builds Microreader and its tests, and runs the tests one at a time: they share one X display.
cd "$(dirname "$0")"
. tools/env.sh tests/Microreader.Tests.vbproj tests/bin/Debug/net48
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: *//')
cd tests/bin/Debug/net48
timeout 1200 mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" Microreader.Tests.dll \
    -parallel none -noshadow "$@" | tee xunit.log
code=${PIPESTATUS[0]}
# xunit's summary line: "Total: N, Errors: N, Failed: N, Skipped: N, Time: ..."
read -r total errors failed skipped <<< "$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' xunit.log | tr -dc '0-9 ' | tr -s ' ')"
if [ -z "$total" ]; then echo "0 passed, 1 failed"; exit 1; fi
echo "$((total - errors - failed - skipped)) passed, $((errors + failed)) failed, $skipped skipped"
exit $code
