#!/usr/bin/env bash
# Starts the SQL Server stand-in, then the program under Xvfb (run without xvfb-run on a desktop).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src/BrasaVio.vbproj -nologo -v q
dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v q
mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe --port 1433 --data "${BRASAVIO_DATA:-$HOME/brasavio-data}" --init src/schema.sql &
trap 'kill $!' EXIT
sleep 2
MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x800x24" mono src/bin/Debug/net48/BrasaVio.exe
