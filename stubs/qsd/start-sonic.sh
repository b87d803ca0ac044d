#!/usr/bin/env bash
# Starts SONIC as a user would, with its stand-ins: Xvfb when no display is set, a socat pty pair
# linked as /dev/ttyUSB<n>, the QSD stand-in on its far end (state in $QSD_STATE, line $QSD_LINE
# rs485 or sdi12, $QSD_BAUD), then SONIC under Mono with the serial-line stand-in preloaded,
# passing on any arguments (the StarlogV4 command line). With QSD_SITE=host:port the stand-in
# is instead a site of SONIC's UDP debug server on that address.
# Run it from the folder SONIC is to work in (SONIC.cfg, QSD data).
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
root=$(cd "$here/../.." && pwd)
gcc -shared -fPIC -O2 -o "$root/stubs/ptyline/ptyline.so" "$root/stubs/ptyline/ptyline.c" -ldl
dotnet build -v q -nologo "$here/qsd.csproj" >/dev/null
dotnet build -v q -nologo "$root/003_SONIC/src/SONIC.vbproj" >/dev/null
pids=()
trap 'kill "${pids[@]}" 2>/dev/null || true' EXIT
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 & pids+=($!)
  export DISPLAY=:99
  sleep 1
fi
qsd=(dotnet "$here/bin/Debug/net10.0/qsd.dll" --state "${QSD_STATE:-$PWD/qsd-state.json}")
if [ -n "${QSD_SITE:-}" ]; then
  "${qsd[@]}" --site "$QSD_SITE" & pids+=($!)
else
  n=0
  while [ -e /dev/ttyUSB$n ]; do n=$((n + 1)); done
  socat pty,raw,echo=0,link=/dev/ttyUSB$n pty,raw,echo=0,link=/tmp/qsd-device$n & pids+=($!)
  while [ ! -e /tmp/qsd-device$n ]; do sleep 0.1; done
  "${qsd[@]}" --port /tmp/qsd-device$n --line "${QSD_LINE:-rs485}" --baud "${QSD_BAUD:-9600}" & pids+=($!)
fi
sleep 1
MONO_IOMAP=all LD_PRELOAD="$root/stubs/ptyline/ptyline.so" mono "$root/003_SONIC/src/bin/Debug/net48/SONIC.exe" "$@"
