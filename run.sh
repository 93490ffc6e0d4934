#!/bin/bash
# Builds everything and starts one program: ./run.sh archive  or  ./run.sh touch
# On the current display, or under Xvfb when there is none. TouchImport gets the SQL Server and
# upgrade-service stand-ins (stubs/) started first and stopped when it ends.
set -e
cd "$(dirname "$0")"
dotnet build Importers.slnx -nologo -v q
export MONO_IOMAP=all
X=""
[ -n "${DISPLAY:-}" ] || X="xvfb-run -a"
case "$1" in
  archive)
    $X mono 001_ArchiveImporter/src/bin/Debug/net48/ArchiveImporter.exe ;;
  touch)
    dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll --data "${SQL_DATA:-$HOME/.touchimport-sql}" \
      --create TouchImport --schema 002_TouchImport/src/Database/Schema.sql & SQL=$!
    dotnet stubs/UpgradeService/bin/Debug/net10.0/UpgradeService.dll --folder stubs/UpgradeService/updates & UPG=$!
    trap 'kill $SQL $UPG' EXIT
    sleep 2
    cd 002_TouchImport/src/bin/Debug/net48   # Settings.cfg is kept in the working folder
    $X mono TouchImport.exe ;;
  *) echo "usage: $0 archive|touch"; exit 2 ;;
esac
