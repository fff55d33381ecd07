#!/usr/bin/env bash
# Builds the program, its stand-ins and the tests, and runs the tests under a virtual display, with
# the libraries and settings the program runs with in stubs/start.sh.
set -euo pipefail
top=$(cd "$(dirname "$0")/.." && pwd)
gcc -shared -fPIC -o "$top/stubs/ptyioctl.so" "$top/stubs/ptyioctl.c" -ldl
xvfb-run -a dotnet test "$top/tests/Stripemaster.Tests.vbproj" -e LD_PRELOAD="$top/stubs/ptyioctl.so" \
    -e MONO_IOMAP=all -e LD_LIBRARY_PATH="$top/src/bin/Debug/net48"
