#!/bin/bash
# Starts the host stand-in with the plug-in (brings up PostgreSQL with schema and sample data if needed).
set -euo pipefail
cd "$(dirname "$0")/.."
bash scripts/db-up.sh
dotnet build stubs/Host/Host.vbproj -v q -nologo
if [ -n "${DISPLAY:-}" ]; then
    exec mono stubs/Host/bin/Debug/net48/Host.exe
else
    exec xvfb-run -a mono stubs/Host/bin/Debug/net48/Host.exe
fi
