#!/bin/bash
# Prepares this machine for Melvirel: installs what is missing, writes the registry values that
# start-up reads into Mono's store, starts CUPS with the cups-pdf printer as the default, builds
# the program and the stand-ins, and starts the SQL Server stand-in on 127.0.0.1.
# Sourced by scripts/test.sh and scripts/start.sh; sets MELVIREL_SQL_PORT and MELVIREL_SQL_DATA.
set -e
ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
export MONO_IOMAP=all
export MELVIREL_SQL_PORT="${MELVIREL_SQL_PORT:-14330}"
export MELVIREL_SQL_DATA="${MELVIREL_SQL_DATA:-$ROOT/.run/sqldata}"
export MELVIREL_SQL_LOGIN=sa MELVIREL_SQL_PASSWORD=StandIn-Pass1
# Windows programs that the program starts (net.exe) have stand-ins in stubs/Windows.
export PATH="$ROOT/stubs/Windows:$PATH"

PKGS="mono-complete xvfb xauth fonts-dejavu-core cups printer-driver-cups-pdf poppler-utils gcc libc6-dev libxss1 libxtst6"
MISSING=""
for p in $PKGS; do dpkg -s "$p" >/dev/null 2>&1 || MISSING="$MISSING $p"; done
if [ -n "$MISSING" ]; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y $MISSING
fi

# Printing ends as a PDF in ~/PDF through cups-pdf.
if ! lpstat -r 2>/dev/null | grep -q "is running"; then cupsd || /usr/sbin/cupsd; sleep 1; fi
if ! lpstat -p PDF >/dev/null 2>&1; then
    lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null || lpadmin -p PDF -v cups-pdf:/ -E
fi
# The PPD gives A4 as 595x842 points, which Mono reads as a Custom 826x1169 paper; 595.44 points
# make it 827x1169, Mono's PaperKind.A4, which the program's prints pick.
if [ -f /etc/cups/ppd/PDF.ppd ]; then
    sed -i '/^\*\(PageSize\|PageRegion\|ImageableArea\|PaperDimension\) A4\//s/595 842/595.44 842/' /etc/cups/ppd/PDF.ppd
fi
lpoptions -d PDF >/dev/null 2>&1 || true

cd "$ROOT"
dotnet build stubs/SqlServer/SqlServer.vbproj -c Release -o .run/sqlserver -v q -nologo
dotnet build stubs/WebSms/WebSms.vbproj -c Release -o .run/websms -v q -nologo
dotnet build stubs/Windows/AutoUpdate/AutoUpdate.vbproj -o .run/windows -v q -nologo
dotnet build scripts/Prepare/Prepare.vbproj -o .run/prepare -v q -nologo
# A Greek Windows' locale values, as frmMain.StartupSequence.vb reads them.
mono .run/prepare/Prepare.exe registry
test -f /etc/mono/registry/LocalMachine/system/currentcontrolset/control/nls/language/values.xml
# user32.dll (frmMain's idle timer) → stubs/Windows/user32.c; scripts/test.sh puts its folder on
# LD_LIBRARY_PATH, where Mono finds "user32.dll" as libuser32.so, and scripts/start.sh maps it.
gcc -shared -fPIC -O2 -o .run/windows/libuser32.so stubs/Windows/user32.c -ldl
dotnet build tests/Melvirel.Tests.vbproj -v q -nologo

mkdir -p "$MELVIREL_SQL_DATA"
if ! (exec 3<>/dev/tcp/127.0.0.1/$MELVIREL_SQL_PORT) 2>/dev/null; then
    nohup dotnet .run/sqlserver/SqlServer.dll --port "$MELVIREL_SQL_PORT" --data "$MELVIREL_SQL_DATA" \
        --login "$MELVIREL_SQL_LOGIN" --password "$MELVIREL_SQL_PASSWORD" > .run/sqlserver.log 2>&1 &
    for i in $(seq 1 50); do (exec 3<>/dev/tcp/127.0.0.1/$MELVIREL_SQL_PORT) 2>/dev/null && break; sleep 0.2; done
fi
