#!/usr/bin/env bash
# Builds the add-in and runs its tests under Xvfb with a HOME of their own (VB settings live under
# $HOME/.mono/registry on Mono); ends with the line "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")/.."
home=$(mktemp -d)
log=$(mktemp)
# The SQL Server stand-in, on a port and data folder of its own, stopped by its process id at exit.
dotnet build stubs/SqlServer -v q -nologo >/dev/null || exit 1
export ALLAZA_TEST_DB_PORT=$((14330 + RANDOM % 1000))
dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll --port $ALLAZA_TEST_DB_PORT --data "$home/sqldata" \
    --schema src/Database/AllaZa.sql --database AllaZa >"$home/sqlserver.log" 2>&1 &
sqlserver=$!
trap 'kill $sqlserver 2>/dev/null; rm -rf "$home" "$log"' EXIT
for _ in $(seq 100); do grep -q listening "$home/sqlserver.log" && break; sleep 0.2; done
# The tests sign in as the Windows-style account EXAMPLE\coder (the stand-in for domain sign-in), so
# they run as that account from a copy of the build in its own HOME.
account='EXAMPLE\coder'
id "$account" >/dev/null 2>&1 || useradd --badname -m "$account"
dotnet build tests/AllaZa.Tests -nologo -v q || exit 1
cp -r tests/AllaZa.Tests/bin/Debug/net48 "$home/bin"
chown -R "$account:" "$home"
(cd "$home" && timeout 1800 runuser -u "$account" -- env HOME="$home" DOTNET_CLI_HOME="$home" ALLAZA_TEST_DB_PORT=$ALLAZA_TEST_DB_PORT \
    xvfb-run -a dotnet vstest "$home/bin/AllaZa.Tests.dll" "$@") 2>&1 | tee "$log"
status=${PIPESTATUS[0]}
summary=$(grep -E '(Passed|Failed)! +- Failed: ' "$log" | tail -1)
failed=$(sed -E 's/.*Failed: +([0-9]+).*/\1/' <<<"$summary")
passed=$(sed -E 's/.*Passed: +([0-9]+).*/\1/' <<<"$summary")
echo "${passed:-0} passed, ${failed:-0} failed"
[ -n "$summary" ] || status=1
exit $status
