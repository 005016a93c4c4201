#!/usr/bin/env bash
# Builds the library, the program and the tests, then runs the tests with the xunit console runner
# under Mono and Xvfb. The runner is copied next to Tests.dll, so that the program finds its config
# there as it does next to its own exe. The last line reads "N passed, N failed".
set -eo pipefail
cd "$(dirname "$0")"
dotnet build Tests.vbproj -nologo -v q
out=bin/Debug/net48
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48"
cp "$runner"/xunit.console.exe* "$runner"/xunit.runner.*.dll "$out"/
export PATH="$PWD/../stubs:$PATH"
cd "$out"
export MONO_IOMAP=all NETSH_URLACL="$PWD/urlacl"
set +e
xvfb-run -a mono xunit.console.exe Tests.dll -noappdomain -parallel none "$@" | tee xunit.log
set -e
line=$(grep -E 'Total: [0-9]+' xunit.log | tail -1)
total=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$line")
errors=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$line")
failed=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$line")
skipped=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$line")
echo "$((total - errors - failed - skipped)) passed, $((failed + errors)) failed, $skipped skipped"
[ "$total" -gt 0 ] && [ $((failed + errors)) -eq 0 ]
