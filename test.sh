#!/usr/bin/env bash
# Builds CMSPro and its tests, runs the tests under Mono and ends with "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build CMSPro.sln -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
PACKAGES=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: *//')
OUT=$(mktemp)
mono "$PACKAGES/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" \
  tests/CMSPro.Tests/bin/CMSPro.Tests.dll -noshadow -parallel none "$@" 2>&1 | tee "$OUT"
SUMMARY=$(grep -E 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+' "$OUT" | tail -1)
rm -f "$OUT"
if [ -z "$SUMMARY" ]; then echo "0 passed, 1 failed"; exit 1; fi
TOTAL=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$SUMMARY")
ERRORS=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$SUMMARY")
FAILED=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$SUMMARY")
SKIPPED=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$SUMMARY")
PASSED=$((TOTAL - FAILED - SKIPPED))
FAILED=$((FAILED + ERRORS))
echo "$PASSED passed, $FAILED failed"
[ "$FAILED" -eq 0 ] && [ "$TOTAL" -gt 0 ]
