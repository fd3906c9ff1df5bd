#!/usr/bin/env bash
# Builds if needed, starts the SQL Server stand-in with the Destination and Legacy catalogs, and
# runs the program with mono (under xvfb-run when there is no display).
set -uo pipefail
cd "$(dirname "$0")"
. ./stubs/env.sh
install_packages
[ -f src/bin/Debug/net48/SolraLix.exe ] && [ -f stubs/SqlServer/bin/Debug/net48/SqlServer.exe ] || dotnet build SolraLix.slnx -nologo -v q || exit 1

data="${SOLRALIX_DATA:-$HOME/.solralix/data}"
mkdir -p "$data"
start_sql_server "$data" 1433 --create "Destination=src/Database/Destination.sql" --create "Legacy=stubs/SqlServer/Legacy.sql" || exit 1
trap 'kill $SQL_PID 2>/dev/null' EXIT

if [ -n "${DISPLAY:-}" ]; then
    mono src/bin/Debug/net48/SolraLix.exe
else
    xvfb-run -a -s "-screen 0 1024x768x24" mono src/bin/Debug/net48/SolraLix.exe
fi
