#!/usr/bin/env bash
# Stand-ins for the board on the serial port: /tmp/rx113-loop sends back every byte that it gets (socat),
# /tmp/rx113-boot is an RX113 in boot mode (Rx113Boot, which writes its flash to /tmp/rx113-flash.txt).
# Runs the command given with ptyline.so preloaded, under Xvfb when there is no display, and stops what it started.
stubs=$(cd "$(dirname "$0")" && pwd)
[ "$stubs/ptyline.so" -nt "$stubs/ptyline.c" ] || gcc -shared -fPIC -o "$stubs/ptyline.so" "$stubs/ptyline.c" -ldl || exit 1
trap 'kill $(jobs -p) 2>/dev/null' EXIT
if [ -z "${DISPLAY:-}" ]; then
    Xvfb :57 -nolisten tcp 2>/dev/null &
    export DISPLAY=:57
fi
socat pty,raw,echo=0,link=/tmp/rx113-loop EXEC:cat &
socat pty,raw,echo=0,link=/tmp/rx113-boot EXEC:"mono $stubs/Rx113Boot/bin/Debug/net48/Rx113Boot.exe /tmp/rx113-flash.txt" &
sleep 2
LD_PRELOAD=$stubs/ptyline.so "$@"
