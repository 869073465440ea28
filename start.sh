#!/usr/bin/env bash
# Builds and starts the program under Mono on the drive stand-in (slave 1 on 127.0.0.1:$DRIVE_PORT,
# 5020 by default), with MBAXP_COM1 pointing at it. Arguments go to the stand-in as register presets,
# for example: ./start.sh 24=150 21=65535
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src/HybridServoAssistant.vbproj -nologo -v q
dotnet build stubs/DriveStandIn/DriveStandIn.vbproj -nologo -v q
port="${DRIVE_PORT:-5020}"
mono stubs/DriveStandIn/bin/Debug/net48/DriveStandIn.exe "$port" 1 "$@" &
drive=$!
trap 'kill $drive' EXIT
export MBAXP_COM1="127.0.0.1:$port" MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then
  mono src/bin/Debug/net48/HybridServoAssistant.exe
else
  xvfb-run -a mono src/bin/Debug/net48/HybridServoAssistant.exe
fi
