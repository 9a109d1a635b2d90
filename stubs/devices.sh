#!/bin/sh
# Stand-ins for the program's two devices: the door lock on the serial line and the USB card reader.
#   devices.sh start                  socat pty pair (one end linked at /dev/ttyUSB0) and the door-lock
#                                     stand-in (stubs/DoorLock, built if needed) on the other end, in the
#                                     background; prints the LD_PRELOAD to run the program with. It also
#                                     makes sure CUPS runs with a default PDF printer (cups-pdf, files
#                                     in ~/PDF), which the program prints on
#   devices.sh stop                   stops both
#   devices.sh touch <16-hex-id>      touches a card on the lock
#   devices.sh card <16-hex-id>|off   puts a card on the USB reader / takes it off
#   devices.sh preload                prints the LD_PRELOAD value
# Run the program as:  cd src/bin/Debug && LD_PRELOAD=$PWD/libptymodem.so MONO_IOMAP=all mono InterLock.exe
# (libptymodem.so gives the pty the modem lines Mono's SerialPort asks for). Environment:
# DOORLOCK_DIR (default /tmp/doorlock: pids, log, the lock's end of the line, touches),
# DOORLOCK_PORT (default /dev/ttyUSB0), SONY_IDM_CARD (default /tmp/sony_idm_card, read by libsony_idm.so).
set -e
STUBS=$(cd "$(dirname "$0")" && pwd)
EXEDIR=$(dirname "$STUBS")/src/bin/Debug
LOCK=$STUBS/DoorLock/bin/Debug/DoorLock.exe
export DOORLOCK_DIR=${DOORLOCK_DIR:-/tmp/doorlock}
PORT=${DOORLOCK_PORT:-/dev/ttyUSB0}
CARD=${SONY_IDM_CARD:-/tmp/sony_idm_card}

stop() {
    for p in lock socat; do
        [ -f "$DOORLOCK_DIR/$p.pid" ] && kill "$(cat "$DOORLOCK_DIR/$p.pid")" 2>/dev/null || true
        rm -f "$DOORLOCK_DIR/$p.pid"
    done
}

case "$1" in
start)
    stop
    mkdir -p "$DOORLOCK_DIR" "$EXEDIR"
    [ "$LOCK" -nt "$STUBS/DoorLock/DoorLock.vb" ] || dotnet build -nologo -v q "$STUBS/DoorLock/DoorLock.vbproj" >&2
    [ -f "$EXEDIR/libptymodem.so" ] || make -s -C "$STUBS/native" OUT="$EXEDIR"
    pgrep -x cupsd >/dev/null || cupsd
    lpstat -p PDF >/dev/null 2>&1 || { lpadmin -p PDF -v cups-pdf:/ -E -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd && lpoptions -d PDF >/dev/null; }
    rm -f "$PORT" "$DOORLOCK_DIR/pty"
    socat pty,raw,echo=0,link="$PORT" pty,raw,echo=0,link="$DOORLOCK_DIR/pty" >"$DOORLOCK_DIR/socat.log" 2>&1 &
    echo $! >"$DOORLOCK_DIR/socat.pid"
    while [ ! -e "$DOORLOCK_DIR/pty" ] || [ ! -e "$PORT" ]; do sleep 0.1; done
    mono "$LOCK" serve "$DOORLOCK_DIR/pty" >"$DOORLOCK_DIR/lock.log" 2>&1 &
    echo $! >"$DOORLOCK_DIR/lock.pid"
    i=0; until grep -q ready "$DOORLOCK_DIR/lock.log"; do i=$((i+1)); [ $i -lt 300 ] || { echo "door lock did not start" >&2; exit 1; }; sleep 0.1; done
    echo "LD_PRELOAD=$EXEDIR/libptymodem.so" ;;
stop) stop ;;
touch) mono "$LOCK" touch "$2" ;;
card)
    if [ "$2" = off ]; then rm -f "$CARD"; else echo "$2" >"$CARD"; fi ;;
preload) echo "LD_PRELOAD=$EXEDIR/libptymodem.so" ;;
*) sed -n '2,16p' "$0"; exit 2 ;;
esac
