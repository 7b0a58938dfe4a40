#!/usr/bin/env bash
# Builds every project of the solution and runs the test project under Mono inside one Xvfb, one test class a
# run, each with a registry of its own (a new HOME and machine registry), as on a clean machine.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build IronPROXT.sln -nologo -v q
# the Windows calls' stand-in (stubs/Win32), where Mono looks for user32 and shell32
for lib in user32 shell32; do cc -shared -fPIC -o "bin/lib$lib.so" stubs/Win32/Win32.c; done
export RUNNER="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
cd bin
rm -rf TestResults && mkdir TestResults
rc=0
xvfb-run -a bash -c '
  rc=0
  for f in ../tests/*_Tests.vb; do
    cls="Tests.$(basename "$f" .vb)"
    # Mono now and then crashes while the runner unloads the tests, before it writes their results: then once more
    for try in 1 2; do
      home=$(mktemp -d)
      HOME=$home MONO_REGISTRY_PATH=$home/machine MONO_IOMAP=all timeout 300 mono "$RUNNER" Tests.dll \
        -parallel none -noshadow -class "$cls" -xml "TestResults/$cls.xml"; r=$?
      rm -rf "$home"
      [ -f "TestResults/$cls.xml" ] && break
      echo "$cls: no results (the run did not finish)"
    done
    [ $r -eq 0 ] && [ -f "TestResults/$cls.xml" ] || rc=1
  done
  exit $rc' || rc=1
python3 - <<'PY'
import glob, xml.etree.ElementTree as ET
p = f = s = 0
for x in glob.glob("TestResults/*.xml"):
    for a in ET.parse(x).getroot().iter("assembly"):
        p += int(a.get("passed")); f += int(a.get("failed")); s += int(a.get("skipped"))
print(f"{p} passed, {f} failed, {s} skipped")
PY
exit $rc
