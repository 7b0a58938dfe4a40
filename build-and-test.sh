#!/usr/bin/env bash
# Builds every project of the solution and runs the test project under Mono inside Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build IronPROXT.sln -nologo -v q
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
cd bin
rc=0
MONO_IOMAP=all xvfb-run -a mono "$runner" Tests.dll -parallel none -noshadow -xml TestResults.xml || rc=$?
python3 - <<'PY'
import xml.etree.ElementTree as ET
a = ET.parse("TestResults.xml").getroot().find("assembly")
print(f"{a.get('passed')} passed, {a.get('failed')} failed, {a.get('skipped')} skipped")
PY
exit $rc
