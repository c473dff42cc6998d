#!/usr/bin/env bash
# Builds and runs the tests (the site must be up: ./start.sh); the last line is "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")"
dotnet build tests/Tests.vbproj -nologo -v:q || { echo "0 passed, 1 failed"; exit 1; }
pkgs=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: *//')
log=$(mktemp)
mono "$pkgs/xunit.runner.console/2.9.3/tools/net452/xunit.console.exe" tests/bin/Tests.dll -parallel none | tee "$log"
summary=$(grep -A1 "=== TEST EXECUTION SUMMARY ===" "$log" | grep -o "Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*")
rm -f "$log"
if [ -z "$summary" ]; then echo "0 passed, 1 failed"; exit 1; fi
read -r total errors failed skipped <<< "$(echo "$summary" | tr -cs '0-9' ' ')"
echo "$((total - failed - skipped)) passed, $((failed + errors)) failed"
[ $((failed + errors)) -eq 0 ]
