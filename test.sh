#!/usr/bin/env bash
# Builds everything and runs all tests (C# and VB, under Mono, forms under Xvfb), with the SQL
# Server stand-in running on the port the program's settings name.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build solraDex.slnx
db=$(mktemp -d)/solraDex.db
mono stubs/SqlServerStandIn/bin/Debug/net48/SqlServerStandIn.exe 14330 "$db" 001_solraDex/src/Data/schema.sql solraDex &
standin=$!
trap 'kill $standin; rm -rf "$(dirname "$db")"' EXIT
sleep 1
xvfb-run -a -s "-screen 0 1280x800x24" dotnet test solraDex.slnx --no-build
