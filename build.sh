#!/usr/bin/env bash
# Builds the program, the device stand-in, the native stand-ins and the tests.
set -e
cd "$(dirname "$0")"
dotnet build -c Release -v q -nologo src/FenmeLin.vbproj
dotnet build -c Release -v q -nologo stubs/device/Device.vbproj
gcc -shared -fPIC -O2 -o stubs/libptyioctl.so stubs/ptyioctl.c -ldl
gcc -shared -fPIC -O2 -o src/bin/Release/net48/libuser32.so stubs/user32.c -lX11
if [ -d tests ]; then dotnet build -c Release -v q -nologo tests/Tests.vbproj; fi
