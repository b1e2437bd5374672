#!/bin/bash
# Builds (if needed) and starts the SQL Server stand-in in the background; prints its pid.
# Usage: bash stubs/sqlserver/start.sh PORT DATADIR SCHEMA.sql   (log: DATADIR/standin.log)
set -e
[ $# = 3 ] || { echo "usage: $0 PORT DATADIR SCHEMA.sql" >&2; exit 2; }
here=$(cd "$(dirname "$0")" && pwd)
port=$1
mkdir -p "$2"
data=$(cd "$2" && pwd)
schema=$(realpath -m "$3")
listening() { (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; }
if listening; then
    echo "port $port is already in use (a stand-in started before?)" >&2
    cat "$data/standin.pid" 2>/dev/null || true
    exit 0
fi
dll=$here/bin/Release/net10.0/SqlServerStandIn.dll
if [ ! -f "$dll" ] || [ -n "$(find "$here" -maxdepth 1 \( -name '*.vb' -o -name '*.vbproj' \) -newer "$dll")" ]; then
    out=$(dotnet build "$here/SqlServerStandIn.vbproj" -c Release -nologo -v q 2>&1) || { echo "$out" >&2; exit 1; }
fi
nohup dotnet "$dll" "$port" "$data" "$schema" >>"$data/standin.log" 2>&1 &
pid=$!
echo "$pid" >"$data/standin.pid"
for _ in $(seq 100); do
    listening && { echo "$pid"; exit 0; }
    kill -0 "$pid" 2>/dev/null || break
    sleep 0.2
done
echo "the stand-in did not start; see $data/standin.log" >&2
exit 1
