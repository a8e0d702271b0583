#!/usr/bin/env bash
# Builds the solution and runs every test project under Mono (xunit.runner.console, inside xvfb-run).
# Ends with one line "N passed, N failed" and exits non-zero when a test fails or the build breaks.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
# The program keeps its settings in the user's application data folder: the tests get a folder of their own.
export XDG_CONFIG_HOME=$(mktemp -d)
dotnet build Landador.sln -c Release -v q -nologo || { echo "0 passed, 1 failed"; exit 1; }
runner=$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
passed=0; failed=0
for dll in tests/C1.Tests/bin/Release/net48/C1.Tests.dll tests/Landador.Tests/bin/Release/net48/Landador.Tests.dll; do
  out=$(xvfb-run -a mono "$runner" "$dll" -parallel none -noshadow 2>&1)
  echo "$out"
  total=$(echo "$out" | sed -nE 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+).*/\1 \2 \3/p' | tail -1)
  if [ -z "$total" ]; then failed=$((failed + 1)); continue; fi
  set -- $total
  passed=$((passed + $1 - $2 - $3)); failed=$((failed + $2 + $3))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
