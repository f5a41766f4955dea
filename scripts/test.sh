#!/bin/bash
# Installs what is missing, builds, starts the stand-ins and runs every test under Mono and Xvfb.
ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
source "$ROOT/scripts/setup.sh"
set +e
cd "$ROOT"
xvfb-run -a dotnet test tests/Melvirel.Tests.vbproj --no-build --blame-hang-timeout 5m ${MELVIREL_TEST_FILTER:+--filter "$MELVIREL_TEST_FILTER"} 2>&1 | tee .run/test.log
RC=${PIPESTATUS[0]}
LINE=$(grep -E "Failed:[[:space:]]*[0-9]+, Passed:[[:space:]]*[0-9]+" .run/test.log | tail -1)
FAILED=$(echo "$LINE" | sed -E 's/.*Failed:[[:space:]]*([0-9]+).*/\1/')
PASSED=$(echo "$LINE" | sed -E 's/.*Passed:[[:space:]]*([0-9]+).*/\1/')
echo "${PASSED:-0} passed, ${FAILED:-0} failed"
exit $RC
