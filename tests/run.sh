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
cd tests/bin/Debug && rm -f results.xml
# The totals come from the results file (the runner ends non-zero when a test fails).
MONO_IOMAP=all FONTCONFIG_FILE=$root/stubs/fonts.conf LD_PRELOAD=$PWD/libptymodem.so mono xunit.console.exe \
  InterLock.Tests.dll -noappdomain -noshadow -xml results.xml "$@" || true
totals=$(sed -n 's/.*<assembly [^>]* total="\([0-9]*\)" passed="\([0-9]*\)" failed="\([0-9]*\)".* errors="\([0-9]*\)".*/\1 \2 \3 \4/p' results.xml)
read -r total passed failed errors <<<"${totals:-0 0 1 0}"
echo "$passed passed, $failed failed"
[ "$total" -gt 0 ] && [ "$failed" -eq 0 ] && [ "$errors" -eq 0 ]
