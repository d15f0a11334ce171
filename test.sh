#!/usr/bin/env bash
# Builds every part and the stand-ins in stubs/, then runs all the tests under Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
gcc -shared -fPIC -Wall -o stubs/user32/libuser32.so stubs/user32/user32.c -lX11 -lXfixes -lpthread
dotnet build GamesGraphicsMedia.slnx
if [ -z "${DISPLAY:-}" ]; then
  n=99; while [ -e /tmp/.X$n-lock ]; do n=$((n + 1)); done
  Xvfb :$n -screen 0 1280x1024x24 -noreset & xvfb=$!
  trap 'kill $xvfb' EXIT
  export DISPLAY=:$n
  sleep 2
fi
# Mono keeps the user's registry and settings under HOME: the tests get a fresh one.
HOME=$(mktemp -d) LD_LIBRARY_PATH="$PWD/stubs/user32${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}" \
  dotnet test GamesGraphicsMedia.slnx --no-build -m:1
