#!/usr/bin/env bash
# Builds the whole suite and runs every test: starts the database stand-in and a display for them.
set -uo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build Suite.sln || exit 1
log=$(mktemp)
xvfb-run -a dotnet test Suite.sln --no-build 2>&1 | tee "$log"
rc=${PIPESTATUS[0]}
passed=$(grep -oE "Passed: +[0-9]+" "$log" | awk '{s+=$2} END {print s+0}')
failed=$(grep -oE "Failed: +[0-9]+" "$log" | awk '{s+=$2} END {print s+0}')
echo "$passed passed, $failed failed"
exit $rc
