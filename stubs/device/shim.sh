#!/usr/bin/env bash
# Part of the data-logger stand-in: builds the pty ioctl shim (once) and runs the given command with it
# preloaded, so that Mono's SerialPort can open the stand-in's pseudo-terminal.
set -e
here=$(cd "$(dirname "$0")" && pwd)
mkdir -p "$here/bin"
[ "$here/bin/libptyshim.so" -nt "$here/ptyshim.c" ] || gcc -shared -fPIC -O2 -o "$here/bin/libptyshim.so" "$here/ptyshim.c" -ldl
LD_PRELOAD="$here/bin/libptyshim.so${LD_PRELOAD:+:$LD_PRELOAD}" exec "$@"
