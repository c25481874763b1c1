#!/usr/bin/env bash
# Builds the program, the stand-ins in stubs/ and the tests, then runs every test under Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build tests/BrasaVio.Tests.vbproj -nologo -v q
cd tests/bin/Debug/net48
set +e
MONO_IOMAP=all xvfb-run -a mono xunit.console.exe BrasaVio.Tests.dll -noshadow | tee xunit.log
rc=${PIPESTATUS[0]}
set -e
summary=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' xunit.log || true)
read -r total errors failed skipped <<<"$(echo "$summary" | tr -dc '0-9 ' | tr -s ' ')"
total=${total:-0}; errors=${errors:-0}; failed=${failed:-0}; skipped=${skipped:-0}
echo "tests: $((total - failed - skipped)) passed, $((failed + errors)) failed, $skipped skipped"
if [ "$total" -eq 0 ]; then echo "no test ran"; exit 1; fi
exit "$rc"
