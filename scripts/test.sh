#!/usr/bin/env bash
# The README's test command: builds the site and the tests, starts the database stand-in and the
# site (scripts/start.sh), runs the xunit tests under Mono, stops everything, and ends with the line
# "N passed, N failed".
set -uo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
cd "$root"
dotnet build tests/Tests.vbproj -c Release -nologo -v q || exit 1
if [ -f scripts/start.sh ] && [ "${TEST_NO_SITE:-}" != 1 ]; then
  bash scripts/start.sh || { bash scripts/start.sh stop; exit 1; }
  trap 'bash scripts/start.sh stop >/dev/null 2>&1' EXIT
fi
# The runner runs beside the tests, in their AppDomain, with their App.config (SysConnection) as its own:
# unloading a separate test AppDomain can hang Mono.
cp ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/{xunit.console.exe,xunit.runner.*.dll} tests/bin/
cp tests/bin/Tests.dll.config tests/bin/xunit.console.exe.config
mono tests/bin/xunit.console.exe tests/bin/Tests.dll -noappdomain -parallel none -xml tests/bin/results.xml ${TEST_FILTER:-}
rc=$?
python3 - tests/bin/results.xml <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().find("assembly")
print(f"{a.get('passed')} passed, {int(a.get('failed')) + int(a.get('errors', 0))} failed, {a.get('skipped')} skipped")
PY
exit $rc
