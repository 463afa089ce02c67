#!/bin/bash
# Builds the program and its tests, starts PostgreSQL and the site on their own ports in .run-test
# (the ports that tests/App.config names), runs every test under Mono, and stops what it started.
set -e
cd "$(dirname "$0")"
export RUN=.run-test WEB_PORT=8081 PG_PORT=5434 FCGI_PORT=9001 SAMPLE=no
bash start.sh
trap 'bash start.sh stop' EXIT
dotnet build tests/Tests.vbproj -nologo -v quiet -clp:ErrorsOnly
packages=$(dotnet nuget locals global-packages --list | sed 's/^[^:]*: *//')
set -o pipefail
status=0
mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/bin/Debug/net48/Tests.dll -noshadow | tee "$RUN/tests.log" || status=$?
# The summary again as "N passed, N failed".
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$RUN/tests.log" |
    while read -r total errors failed skipped; do echo "$((total - errors - failed - skipped)) passed, $((errors + failed)) failed"; done
exit $status
