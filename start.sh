#!/bin/bash
# Builds BrilaLio and starts it with its stand-ins (see README).
set -e
cd "$(dirname "$0")"
. stubs/env.sh
dotnet build src/BrilaLio.vbproj -nologo -v q -clp:ErrorsOnly
echo "Destination Server: $BRILALIO_SQL_SERVER"
exec mono src/bin/Debug/net48/BrilaLio.exe
