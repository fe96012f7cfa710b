#!/usr/bin/env bash
# Builds and starts everything (start.sh), then runs the tests against the running sites.
set -e -o pipefail
ROOT=$(cd "$(dirname "$0")" && pwd)
"$ROOT/start.sh"
dotnet test "$ROOT/tests/DaldaLin.Tests" -nologo 2>&1 | tee /tmp/daldalin/tests.log
sed -n 's/.*Failed: *\([0-9]*\), Passed: *\([0-9]*\).*/\2 passed, \1 failed/p' /tmp/daldalin/tests.log | tail -1
