#!/bin/bash
# Builds everything and runs all tests (see README). The SQL Server stand-in gets a fresh data
# folder on its own port, so the tests never touch the databases of start.sh.
set -eo pipefail
cd "$(dirname "$0")/.."
export SQL_PORT=${SQL_PORT:-14331} SQL_DATA=$(mktemp -d)
. stubs/env.sh
dotnet build tests/BrilaLio.Tests.vbproj -nologo -v q -clp:ErrorsOnly
mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe \
    tests/bin/Debug/net48/BrilaLio.Tests.dll -noshadow "$@" | tee "$SQL_DATA/xunit.log"
# The closing line CI reads: "N passed, N failed".
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\).*/\1 \2 \3/p' "$SQL_DATA/xunit.log" |
    { read t e f; echo "tests: $((t - e - f)) passed, $((e + f)) failed"; [ "$((e + f))" = 0 ]; }
