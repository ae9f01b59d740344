#!/usr/bin/env bash
# Starts the add-in in the Visual Studio stand-in, signed in as the Windows-style account
# EXAMPLE\coder, against the SQL Server stand-in on 127.0.0.1 (started here when not running).
# Usage (as root): bash start.sh [solution folder]
set -euo pipefail
cd "$(dirname "$0")"
account='EXAMPLE\coder'
data="${ALLAZA_DATA:-$HOME/.allaza}"
mkdir -p "$data"
dotnet build src/AllaZa.vbproj -nologo -v q
dotnet build stubs/SqlServer -nologo -v q
if ! (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null; then
    nohup dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll --port 1433 --data "$data/sqldata" \
        --schema src/Database/AllaZa.sql --database AllaZa >"$data/sqlserver.log" 2>&1 &
    for _ in $(seq 100); do grep -q listening "$data/sqlserver.log" && break; sleep 0.2; done
fi
id "$account" >/dev/null 2>&1 || useradd --badname -m "$account"
home=$(getent passwd "$account" | cut -d: -f6)
settings="$home/.mono/registry/CurrentUser/software/vb and vba program settings/allaza/general"
if [ ! -f "$settings/values.xml" ]; then
    mkdir -p "$settings"
    printf '<values>\n<value name="DBServer"\ntype="string">127.0.0.1</value>\n<value name="Database"\ntype="string">AllaZa</value>\n</values>\n' >"$settings/values.xml"
    chown -R "$account:" "$home/.mono"
fi
solution=()
if [ $# -gt 0 ]; then
    solution=("$(realpath "$1")")
    # The account updates AssemblyInfo files there when it builds.
    chgrp -R "$(id -gn "$account")" "${solution[0]}" && chmod -R g+rwX "${solution[0]}"
fi
run=(env HOME="$home" mono "$PWD/src/bin/Debug/net48/VisualStudio.exe" "${solution[@]}")
if [ -n "${DISPLAY:-}" ]; then
    runuser -u "$account" -- env DISPLAY="$DISPLAY" "${run[@]}"
else
    runuser -u "$account" -- xvfb-run -a "${run[@]}"
fi
