#!/usr/bin/env bash
# Builds and starts the program under Mono, with the work table in a SQLite file made from
# src/診療行為.sql. Without a display it runs under Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src/ORCAShinryokoi.vbproj -nologo -v q
bin="$PWD/src/bin/Debug/net48"
db="$bin/ORCAShinryokoi.db"
[ -f "$db" ] || sqlite3 "$db" < src/診療行為.sql
grep -q '^\[DB\]' "$bin/ORCAShinryokoi.ini" 2>/dev/null ||
  printf '[DB]\nProvider=Mono.Data.Sqlite\nConnectionString=Data Source=%s\n' "$db" >> "$bin/ORCAShinryokoi.ini"
cd "$bin"
if [ -n "${DISPLAY:-}" ]; then
  MONO_IOMAP=all exec mono ORCAShinryokoi.exe
else
  MONO_IOMAP=all exec xvfb-run -a -s "-screen 0 1280x1024x24" mono ORCAShinryokoi.exe
fi
