#!/usr/bin/env bash
# Builds and starts the program under Mono, with the work table in a SQLite file made from
# src/診療行為.sql. Unless something listens on 127.0.0.1:8000 already, it starts the ORCA
# stand-in (stubs/OrcaServer) there for as long as the program runs. Without a display it
# runs under Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src/ORCAShinryokoi.vbproj -nologo -v q
dotnet build stubs/OrcaServer/OrcaServer.vbproj -nologo -v q
bin="$PWD/src/bin/Debug/net48"
orca="$PWD/stubs/OrcaServer/bin/Debug/net48"
ini="$bin/ORCAShinryokoi.ini"
db="$bin/ORCAShinryokoi.db"
[ -f "$db" ] || sqlite3 "$db" < src/診療行為.sql
grep -q '^\[DB\]' "$ini" 2>/dev/null ||
  printf '[DB]\nProvider=Mono.Data.Sqlite\nConnectionString=Data Source=%s\n' "$db" >> "$ini"
grep -q '^API_HOST=' "$ini" 2>/dev/null ||
  printf '[Option]\nAPI_HOST=127.0.0.1\nAPI_PORT=8000\nAPI_USER=ormaster\nAPI_PASSWD=ormaster\n' >> "$ini"
if ! (: < /dev/tcp/127.0.0.1/8000) 2>/dev/null; then
  exec 3< <(exec mono "$orca/OrcaServer.exe" 8000 ormaster ormaster "$orca/sample.xml")
  server=$!
  trap 'kill "$server" 2>/dev/null || true' EXIT
  read -r -u 3 line && [[ "$line" == *listening* ]]
  echo "$line"
fi
cd "$bin"
if [ -n "${DISPLAY:-}" ]; then
  MONO_IOMAP=all mono ORCAShinryokoi.exe
else
  MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" mono ORCAShinryokoi.exe
fi
