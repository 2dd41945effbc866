#!/usr/bin/env bash
# Builds the tests and runs them with the xunit console runner under Mono and a virtual display.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/SaveAsEDRDLL.Tests.vbproj -nologo -v quiet -clp:ErrorsOnly
packages="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')"
runner="$packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
results="$(mktemp)"
status=0
MONO_IOMAP=all xvfb-run -a mono "$runner" tests/bin/Debug/net48/SaveAsEDRDLL.Tests.dll -xml "$results" || status=$?
python3 - "$results" <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().find('assembly')
print('%s passed, %s failed' % (a.get('passed'), int(a.get('failed')) + int(a.get('errors', 0))))
PY
exit $status
