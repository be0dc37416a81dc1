#!/usr/bin/env bash
# Serves step 2 as start.sh does, on a freshly loaded database, then runs the xunit tests against it.
set -euo pipefail
cd "$(dirname "$0")"
./start.sh --fresh
dotnet test tests/Step2.Tests.vbproj
