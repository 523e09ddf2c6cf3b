#!/usr/bin/env bash
# Builds the program and starts it under Mono in the X display $DISPLAY (default :99), with the
# modem-line stand-in for pseudo-terminals (stubs/ptyioctl.c) preloaded.
set -e
cd "$(dirname "$0")"
gcc -shared -fPIC -o stubs/ptyioctl.so stubs/ptyioctl.c -ldl
dotnet build src -c Release -v q -nologo
DISPLAY=${DISPLAY:-:99} MONO_IOMAP=all LD_PRELOAD=$PWD/stubs/ptyioctl.so exec mono src/bin/Release/net48/UARTWRTOOL.exe
