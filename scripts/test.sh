#!/bin/bash
# Builds the plug-in, the stand-ins and the tests, and runs the tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
bash scripts/db-up.sh
xvfb-run -a -n $((100 + RANDOM % 800)) dotnet test tests/GarlaRen.Tests.vbproj "$@"
