#!/bin/bash
# Builds the program and its tests, starts PostgreSQL and the site on their own ports in .run-test
# (the ports that tests/App.config names), runs every test under Mono, and stops what it started.
set -e
cd "$(dirname "$0")"
export RUN=.run-test WEB_PORT=8081 PG_PORT=5434 FCGI_PORT=9001 SAMPLE=no
bash start.sh
trap 'bash start.sh stop' EXIT
dotnet build tests/Tests.vbproj -nologo -v quiet -clp:ErrorsOnly
mono "$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/bin/Debug/net48/Tests.dll -noshadow
