#!/usr/bin/env bash
# Builds the program and starts it with the device stand-in (stubs/device.sh), under Xvfb when
# there is no display. Leave the stand-in out with NO_DEVICE=1.
set -e
root=$(cd "$(dirname "$0")" && pwd)
bash "$root/build.sh" > /dev/null
export MONO_IOMAP=all MONO_REGISTRY_PATH=${MONO_REGISTRY_PATH:-$root/run/registry}
export LD_PRELOAD=$root/stubs/libptyioctl.so LD_LIBRARY_PATH=$root/src/bin/Release/net48
if [ -z "$NO_DEVICE" ]; then
    bash "$root/stubs/device.sh" &
    device=$!
    trap 'kill $device' EXIT
    sleep 2
fi
# getNomPath finds the band tables in a subfolder of the start folder.
cd "$root/src/bin/Release"
if [ -n "$DISPLAY" ]; then mono net48/FenmeLin.exe; else xvfb-run -a -s "-screen 0 1024x768x24" mono net48/FenmeLin.exe; fi
