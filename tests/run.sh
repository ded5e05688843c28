#!/usr/bin/env bash
# Builds every part, starts the SQL Server stand-in on its own empty database, runs every test
# under Mono and stops the stand-in. Exit code: non-zero when the build or any test fails.
set -u
cd "$(dirname "$0")/.."
export MONO_IOMAP=all LANG=es_PY.UTF-8
# The stand-in's port: TEST_PORT, else the one in tests/ElriVo.xml. Arguments go to the xunit runner.
port=${TEST_PORT:-14330}
dotnet build RRHH.slnx -c Release -v q -nologo || exit 1
sed -i "s/127.0.0.1,[0-9]*;/127.0.0.1,$port;/" tests/*/bin/Release/net48/ElriVo.xml
work=$(mktemp -d)
dotnet stubs/SqlServer/bin/Release/net10.0/SqlServerStandIn.dll --port $port --db "$work/test.db" \
  --script 001_RRHH/sql/RRHH.sql > "$work/sqlserver.log" 2>&1 &
server=$!
trap 'kill $server 2>/dev/null; rm -rf "$work"' EXIT
for i in $(seq 1 60); do (echo > /dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 1; done
runner=$(find ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48 -name xunit.console.exe | head -1)
status=0
for t in tests/VbTests/bin/Release/net48/VbTests.dll tests/CsTests/bin/Release/net48/CsTests.dll; do
  mkdir -p "$work/home"   # Mono's file dialogs keep their last folder under HOME: each run starts clean
  HOME="$work/home" xvfb-run -a -s "-screen 0 1024x768x24" mono "$runner" "$t" -noshadow -parallel none -xml "$work/$(basename "$t").xml" "$@" || status=1
done
python3 - "$work" <<'PY'
import glob, sys, xml.etree.ElementTree as ET
p = f = 0
for x in glob.glob(sys.argv[1] + '/*.xml'):
    for a in ET.parse(x).getroot().iter('assembly'):
        p += int(a.get('passed', 0)); f += int(a.get('failed', 0)) + int(a.get('errors', 0))
print(f'tests: {p} passed, {f} failed')
PY
[ $status -ne 0 ] && { echo "--- SQL Server stand-in log ---"; tail -30 "$work/sqlserver.log"; }
exit $status
