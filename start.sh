#!/usr/bin/env bash
# Builds the program and starts it under Mono (under Xvfb where there is no display).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build 001_solraDex/src/solraDex.csproj -c Release
cd 001_solraDex/src/bin/Release/net48
export MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then mono solraDex.exe; else xvfb-run -a -s "-screen 0 1280x800x24" mono solraDex.exe; fi
