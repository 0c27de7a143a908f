#!/usr/bin/env bash
# Builds everything and runs all the tests: the VB and C# test assemblies under Mono (forms under
# Xvfb) against a SQL Server stand-in on a fresh database. Last line: "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
PORT=${SERVICIOS_TEST_PORT:-}
while [ -z "$PORT" ] || (echo > /dev/tcp/127.0.0.1/$PORT) 2>/dev/null; do PORT=$((20000 + RANDOM % 20000)); done
RUNNER=$(dotnet nuget locals global-packages -l | sed "s/^global-packages: //")xunit.runner.console/2.9.3/tools/net48/xunit.console.exe

for p in Servicios.sln tests/VB/ServiciosTests.vbproj tests/CS/ServiciosTestsCS.csproj stubs/SqlServer/SqlServer.csproj; do
  dotnet build "$p" -nologo -v q -clp:ErrorsOnly || { echo "build of $p failed"; echo "0 passed, 1 failed"; exit 1; }
done

# Each test run starts from the shipped settings, pointed at this run's stand-in.
for d in tests/VB/bin/Debug tests/CS/bin/Debug; do
  sed "s/key=\"Puerto\" value=\"[0-9]*\"/key=\"Puerto\" value=\"$PORT\"/" Servicios/ElriVo.xml > $d/ElriVo.xml
done

OUT=$(mktemp -d)
dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll $PORT $OUT/servicios.db db/schema.sql db/seed.sql > $OUT/sqlserver.log 2>&1 &
SERVER=$!
trap 'kill $SERVER 2>/dev/null; rm -rf $OUT' EXIT
for i in $(seq 1 60); do
  (echo > /dev/tcp/127.0.0.1/$PORT) 2>/dev/null && break
  kill -0 $SERVER 2>/dev/null || { cat $OUT/sqlserver.log; echo "0 passed, 1 failed"; exit 1; }
  sleep 0.5
done

passed=0; failed=0
for t in tests/VB/bin/Debug/ServiciosTests.dll tests/CS/bin/Debug/ServiciosTestsCS.dll; do
  MONO_IOMAP=all timeout 1500 xvfb-run -a mono "$RUNNER" "$t" -noshadow -parallel none -nologo > $OUT/run.log 2>&1
  cat $OUT/run.log
  summary=$(grep -E "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+" $OUT/run.log | tail -1)
  if [ -z "$summary" ]; then
    grep -q "No tests found\|Total: 0" $OUT/run.log || failed=$((failed + 1))
    continue
  fi
  total=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<< "$summary")
  errors=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<< "$summary")
  fails=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<< "$summary")
  skipped=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<< "$summary")
  passed=$((passed + total - fails - skipped))
  failed=$((failed + fails + errors))
done

echo "$passed passed, $failed failed"
[ $failed -eq 0 ]
