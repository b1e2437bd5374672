# Sourced by start.sh and tests/run.sh: sets up what the program needs under Mono on Linux.
# - MONO_IOMAP=all lets the code's backslash paths stand.
# - the ODBC text driver stand-in (stubs/textdriver), registered through ODBCSYSINI;
# - the SQL Server stand-in (stubs/sqlserver) on 127.0.0.1:$SQL_PORT, data in $SQL_DATA;
# - Integrated Security through gss-ntlmssp (NTLM_USER_FILE);
# - Xvfb when there is no display.
root=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
export MONO_IOMAP=all
[ -f "$root/stubs/textdriver/build/libtextdriver.so" ] || bash "$root/stubs/textdriver/build.sh" >/dev/null
export ODBCSYSINI=$root/stubs/textdriver/build
export NTLM_USER_FILE=$root/stubs/sqlserver/ntlm_user
SQL_PORT=${SQL_PORT:-14330}
SQL_DATA=${SQL_DATA:-$root/stubs/sqlserver/data}
bash "$root/stubs/sqlserver/start.sh" "$SQL_PORT" "$SQL_DATA" "$root/src/ConversionStorage/Destination.sql" >/dev/null
export BRILALIO_SQL_SERVER=127.0.0.1,$SQL_PORT
if [ -z "$DISPLAY" ]; then
    export DISPLAY=:${XVFB_DISPLAY:-99}
    pgrep -f "Xvfb $DISPLAY" >/dev/null || (Xvfb "$DISPLAY" -screen 0 1280x1024x24 >/dev/null 2>&1 &)
    sleep 1
fi
