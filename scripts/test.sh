#!/usr/bin/env bash
# Starts the site afresh, then runs the tests in tests/ against it and prints 'N passed, N failed'.
set -uo pipefail
cd "$(dirname "$0")/.."
bash scripts/start.sh || exit 1
dotnet test tests/WebApplication7.Tests 2>&1 | tee .run/test.log
status=${PIPESTATUS[0]}
summary=$(grep -E "Failed: +[0-9]+, Passed: +[0-9]+" .run/test.log | tail -1)
failed=$(sed -E 's/.*Failed: +([0-9]+),.*/\1/' <<< "$summary")
passed=$(sed -E 's/.*Passed: +([0-9]+),.*/\1/' <<< "$summary")
echo "${passed:-0} passed, ${failed:-0} failed"
exit $status
