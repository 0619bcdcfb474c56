#!/bin/bash
# Builds the plug-in, the stand-ins and the tests, and runs the tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
bash scripts/db-up.sh
# A display of its own: a free number, no access control, no reset when a client leaves.
for n in $(shuf -i 100-999); do [ -e /tmp/.X$n-lock ] || break; done
Xvfb :$n -screen 0 1280x1024x24 -nolisten tcp -noreset >/dev/null 2>&1 &
xvfb_pid=$!
trap 'kill $xvfb_pid 2>/dev/null || true' EXIT
for i in $(seq 1 100); do [ -S /tmp/.X11-unix/X$n ] && break; sleep 0.1; done
DISPLAY=:$n dotnet test tests/GarlaRen.Tests.vbproj "$@"
