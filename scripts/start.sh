#!/bin/bash
# Starts the stand-ins and the program as a school's PC would: prepares the machine (setup.sh), gives
# the program its own settings in Melvirel.exe.config (the connection to the SQL Server stand-in
# encrypted as the program stores it; the home-tuition template at the file shipped in Templates;
# every other server and URL at 127.0.0.1), creates the catalog
# with the program's schema if it is new, and runs Melvirel.exe under Mono (under Xvfb when there is
# no display; its message boxes then wait there unanswered, so give it a DISPLAY to see and answer
# them). MELVIREL_CATALOG names the catalog (default Absence).
ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
source "$ROOT/scripts/setup.sh"
set -e
cd "$ROOT"
export MELVIREL_CATALOG="${MELVIREL_CATALOG:-Absence}"
export MELVIREL_EXE="$ROOT/src/bin/Debug/net48/Melvirel.exe"
# Nothing listens on port 1: the central server, the update server and the public-IP lookups fail
# at once, as they do for a school that cannot reach them.
export MELVIREL_NOWHERE="127.0.0.1:1"

# user32.dll (frmMain's idle timer): stubs/Windows/user32.c, built by setup.sh.
export MELVIREL_USER32="$ROOT/.run/windows/libuser32.so"

# The program's settings in Melvirel.exe.config and the catalog with its schema (scripts/Prepare).
mono .run/prepare/Prepare.exe settings

# Under Mono, My.Settings.Save writes every user setting to the user's user.config, those the program
# did not change as empty values (a Mono bug), and that file would override the settings above on
# the next start; so each start begins from Melvirel.exe.config.
rm -f "${XDG_DATA_HOME:-$HOME/.local/share}"/Melvirel/Melvirel.exe_*/user.config

cd "$(dirname "$MELVIREL_EXE")"
if [ -n "$DISPLAY" ]; then
    exec mono Melvirel.exe "$@"
else
    exec xvfb-run -a mono Melvirel.exe "$@"
fi
