#!/usr/bin/env bash
# Runs mono with the stand-in for Windows' HID calls and the two boards (hidstub.c), building it
# first: kernel32's CreateFile and AllocConsole resolve from the preloaded library, and hid.dll,
# setupapi.dll and user32.dll are probed as libhid.so, libsetupapi.so and libuser32.so.
# Usage: stubs/mono.sh PROGRAM.exe [ARGUMENTS]
set -e
here=$(cd "$(dirname "$0")" && pwd)
mkdir -p "$here/bin"
if [ ! -f "$here/bin/libhidstub.so" ] || [ "$here/hidstub.c" -nt "$here/bin/libhidstub.so" ]; then
  gcc -shared -fPIC -O2 -Wall -o "$here/bin/libhidstub.so" "$here/hidstub.c" -lutil -lpthread -ldl
  for name in hid setupapi user32; do ln -sf libhidstub.so "$here/bin/lib$name.so"; done
fi
LD_PRELOAD="$here/bin/libhidstub.so" LD_LIBRARY_PATH="$here/bin" exec mono "$@"
