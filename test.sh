#!/usr/bin/env bash
# Installs what a new machine lacks, builds everything, starts the SQL Server stand-in on a fresh
# data folder and runs the tests under mono and Xvfb. Ends with "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")"
. ./stubs/env.sh
install_packages
dotnet build SolraLix.slnx -nologo -v q || exit 1

data=$(mktemp -d)
port=${SOLRALIX_TEST_PORT:-14330}
start_sql_server "$data" "$port" || exit 1
trap 'kill $SQL_PID 2>/dev/null; rm -rf "$data"' EXIT
export SOLRALIX_TEST_SERVER="127.0.0.1,$port" SOLRALIX_TEST_DATA="$data"

runner=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
out=$(mktemp)
xvfb-run -a -s "-screen 0 1024x768x24" mono "$runner" tests/bin/Debug/net48/SolraLix.Tests.dll -noshadow -parallel none 2>&1 | tee "$out"
summary=$(grep -E "Total: [0-9]+" "$out" | tail -1)
total=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$summary")
failed=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$summary")
errors=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$summary")
skipped=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$summary")
rm -f "$out"
if [ -z "$summary" ]; then echo "0 passed, 1 failed"; exit 1; fi
failed=$((failed + errors))
echo "$((total - failed - skipped)) passed, $failed failed"
[ "$failed" -eq 0 ] && [ "$total" -gt 0 ]
