#!/usr/bin/env bash
# Builds the program and its tests, runs the tests under Mono on a virtual display and ends with "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
dotnet build tests/MealServicePlanner.Tests -nologo -v q || exit 1
out=$(MONO_IOMAP=all LANG=ja_JP.UTF-8 timeout 900 xvfb-run -a -s "-screen 0 1600x1000x24" mono --debug \
  tests/MealServicePlanner.Tests/bin/Debug/net48/MealServicePlanner.Tests.exe \
  ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe 2>&1)
rc=$?
echo "$out"
echo "$out" | sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped.*/\1 \2 \3/p' |
  { read -r total errors failed || { echo "0 passed, 1 failed"; exit 1; }; echo "$((total - failed)) passed, $((failed + errors)) failed"; }
exit $rc
