#!/bin/bash
# Starts SmallReader under Mono with the stand-ins from stubs/: builds what is missing, starts the
# SQL Server stand-in on 127.0.0.1:14330 when it is not running, and gives the working folder
# (first argument, default ~/smallreader) settings that point at the stand-ins when it has none.
# Further arguments go to SmallReader, e.g. `bash start.sh ~/smallreader /sklady`.
set -e
root=$(cd "$(dirname "$0")" && pwd)
work=${1:-$HOME/smallreader}
[ $# -gt 0 ] && shift
for p in src/SmallReader.vbproj stubs/pohoda/pohoda.vbproj stubs/sqlserver/sqlserver.vbproj; do
    dotnet build "$root/$p" -nologo -v q >/dev/null
done
if ! pgrep -f "sqlserver.exe 14330" >/dev/null; then
    mono "$root/stubs/bin/sqlserver.exe" 14330 >/dev/null 2>&1 &
    sleep 1
fi
mkdir -p "$work/Dropbox/Apps/SReader/Data"
cd "$work"
[ -f nastav.txt ] || printf '%s\n' "$root/stubs/bin" "127.0.0.1,14330" agenda sa Admin True False False False > nastav.txt
[ -f nastav.csv ] || echo "False;False;HLAVNI;False;;;False;;;True;True;True;False;True;True;True;False;True;;False;False;Prodejní;False;False;$work/Dropbox/Apps/SReader;21;12;10" > nastav.csv
MONO_IOMAP=all exec mono "$root/src/bin/Debug/net48/SmallReader.exe" "$@"
