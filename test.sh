#!/usr/bin/env bash
# Builds every project of the solution, then runs each test class of tests/ with the xunit
# console runner under Mono and Xvfb (one process each, with a time limit: Mono's WinForms does
# not stand a whole run of the program's windows in one process). Prints "N passed, N failed"
# and fails when the build or a test does.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build DirectPlanning.sln -nologo -v q -clp:ErrorsOnly || exit 1
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe 2>/dev/null)
total=0; failed=0; skipped=0; errors=0; rc=0
log=$(mktemp)
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
  [ -f "$dll" ] || continue
  project=${dll%%/bin/*}
  namespace=$(sed -n 's:.*<RootNamespace>\(.*\)</RootNamespace>.*:\1:p' "$project"/*.vbproj)
  for class in $(sed -n 's/^Public Class \([A-Za-z0-9_]*Tests\)\r\{0,1\}$/\1/p' "$project"/*.vb); do
    timeout 900 xvfb-run -a -s "-screen 0 1600x1200x24" mono "$runner" "$dll" -noappdomain -parallel none -class "$namespace.$class" > "$log" 2>&1
    r=$?
    cat "$log"
    [ $r -eq 0 ] || rc=1
    line=$(sed -n 's/.*Total: *\([0-9]*\), Errors: *\([0-9]*\), Failed: *\([0-9]*\), Skipped: *\([0-9]*\).*/\1 \2 \3 \4/p' "$log" | tail -1)
    if [ -z "$line" ]; then echo "$namespace.$class: no result (exit $r)"; errors=$((errors + 1)); continue; fi
    read -r t e f s <<< "$line"
    total=$((total + t)); errors=$((errors + e)); failed=$((failed + f)); skipped=$((skipped + s))
  done
done
rm -f "$log"
echo "$((total - failed - skipped)) passed, $((failed + errors)) failed"
[ "$rc" -eq 0 ] && [ "$failed" -eq 0 ] && [ "$errors" -eq 0 ]
