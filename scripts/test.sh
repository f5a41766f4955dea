#!/bin/bash
# Installs what is missing, builds, starts the stand-ins and runs every test under Mono and Xvfb.
ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
source "$ROOT/scripts/setup.sh"
set +e
cd "$ROOT"
# The test process finds the user32.dll stand-in (built by setup.sh) as libuser32.so there.
export LD_LIBRARY_PATH="$ROOT/.run/windows${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
# A temp folder of this checkout's own (the Excel stand-in's shown workbooks, the tests' files), so
# that runs of two checkouts on one machine do not read each other's files.
export TMPDIR="$ROOT/.run/tmp"
mkdir -p "$TMPDIR"
# Mono's file dialog opens in the last folder it kept in ~/.mono/mwf_config; a folder of a removed
# checkout makes it hang, so each run starts without it.
rm -f "$HOME/.mono/mwf_config"
xvfb-run -a dotnet test tests/Melvirel.Tests.vbproj --no-build --blame-hang-timeout 5m ${MELVIREL_TEST_FILTER:+--filter "$MELVIREL_TEST_FILTER"} 2>&1 | tee .run/test.log
RC=${PIPESTATUS[0]}
LINE=$(grep -E "Failed:[[:space:]]*[0-9]+, Passed:[[:space:]]*[0-9]+" .run/test.log | tail -1)
FAILED=$(echo "$LINE" | sed -E 's/.*Failed:[[:space:]]*([0-9]+).*/\1/')
PASSED=$(echo "$LINE" | sed -E 's/.*Passed:[[:space:]]*([0-9]+).*/\1/')
echo "${PASSED:-0} passed, ${FAILED:-0} failed"
exit $RC
