#!/usr/bin/env bash
# Starts the program under Mono against the stand-in tester in stubs/, building it first.
# Usage: bash start.sh [RECORDS]   RECORDS: a file of 21-byte test records that the tester holds
# (an empty tester without one). On Xvfb where there is no display.
set -eu
run=$(mktemp -d)
records=$(realpath "${1:-$run/records.dat}")
touch "$records"
cd "$(dirname "$0")"
source setup.sh
dotnet build -nologo -v q src/MemoryPATDownloadUtility.vbproj
dotnet build -nologo -v q stubs/Tester/Tester.vbproj
socat pty,raw,echo=0,link="$run/COM5" EXEC:"mono $PWD/stubs/Tester/bin/Debug/net48/Tester.exe $records" &
tester=$!
trap 'kill $tester 2>/dev/null; rm -rf "$run"' EXIT
while [ ! -e "$run/COM5" ]; do sleep 0.1; done
exe=$PWD/src/bin/Debug/net48/MemoryPATDownloadUtility.exe
preload=$PWD/stubs/bin/serialpty.so
cd "$run"
display=; [ -n "${DISPLAY:-}" ] || display="xvfb-run -a"
$display env WMI_SERIAL_CONTROLLERS="MemoryPAT Tester - SyroVia (COM5)" LD_PRELOAD="$preload" mono "$exe"
