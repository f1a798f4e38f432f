#!/usr/bin/env bash
# Builds every project of the solution, then runs every test assembly of tests/ with the xunit
# console runner under Mono and Xvfb. Prints "N passed, N failed" and fails when a build or a test does.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build DirectPlanning.sln -nologo -v q -clp:ErrorsOnly || exit 1
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe 2>/dev/null)
dlls=$(ls tests/*/bin/Debug/net48/*.Tests.dll 2>/dev/null)
if [ -z "$dlls" ]; then echo "0 passed, 0 failed"; exit 0; fi
log=$(mktemp)
xvfb-run -a -s "-screen 0 1600x1200x24" mono "$runner" $dlls -noappdomain -parallel none 2>&1 | tee "$log"
rc=${PIPESTATUS[0]}
total=0; failed=0; skipped=0; errors=0
while read -r t e f s; do
  total=$((total + t)); errors=$((errors + e)); failed=$((failed + f)); skipped=$((skipped + s))
done < <(sed -n 's/.*Total: *\([0-9]*\), Errors: *\([0-9]*\), Failed: *\([0-9]*\), Skipped: *\([0-9]*\).*/\1 \2 \3 \4/p' "$log")
rm -f "$log"
echo "$((total - failed - skipped)) passed, $((failed + errors)) failed"
[ "$rc" -eq 0 ] && [ "$failed" -eq 0 ] && [ "$errors" -eq 0 ]
