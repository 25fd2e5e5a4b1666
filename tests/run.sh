#!/usr/bin/env bash
# Builds both programs and the tests, then runs the tests with mono under Xvfb.
set -o pipefail
root="$(cd "$(dirname "$0")/.." && pwd)"
dotnet build "$root/tests/Tests.vbproj" -v q -nologo -clp:ErrorsOnly || exit 1
runner="$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48)/xunit.console.exe"
cd "$root/tests/bin/Debug/net48" || exit 1
# Mono gives the tests' domain a base directory without its final "/", where the readers add "ressources\...".
ln -sfn net48/ressources ../net48ressources
export MONO_IOMAP=all AppData="$(mktemp -d)"
timeout 1200 xvfb-run -a -s "-screen 0 1280x800x24" mono "$runner" Tests.dll -parallel none -noshadow "$@" | tee /tmp/xunit-$$.log
status=$?
sed -nE 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3 \4/p' /tmp/xunit-$$.log | tail -1 | { read t e f s; echo "tests: $((t-e-f-s)) passed, $((e+f)) failed, $s skipped"; }
rm -f /tmp/xunit-$$.log
exit $status
