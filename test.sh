#!/usr/bin/env bash
# Builds the program, its stand-ins and its tests, and runs the tests under Mono on Xvfb, with the
# program's folders under a new home folder, and xdg-open handing what the program opens to no
# browser.
set -eu
cd "$(dirname "$0")"
source setup.sh
dotnet build -nologo -v q tests/MemoryPATDownloadUtility.Tests.vbproj
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
home=$(mktemp -d)
trap 'rm -rf "$home"' EXIT
timeout 600 xvfb-run -a env HOME="$home" BROWSER=true LD_PRELOAD="$PWD/stubs/bin/serialpty.so" \
    mono "$runner" tests/bin/Debug/net48/MemoryPATDownloadUtility.Tests.dll -noappdomain -parallel none
