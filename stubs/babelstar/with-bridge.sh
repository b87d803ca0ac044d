#!/usr/bin/env bash
# Starts a socat pty pair and the Bablestar bridge stand-in on its far end, then runs the given
# command with the near end (/tmp/babelstar-bridge) and stops both when it ends.
#   stubs/babelstar/with-bridge.sh [int|float] COMMAND...
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
format=int
if [ "${1:-}" = int ] || [ "${1:-}" = float ]; then format=$1; shift; fi
dotnet build -v q -nologo "$here/babelstar.csproj" >/dev/null
socat pty,raw,echo=0,link=/tmp/babelstar-bridge pty,raw,echo=0,link=/tmp/babelstar-device &
socat_pid=$!
trap 'kill $socat_pid $stand_in_pid 2>/dev/null' EXIT
while [ ! -e /tmp/babelstar-device ]; do sleep 0.1; done
dotnet "$here/bin/Debug/net10.0/babelstar.dll" /tmp/babelstar-device 1 "$format" &
stand_in_pid=$!
sleep 1
"$@"
