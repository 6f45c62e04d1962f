#!/usr/bin/env bash
# Builds everything, then runs the tests under Xvfb with the device stand-in (stubs/device.sh).
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
mkdir -p "$root/run"
bash "$root/build.sh" > "$root/run/build.log" 2>&1 || { cat "$root/run/build.log"; exit 1; }
export FENMELIN_ROOT=$root MONO_IOMAP=all PORT=/dev/ttyACM7
export MONO_REGISTRY_PATH=$root/run/test-registry DEVICE_DIR=$root/run/test-device
export LD_PRELOAD=$root/stubs/libptyioctl.so LD_LIBRARY_PATH=$root/src/bin/Release/net48
rm -rf "$MONO_REGISTRY_PATH" "$DEVICE_DIR"
mkdir -p "$DEVICE_DIR"
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net452
# The program keeps its memories beside the start program, here the runner: each run starts with none.
rm -f "$runner/memories.txt"
cd "$root/tests/bin/Release/net48"
xvfb-run -a -s "-screen 0 1024x768x24" mono "$runner/xunit.console.exe" Tests.dll -parallel none -noappdomain "$@" | tee "$root/run/tests.out"
status=${PIPESTATUS[0]}
# The runner's totals as the plain closing line: N passed, N failed.
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$root/run/tests.out" |
    while read -r total errors failed skipped; do echo "$((total - errors - failed - skipped)) passed, $((errors + failed)) failed"; done
exit "$status"
