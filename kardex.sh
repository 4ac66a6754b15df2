#!/usr/bin/env bash
# kardex.sh test: builds and runs every test.   kardex.sh start: builds and serves the site.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build Kardex.slnx -nologo -v q
