#!/usr/bin/env bash
# Builds the tests and runs them under Mono in the X display $DISPLAY, with the modem-line
# stand-in for pseudo-terminals (stubs/ptyioctl.c) preloaded.
set -e
cd "$(dirname "$0")/.."
gcc -shared -fPIC -o stubs/ptyioctl.so stubs/ptyioctl.c -ldl
dotnet build tests -c Release -v q -nologo
MONO_IOMAP=all LD_PRELOAD=$PWD/stubs/ptyioctl.so mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/bin/Release/net48/UARTWRTOOL.Tests.dll "$@"
