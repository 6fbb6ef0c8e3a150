#!/usr/bin/env bash
# Builds everything and runs all tests under Mono (screens under Xvfb); ends with 'N passed, N failed'.
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
export TMPDIR=$(mktemp -d) # the hosts' data folders (module settings saved between runs) of this run only
dotnet build REX.sln -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
passed=0; failed=0
for dll in tests/*/bin/Debug/*.Tests.dll; do
  xml=$(mktemp)
  timeout 1800 xvfb-run -a mono "$runner" "$dll" -noshadow -parallel none -xml "$xml"
  p=$(grep -o 'passed="[0-9]*"' "$xml" | head -1 | tr -dc 0-9); f=$(grep -o ' failed="[0-9]*"' "$xml" | head -1 | tr -dc 0-9)
  e=$(grep -o ' errors="[0-9]*"' "$xml" | head -1 | tr -dc 0-9)
  passed=$((passed + ${p:-0})); failed=$((failed + ${f:-1} + ${e:-0}))
  rm -f "$xml"
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
