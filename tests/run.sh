#!/usr/bin/env bash
# The one command: builds the solution, then runs the xunit tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build GartaNia.sln -nologo -v:q -clp:ErrorsOnly
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
rc=0
MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x900x24" mono "$runner" tests/bin/Debug/GartaNia.Tests.exe -noappdomain -parallel none -xml tests/results.xml || rc=$?
python3 - <<'PY'
import xml.etree.ElementTree as ET
a = ET.parse("tests/results.xml").getroot().find("assembly")
for t in a.iter("test"):
    if t.get("result") == "Fail":
        print("FAILED:", t.get("name"), "-", (t.findtext("failure/message") or "")[:400].replace("\n", " "))
print(f"{int(a.get('passed'))} passed, {int(a.get('failed')) + int(a.get('errors', 0))} failed, {a.get('skipped')} skipped")
PY
exit $rc
