#!/usr/bin/env bash
# Builds the program, starts the SQL Server stand-in on 127.0.0.1:1433 and then the program.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all LANG=es_PY.UTF-8
dotnet build 001_RRHH/src/RRHH.vbproj -c Release -v q -nologo || exit 1
dotnet build stubs/SqlServer/SqlServer.csproj -c Release -v q -nologo || exit 1
dotnet stubs/SqlServer/bin/Release/net10.0/SqlServerStandIn.dll --port 1433 --db rrhh.db \
  --script 001_RRHH/sql/RRHH.sql > sqlserver.log 2>&1 &
server=$!
trap 'kill $server 2>/dev/null' EXIT
for i in $(seq 1 60); do (echo > /dev/tcp/127.0.0.1/1433) 2>/dev/null && break; sleep 1; done
exe=001_RRHH/src/bin/Release/net48/RRHH.exe
if [ -n "${DISPLAY:-}" ]; then mono "$exe"; else xvfb-run -a -s "-screen 0 1280x1024x24" mono "$exe"; fi
