#!/usr/bin/env bash
# Builds everything, starts MariaDB with a fresh database from MMDBScript.sql, runs the tests
# under Mono and ends with the line 'N passed, N failed'.
set -o pipefail
cd "$(dirname "$0")/.."
command -v mono >/dev/null || { apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete >/dev/null; }
command -v xvfb-run >/dev/null || { apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq xvfb xauth >/dev/null; }
dotnet build Backend.slnx -nologo -v q 2>&1 | grep -E " error |Build succeeded|Error" ; [ "${PIPESTATUS[0]}" = 0 ] || exit 1
mkdir -p .data
scripts/db.sh start && scripts/db.sh create || exit 1
RUNNER=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
xvfb-run -a mono "$RUNNER" tests/bin/Debug/Tests.dll -noshadow -parallel none -xml .data/results.xml | tee .data/results.txt
rc=$?
total=$(grep -o 'total="[0-9]*"' .data/results.xml | head -1 | grep -o '[0-9]*')
failed=$(grep -o 'failed="[0-9]*"' .data/results.xml | head -1 | grep -o '[0-9]*')
errors=$(grep -o 'errors="[0-9]*"' .data/results.xml | head -1 | grep -o '[0-9]*')
failed=$(( ${failed:-0} + ${errors:-0} ))
echo "$(( ${total:-0} - failed )) passed, $failed failed"
exit $rc
