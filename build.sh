#!/usr/bin/env bash
# Builds every part and runs every test (the README's one command). SONIC's tests run under Mono:
# they need a display (Xvfb when none is set) and the serial-line stand-in preloaded.
set -euo pipefail
cd "$(dirname "$0")"
if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a -s "-screen 0 1280x1024x24" "$0" "$@"; fi
gcc -shared -fPIC -O2 -o stubs/ptyline/ptyline.so stubs/ptyline/ptyline.c -ldl
dotnet build Hydrometric.sln
MONO_IOMAP=all LD_PRELOAD="$PWD/stubs/ptyline/ptyline.so" dotnet test Hydrometric.sln --no-build
