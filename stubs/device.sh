#!/usr/bin/env bash
# Starts the stand-in preselector (device/Device.vb) on a pseudo-terminal reachable as $PORT
# (default /dev/ttyACM7), and registers that port in Mono's registry ($MONO_REGISTRY_PATH). Its
# log, memory dump and PTT flag file lie in $DEVICE_DIR. Runs until killed.
here=$(cd "$(dirname "$0")" && pwd)
PORT=${PORT:-/dev/ttyACM7}
export MONO_REGISTRY_PATH=${MONO_REGISTRY_PATH:-$here/../run/registry}
DEVICE_DIR=${DEVICE_DIR:-$here/../run/device}
mkdir -p "$MONO_REGISTRY_PATH" "$DEVICE_DIR"
exec socat pty,raw,echo=0,link="$PORT" EXEC:"mono $here/device/bin/Release/net48/Device.exe $PORT $DEVICE_DIR"
