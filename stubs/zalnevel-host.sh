#!/usr/bin/env bash
# Stands in for the host program (Zalnevel) starting the Extra: builds what is needed, starts the
# database stand-in on this machine with the sample data (kept between runs in
# stubs/ZalnevelDb/zalnevel.db), and launches the Extra under Mono as the host does, with the
# connection string, a user id and a school id. The stand-in ends when the Extra closes.
# Usage: stubs/zalnevel-host.sh [userId [schoolId]]   (defaults: the sample user 1 and school 1)
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
user=${1:-1}
school=${2:-1}
db_port=${ZALNEVEL_DB_PORT:-14330}

dotnet build -nologo -v q "$here/../src/AbcMouse.vbproj" >/dev/null
dotnet build -nologo -v q "$here/ZalnevelDb/ZalnevelDb.vbproj" >/dev/null

dotnet "$here/ZalnevelDb/bin/Debug/net10.0/ZalnevelDb.dll" "$db_port" "$here/ZalnevelDb/zalnevel.db" &
db=$!
trap 'kill $db 2>/dev/null' EXIT
for _ in $(seq 100); do
  (exec 3<>"/dev/tcp/127.0.0.1/$db_port") 2>/dev/null && break
  sleep 0.2
done

export MONO_IOMAP=all
mono "$here/../src/bin/Debug/net48/AbcMouse.exe" \
  "Data Source=127.0.0.1,$db_port;Initial Catalog=Zalnevel;User ID=sa;Password=zalnevel" "$user" "$school"
