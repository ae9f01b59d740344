#!/usr/bin/env bash
# Builds the add-in and runs its tests under Xvfb with a HOME of their own (VB settings live under
# $HOME/.mono/registry on Mono); ends with the line "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
home=$(mktemp -d)
log=$(mktemp)
HOME=$home DOTNET_CLI_HOME=/tmp xvfb-run -a dotnet test tests/AllaZa.Tests 2>&1 | tee "$log"
status=${PIPESTATUS[0]}
summary=$(grep -E '(Passed|Failed)! +- Failed: ' "$log" | tail -1)
failed=$(sed -E 's/.*Failed: +([0-9]+).*/\1/' <<<"$summary")
passed=$(sed -E 's/.*Passed: +([0-9]+).*/\1/' <<<"$summary")
echo "${passed:-0} passed, ${failed:-0} failed"
[ -n "$summary" ] || status=1
exit $status
