#!/usr/bin/env bash
# Builds every project of the solution and runs all tests under Mono; ends with "N passed, N failed".
set -o pipefail
cd "$(dirname "$0")"
dotnet build FingerPrint.slnx -v q -nologo -clp:ErrorsOnly || exit 1
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
out=$(mktemp)
# The runner sits beside the tests, so that Application.StartupPath is the tests' own folder.
cp "$packages"/xunit.runner.console/2.9.3/tools/net48/xunit.* tests/bin/Debug/net48/
(cd tests/bin/Debug/net48 && MONO_IOMAP=all xvfb-run -a mono xunit.console.exe Tests.dll -noshadow -parallel none "$@") | tee "$out"
rc=$?
line=$(grep -E "Total: [0-9]+" "$out" | tail -1)
total=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$line"); errors=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$line")
failed=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$line"); skipped=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$line")
rm -f "$out"
[ -n "$line" ] || { echo "0 passed, 1 failed"; exit 1; }
echo "$((total - failed - skipped)) passed, $((failed + errors)) failed"
exit $rc
