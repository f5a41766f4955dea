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
# Mono plays a system sound for each message box with an icon. With no sound card ALSA has no
# default device, and each sound keeps a thread-pool thread busy for good, until the timer that
# answers the message boxes (TestHost.Watch) no longer gets a thread and a run hangs. A null
# default device takes the sounds.
printf 'pcm.!default { type null }\n' > "$ROOT/.run/asound.conf"
export ALSA_CONFIG_PATH="$ROOT/.run/asound.conf"
# A native crash in Mono (libgdiplus) prints its stack traces and ends the test process at once;
# without this Mono hands the crash to gdb, which hangs the run until the blame timeout.
export MONO_DEBUG=no-gdb-backtrace
RESULTS="$ROOT/.run/results"
rm -rf "$RESULTS"
: > .run/test.log
: > .run/done.txt
FILTER="$MELVIREL_TEST_FILTER"
PASSED=0
FAILED=0
for ATTEMPT in 1 2 3; do
    # Mono's file dialog opens in the last folder it kept in ~/.mono/mwf_config; a folder of a
    # removed checkout makes it hang, so each run starts without it.
    rm -f "$HOME/.mono/mwf_config"
    xvfb-run -a dotnet test tests/Melvirel.Tests.vbproj --no-build --blame-hang-timeout 2m --results-directory "$RESULTS/$ATTEMPT" --logger "console;verbosity=normal" ${FILTER:+--filter "$FILTER"} 2>&1 | tee .run/attempt.log
    RC=${PIPESTATUS[0]}
    cat .run/attempt.log >> .run/test.log
    PASSED=$((PASSED + $(grep -cE '^  Passed Melvirel\.' .run/attempt.log)))
    FAILED=$((FAILED + $(grep -cE '^  Failed Melvirel\.' .run/attempt.log)))
    # Mono's test process now and then crashes in libgdiplus or stops answering (the blame
    # collector ends it after two minutes without a result). Only then is the run made again, of
    # the tests whose results did not come back (a theory when any of its cases was running).
    grep -q "Test Run Aborted" .run/attempt.log && [ "$ATTEMPT" -lt 3 ] || break
    SEQUENCE=$(ls "$RESULTS/$ATTEMPT"/*/Sequence_*.xml 2>/dev/null | head -1)
    RUNNING=$([ -n "$SEQUENCE" ] && grep -o 'Name="[^"]*" DisplayName="[^"]*" Source="[^"]*" Completed="False"' "$SEQUENCE" | sed -E 's/^Name="([^"(]*).*/\1/')
    grep -E '^  (Passed|Failed|Skipped) Melvirel\.' .run/attempt.log | sed -E 's/^  [A-Za-z]+ ([^ (]*).*/\1/' |
        grep -vxF "${RUNNING:-none}" >> .run/done.txt
    DONE=$(sort -u .run/done.txt | sed 's/^/FullyQualifiedName!=/' | paste -sd '&')
    FILTER="${MELVIREL_TEST_FILTER:+($MELVIREL_TEST_FILTER)${DONE:+&}}$DONE"
    echo "The test process crashed or hung; running the tests it had not finished again."
done
[ "$FAILED" -gt 0 ] && RC=1
echo "$PASSED passed, $FAILED failed"
exit $RC
