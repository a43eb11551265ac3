#!/usr/bin/env bash
# Stand-in for the PIC controller's serial line: builds the pty ioctl library (ptyioctl.c) and the
# controller stand-in (PicController/), makes a socat pty pair whose program end is linked at
# /dev/ttyUSB0, starts the stand-in on the far end, then runs the command given with the library
# preloaded. The stand-in's lines go to standard output and to the file $PIC_LOG.
set -eu
here=$(cd "$(dirname "$0")" && pwd)
mkdir -p "$here/obj"
gcc -shared -fPIC -O2 -o "$here/obj/libptyioctl.so" "$here/ptyioctl.c" -ldl
dotnet build -nologo -v q "$here/PicController" -o "$here/obj/PicController" >&2
export PIC_LOG=${PIC_LOG:-$here/obj/controller.log}
: > "$PIC_LOG"
rm -f /dev/ttyUSB0 "$here/obj/pic"
socat pty,raw,echo=0,link=/dev/ttyUSB0 pty,raw,echo=0,link="$here/obj/pic" &
socat_pid=$!
trap 'kill $socat_pid 2>/dev/null' EXIT
until [ -e /dev/ttyUSB0 ] && [ -e "$here/obj/pic" ]; do sleep 0.1; done
mono "$here/obj/PicController/PicController.exe" "$here/obj/pic" | tee -a "$PIC_LOG" &
LD_PRELOAD="$here/obj/libptyioctl.so" "$@"
