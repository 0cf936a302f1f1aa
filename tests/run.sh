#!/usr/bin/env bash
# Runs the tests under Mono with an Xvfb display, against a SQL Server stand-in started for them
# on port 14330 with a new database. Prints "N passed, N failed"; exits non-zero on a failure.
set -u
cd "$(dirname "$0")/.."
conf=${CONFIGURATION:-Debug}
work=$(mktemp -d)
dotnet stubs/SqlServerStandIn/bin/$conf/net10.0/SqlServerStandIn.dll --port 14330 --db "$work/test.db" \
  --schema 002_hrbase/db/hrbase.sql >"$work/standin.log" 2>&1 &
standin=$!
for _ in $(seq 1 60); do (echo >/dev/tcp/127.0.0.1/14330) 2>/dev/null && break; sleep 0.5; done
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
export MONO_IOMAP=all HRBASE_TEST_SERVER=127.0.0.1,14330
timeout 1800 xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" tests/hrbase.Tests/bin/$conf/net48/hrbase.Tests.dll \
  -noappdomain -noshadow -xml "$work/result.xml" "$@"
kill $standin 2>/dev/null
# The result file decides: Mono may report a disposed socket of the connection pool at exit.
python3 - "$work/result.xml" <<'PY'
import sys, xml.etree.ElementTree as ET
try:
    a = ET.parse(sys.argv[1]).getroot().find("assembly")
    passed, failed = int(a.get('passed')), int(a.get('failed')) + int(a.get('errors', 0))
except Exception:
    passed, failed = 0, 1
print(f"{passed} passed, {failed} failed")
sys.exit(0 if passed > 0 and failed == 0 else 1)
PY
