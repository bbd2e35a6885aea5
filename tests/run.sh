#!/usr/bin/env bash
# Builds the whole suite and runs every test: starts the database stand-in (on a fresh database
# built from db/) and a display for them, and stops the stand-in afterwards.
set -uo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build Suite.sln || exit 1
port=$(grep -oE '"Port" *: *[0-9]+' stubs/SqlServer/appsettings.json | grep -oE '[0-9]+$')
rm -rf stubs/SqlServer/data
dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll &
sqlpid=$!
trap 'kill $sqlpid 2>/dev/null' EXIT
for i in $(seq 1 240); do (echo > /dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.5; done
log=$(mktemp)
xvfb-run -a dotnet test Suite.sln --no-build 2>&1 | tee "$log"
rc=${PIPESTATUS[0]}
passed=$(grep -oE "Passed: +[0-9]+" "$log" | awk '{s+=$2} END {print s+0}')
failed=$(grep -oE "Failed: +[0-9]+" "$log" | awk '{s+=$2} END {print s+0}')
echo "$passed passed, $failed failed"
exit $rc
