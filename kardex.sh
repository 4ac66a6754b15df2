#!/usr/bin/env bash
# kardex.sh test: builds, starts a fresh SQL Server stand-in and runs every test.
# kardex.sh start: builds and serves the site with the stand-ins it needs.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build Kardex.slnx -nologo -v q -clp:NoSummary

sqlserver() { # data folder; port 1433, which Web.config and the installer's settings name
  if (echo > /dev/tcp/127.0.0.1/1433) 2>/dev/null; then echo "port 1433 is in use: stop the other server first" >&2; exit 1; fi
  dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll "$1" & pids+=($!)
  until (echo > /dev/tcp/127.0.0.1/1433) 2>/dev/null; do sleep 0.2; done
}
pids=()
trap 'kill ${pids[@]+"${pids[@]}"} 2>/dev/null || true' EXIT

if [ "${1:-}" = test ]; then
  data=$(mktemp -d)
  trap 'kill ${pids[@]+"${pids[@]}"} 2>/dev/null || true; rm -rf "$data"' EXIT
  sqlserver "$data"
  xunit=$(dotnet nuget locals global-packages -l | sed 's/.*: //')xunit.runner.console/2.9.3/tools/net452/xunit.console.exe
  passed=0 failed=0
  # The installer's test goes first: it creates the database the others use.
  for dll in 003_BDKardex/test/bin/Debug/net48/BDKardex.Tests.dll 001_BL/test/bin/Debug/net48/BL.Tests.dll; do
    out=$(mono "$xunit" "$dll" -parallel none 2>&1) || true
    echo "$out"
    summary=$(echo "$out" | grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*' | tail -1)
    read -r total errors fails <<< "$(echo "${summary:-Total: 0, Errors: 1, Failed: 0}" | tr -dc '0-9 ' | xargs)"
    passed=$((passed + total - fails)) failed=$((failed + fails + errors))
  done
  echo "$passed passed, $failed failed"
  [ "$failed" = 0 ]
fi
