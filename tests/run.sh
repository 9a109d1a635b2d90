#!/usr/bin/env bash
# Builds the program and its tests, starts the device stand-ins, runs the tests on the current DISPLAY
# and prints a closing line "N passed, N failed". Extra arguments go to the xunit console (e.g. -method NAME).
set -euo pipefail
cd "$(dirname "$0")/.."
root=$PWD
dotnet build tests/InterLock.Tests.vbproj -nologo -v q -clp:ErrorsOnly
mkdir -p "$HOME/Desktop"   # Mono's file dialogs open there and complain when it is missing
bash stubs/devices.sh start
trap 'bash "$root/stubs/devices.sh" stop' EXIT
cd tests/bin/Debug
status=0
FONTCONFIG_FILE=$root/stubs/fonts.conf MONO_IOMAP=all LD_PRELOAD=$PWD/libptymodem.so mono xunit.console.exe InterLock.Tests.dll -noappdomain -noshadow \
  -xml results.xml "$@" || status=$?
sed -n 's/.*<assembly [^>]*passed="\([0-9]*\)" failed="\([0-9]*\)".*/\1 passed, \2 failed/p' results.xml
exit $status
