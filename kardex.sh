#!/usr/bin/env bash
# kardex.sh test: builds, starts a fresh SQL Server stand-in and the site on a copy of it, runs every test.
# kardex.sh start: builds and serves the site on http://127.0.0.1:8080 (port set in nginx.conf) until stopped.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build Kardex.slnx -nologo -v q -clp:NoSummary

pids=()
trap 'kill ${pids[@]+"${pids[@]}"} 2>/dev/null || true' EXIT
trap 'exit 130' INT TERM
await() { until (echo > "/dev/tcp/127.0.0.1/$1") 2>/dev/null; do sleep 0.2; done; }
sqlserver() { # data folder; port 1433, which Web.config and the installer's settings name
  if (echo > /dev/tcp/127.0.0.1/1433) 2>/dev/null; then echo "port 1433 is in use: stop the other server first" >&2; exit 1; fi
  dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll "$1" & pids+=($!)
  await 1433
}
site() { # site folder: Mono's FastCGI server behind nginx, with App_Data/aspnetdb.sqlite made when missing
  mkdir -p "$1/App_Data/nginx"
  [ -f "$1/App_Data/aspnetdb.sqlite" ] || sqlite3 "$1/App_Data/aspnetdb.sqlite" < stubs/aspnetdb.sql
  fastcgi-mono-server4 /applications=/:"$1" /socket=tcp:127.0.0.1:9000 & pids+=($!)
  nginx -p "$1/" -c "$PWD/nginx.conf" -e stderr & pids+=($!)
  await 9000
  await 8080
}

if [ "${1:-}" = start ]; then
  data=004_Presentacion/src/App_Data/sqlserver
  sqlserver "$data"
  [ -f "$data/kardex.db" ] || mono /usr/lib/mono/4.5/installutil.exe 003_BDKardex/src/bin/Debug/net48/BDKardex.dll
  site "$PWD/004_Presentacion/src"
  echo "Kardex: http://127.0.0.1:8080/Default.aspx (Ctrl-C stops it)"
  wait
elif [ "${1:-}" = test ]; then
  tmp=$(mktemp -d)
  trap 'kill ${pids[@]+"${pids[@]}"} 2>/dev/null; wait; rm -rf "$tmp"' EXIT
  sqlserver "$tmp/sqlserver"
  mkdir "$tmp/site" && cp -r 004_Presentacion/src/. "$tmp/site" && rm -rf "$tmp/site/App_Data" "$tmp/site/obj"
  site "$tmp/site"
  xunit=$(dotnet nuget locals global-packages -l | sed 's/.*: //')xunit.runner.console/2.9.3/tools/net452/xunit.console.exe
  passed=0 failed=0
  # The installer's test goes first: it creates the database the others use.
  for dll in 003_BDKardex/test/bin/Debug/net48/BDKardex.Tests.dll 001_BL/test/bin/Debug/net48/BL.Tests.dll \
             004_Presentacion/test/bin/Debug/net48/Presentacion.Tests.dll; do
    out=$(mono "$xunit" "$dll" -parallel none 2>&1) || true
    echo "$out"
    summary=$(echo "$out" | grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*' | tail -1)
    read -r total errors fails <<< "$(echo "${summary:-Total: 0, Errors: 1, Failed: 0}" | tr -dc '0-9 ' | xargs)"
    passed=$((passed + total - fails)) failed=$((failed + fails + errors))
  done
  echo "$passed passed, $failed failed"
  [ "$failed" = 0 ]
fi
