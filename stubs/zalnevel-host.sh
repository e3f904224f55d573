#!/usr/bin/env bash
# Stands in for the host program (Zalnevel) starting the Extra: builds what is needed, starts the
# database stand-in on this machine with the sample data (kept between runs in
# stubs/ZalnevelDb/zalnevel.db) and the import server stand-in with the sample account
# staff@elmstreet.example / abcmouse, points the Extra's AbcKotUrl setting at the importer, and
# launches the Extra under Mono as the host does, with the connection string, a user id and a
# school id. The stand-ins end when the Extra closes.
# Usage: stubs/zalnevel-host.sh [userId [schoolId]]   (defaults: the sample user 1 and school 1)
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
user=${1:-1}
school=${2:-1}
db_port=${ZALNEVEL_DB_PORT:-14330}
importer_port=${ABCMOUSE_IMPORTER_PORT:-18080}
program="$here/../src/bin/Debug/net48/AbcMouse.exe"

dotnet build -nologo -v q "$here/../src/AbcMouse.vbproj" >/dev/null
dotnet build -nologo -v q "$here/ZalnevelDb/ZalnevelDb.vbproj" >/dev/null
dotnet build -nologo -v q "$here/AbcMouseImporter/AbcMouseImporter.vbproj" >/dev/null
sed -i "/\"AbcKotUrl\"/,/<\/setting>/s#<value>[^<]*</value>#<value>http://127.0.0.1:$importer_port/</value>#" "$program.config"

dotnet "$here/ZalnevelDb/bin/Debug/net10.0/ZalnevelDb.dll" "$db_port" "$here/ZalnevelDb/zalnevel.db" &
db=$!
dotnet "$here/AbcMouseImporter/bin/Debug/net10.0/AbcMouseImporter.dll" "$importer_port" staff@elmstreet.example abcmouse &
importer=$!
trap 'kill $db $importer 2>/dev/null' EXIT
for port in "$db_port" "$importer_port"; do
  for _ in $(seq 100); do
    (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && break
    sleep 0.2
  done
done

export MONO_IOMAP=all
mono "$program" \
  "Data Source=127.0.0.1,$db_port;Initial Catalog=Zalnevel;User ID=sa;Password=zalnevel" "$user" "$school"
