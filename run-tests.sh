#!/usr/bin/env bash
# Builds every project and runs all test assemblies with the xunit console runner under Mono and
# Xvfb. The last line is "N passed, N failed", summed over all test assemblies.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build All.sln -c Debug -v q -nologo || exit 1
runner="$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)"
results="$(mktemp -d)"
export ELVIMEX_SDK_DATA="$results/sdkdata"
mkdir -p "$ELVIMEX_SDK_DATA"
# One X server serves both assemblies: a second xvfb-run right after the first can start before
# the first server has gone and leave the tests without a display.
xvfb-run -a -s "-screen 0 1280x1024x24" bash -c '
  status=0
  i=0
  for dll in 001_IPConfig/tests/bin/Debug/net48/IPConfig.Tests.dll 002_TelriVex/tests/bin/Debug/net48/TelriVex.Tests.dll; do
    i=$((i + 1))
    timeout 1800 mono "$1" "$dll" -xml "$2/r$i.xml" -noshadow -parallel none || status=1
  done
  exit $status' run-tests "$runner" "$results"
status=$?
python3 - "$results" "$status" <<'PY'
import glob, sys, xml.etree.ElementTree as ET
passed = failed = 0
for f in glob.glob(sys.argv[1] + '/r*.xml'):
    for a in ET.parse(f).getroot().iter('assembly'):
        passed += int(a.get('passed', 0)); failed += int(a.get('failed', 0)) + int(a.get('errors', 0))
print(f'{passed} passed, {failed} failed')
sys.exit(1 if failed or passed == 0 or sys.argv[2] != '0' else 0)
PY
