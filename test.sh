#!/usr/bin/env bash
# Builds every part that builds (through the test projects that reference them) and runs each
# test project under mono with the xunit console runner. Its last line is "N passed, N failed".
cd "$(dirname "$0")"
export MONO_IOMAP=all
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
passed=0; failed=0
for proj in tests/*/*.vbproj; do
  name=$(basename "$proj" .vbproj)
  if ! dotnet build "$proj" -nologo -v q -clp:ErrorsOnly; then
    echo "BUILD FAILED: $proj"; failed=$((failed + 1)); continue
  fi
  out=$(timeout 900 mono "$runner" "$(dirname "$proj")/bin/Debug/net48/$name.dll" -nologo 2>&1)
  echo "$out"
  summary=$(echo "$out" | grep -E "^ +$name +Total:" | tail -1)
  if [ -z "$summary" ]; then echo "NO RESULT: $name"; failed=$((failed + 1)); continue; fi
  total=$(echo "$summary" | sed -E 's/.*Total: ([0-9]+).*/\1/')
  bad=$(echo "$summary" | sed -E 's/.*Errors: ([0-9]+), Failed: ([0-9]+).*/\1 + \2/')
  skipped=$(echo "$summary" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
  failed=$((failed + bad)); passed=$((passed + total - skipped - (bad)))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
