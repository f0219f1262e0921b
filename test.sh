#!/usr/bin/env bash
# Builds everything and runs all tests (C# and VB, under Mono, forms under Xvfb).
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
xvfb-run -a -s "-screen 0 1280x800x24" dotnet test solraDex.slnx
