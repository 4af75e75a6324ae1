#!/usr/bin/env bash
# Builds the program, the phone stand-in and the tests, then runs the tests under Xvfb and Mono.
set -uo pipefail
cd "$(dirname "$0")/.."
install -D -m 755 stubs/SetHSDPA.EXE /Windows/SetHSDPA.EXE || exit 1
dotnet build tests -c Release -nologo -v q || exit 1
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
log=$(mktemp)
MONO_IOMAP=all timeout 900 xvfb-run -a mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    tests/bin/Release/net48/HTweakC.Tests.dll -noshadow -parallel none 2>&1 | tee "$log"
rc=${PIPESTATUS[0]}
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$log" |
    { read -r total errors failed skipped && echo "tests: $((total - errors - failed - skipped)) passed, $((errors + failed)) failed"; } ||
    echo "tests: 0 passed, 1 failed"
rm -f "$log"
exit $rc
