#!/bin/sh
# Builds the stand-in for the Windows ODBC text driver (textdriver.c) and an odbcinst.ini that
# registers it as "Microsoft Text-Treiber (*.txt; *.csv)". Clients set ODBCSYSINI to the folder
# printed at the end. Needs gcc, unixodbc-dev, libsqlite3-dev and libsqliteodbc (Debian).
set -e
here=$(cd "$(dirname "$0")" && pwd)
out=$here/build
arch=$(gcc -print-multiarch)
odbc=/usr/lib/$arch/odbc
mkdir -p "$out"
gcc -shared -fPIC -O2 -Wall -o "$out/libtextdriver.so" "$here/textdriver.c" \
    -DSQLITEODBC="\"$odbc/libsqlite3odbc.so\"" \
    -Wl,--no-as-needed "$odbc/libsqlite3odbc.so" -Wl,-rpath,"$odbc" -Wl,--as-needed \
    -lsqlite3 -ldl
cat > "$out/odbcinst.ini" <<INI
[Microsoft Text-Treiber (*.txt; *.csv)]
Description=Text files through SQLite (stubs/textdriver)
Driver=$out/libtextdriver.so
INI
echo "$out"
