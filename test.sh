#!/usr/bin/env bash
# Builds every part and runs all the tests under Mono, inside a virtual display.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build plotter2.sln -c Release -nologo -v q
packages=$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')
runner="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
results=$(mktemp -d)
status=0
xvfb-run -a mono "$runner" tests/*/bin/Release/*.Tests.dll -parallel none -noshadow -xml "$results/results.xml" || status=$?
# The totals of every test assembly, as one line.
python3 - "$results/results.xml" <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().findall("assembly")
n = lambda k: sum(int(x.get(k) or 0) for x in a)
print(f"{n('passed')} passed, {n('failed') + n('errors')} failed")
PY
exit $status
