#!/usr/bin/env bash
# Starts 数据采集V2.0 with its stand-ins (stubs/): the data logger on /dev/ttyUSB0 and the ad service on
# loopback (its host names pointed at 127.0.0.1 in /etc/hosts), then the program with the pty shim preloaded, on $DISPLAY or, without one, on a virtual display (xvfb-run). Run as root.
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
dotnet build "$root/GPRSFrm/GPRSFrm.csproj" -v q -nologo
python3 "$root/stubs/device/device.py" /dev/ttyUSB0 &
pids=$!
python3 "$root/stubs/adserver/server.py" &
pids="$pids $!"
trap 'kill $pids 2>/dev/null' EXIT
sleep 1
cd "$root/GPRSFrm/bin/Debug/net48"
if [ -n "$DISPLAY" ]; then display=(); else display=(xvfb-run -a -s "-screen 0 1280x800x24"); fi
bash "$root/stubs/device/shim.sh" "${display[@]}" mono GPRSFrm.exe
