#!/usr/bin/env bash
# Starts InterLock on the current DISPLAY with the stand-ins it needs: builds it if needed, starts the door lock
# on its serial line (/dev/ttyUSB0), the card reader and the PDF printer, and stops the lock when the program ends.
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD
dotnet build src/InterLock.vbproj -nologo -v q -clp:ErrorsOnly
mkdir -p "$HOME/Desktop"   # Mono's file dialogs open there and complain when it is missing
bash stubs/devices.sh start >/dev/null
trap 'bash "$root/stubs/devices.sh" stop' EXIT
cd src/bin/Debug
FONTCONFIG_FILE=$root/stubs/fonts.conf MONO_IOMAP=all LD_PRELOAD=$PWD/libptymodem.so mono InterLock.exe
