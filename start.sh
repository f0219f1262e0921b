#!/usr/bin/env bash
# Builds the program, starts the SQL Server stand-in, then the program under Mono (under Xvfb
# where there is no display), and stops the stand-in when the program ends.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build 001_solraDex/src/solraDex.csproj -c Release
dotnet build stubs/SqlServerStandIn/SqlServerStandIn.csproj -c Release
out=001_solraDex/src/bin/Release/net48
mono stubs/SqlServerStandIn/bin/Release/net48/SqlServerStandIn.exe 14330 "$out/Data/solraDex.db" "$out/Data/schema.sql" solraDex &
standin=$!
trap 'kill $standin' EXIT
sleep 1
cd "$out"
export MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then mono solraDex.exe; else xvfb-run -a -s "-screen 0 1280x800x24" mono solraDex.exe; fi
