#!/usr/bin/env bash
# The one command: builds the solution, then runs the xunit tests under Mono and Xvfb in four groups at once,
# each with its own X display (a fixed number), temp folder, home folder (the client keeps its window position
# and single-instance pipe there) and results, and prints one summary of all groups.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build GartaNia.sln -nologo -v:q -clp:ErrorsOnly
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
# Test classes by group, balanced by their measured times (about 22 minutes each here); the last group runs every
# class not named above it (today DocumentJobs, DocumentMove, DocumentShortcut, Forms and the short ones).
# TabsTests and TabsMoreTests both publish to the stand-in's site folder (/tmp/gartania-published): one group.
groups=(
  "AdministrationTests CommandLineTests TaskListTests ExplorerTests OfflineSyncTests ClientJobsTests ImportTests
   ClientCommonTests OfflineTests"
  "TabsTests TabsMoreTests SearchTests RibbonTests"
  "AddinTests AddressBookTests StudioTests"
  ""
)
last=$((${#groups[@]} - 1))
work=$(mktemp -d "${TMPDIR:-/tmp}/gartania-tests.XXXXXX")
pids=()
for i in "${!groups[@]}"; do
  mkdir -p "$work/$i/tmp" "$work/$i/home"
  filter=()
  if [ "$i" -lt "$last" ]; then
    for c in ${groups[$i]}; do filter+=(-class "GartaNia.Tests.$c"); done
  else
    for c in ${groups[@]:0:$last}; do filter+=(-noclass "GartaNia.Tests.$c"); done
  fi
  (
    export HOME="$work/$i/home" TMPDIR="$work/$i/tmp" MONO_IOMAP=all
    unset XDG_CONFIG_HOME XDG_DATA_HOME XDG_CACHE_HOME XDG_RUNTIME_DIR
    # The tests begin once the display answers: a first connection refused leaves WinForms unusable in that process.
    # The display does not reset when its last client leaves, so a program started just then still connects.
    # The group runs in a session of its own; what it leaves running (a stand-in or a program that outlived a runner
    # that crashed) is ended with it, so the output pipe closes.
    {
      setsid xvfb-run -n $((91 + i)) -s "-screen 0 1280x900x24 -noreset" sh -c \
        'for n in $(seq 60); do xdotool getmouselocation >/dev/null 2>&1 && break; sleep 0.5; done; exec "$@"' sh \
        mono "$runner" tests/bin/Debug/GartaNia.Tests.exe \
        -noappdomain -parallel none "${filter[@]}" -xml "$work/$i/results.xml" &
      session=$!
      wait "$session" && status=0 || status=$?
      pkill -KILL -s "$session" || true
      exit "$status"
    } 2>&1 | sed -u "s/^/[group $((i + 1))] /"
  ) &
  pids+=($!)
done
rc=0
for p in "${pids[@]}"; do wait "$p" || rc=$?; done
python3 - "$work" "${#groups[@]}" <<'PY' || rc=1
import sys, os, xml.etree.ElementTree as ET
work, n = sys.argv[1], int(sys.argv[2])
merged, counts, missing = None, dict(passed=0, failed=0, skipped=0), []
for i in range(n):
    path = os.path.join(work, str(i), "results.xml")
    if not os.path.exists(path):
        missing.append(i + 1)
        continue
    a = ET.parse(path).getroot().find("assembly")
    for t in a.iter("test"):
        if t.get("result") == "Fail":
            print("FAILED:", t.get("name"), "-", (t.findtext("failure/message") or "")[:400].replace("\n", " "))
    counts["passed"] += int(a.get("passed"))
    counts["failed"] += int(a.get("failed")) + int(a.get("errors", 0))
    counts["skipped"] += int(a.get("skipped"))
    if merged is None:
        merged = ET.ElementTree(ET.Element("assemblies"))
        merged.getroot().append(a)
    else:
        first = merged.getroot().find("assembly")
        for k in ("total", "passed", "failed", "skipped", "errors"):
            first.set(k, str(int(first.get(k, 0)) + int(a.get(k, 0))))
        first.extend(list(a))
if merged is not None:
    merged.write("tests/results.xml")
for g in missing:
    print(f"FAILED: group {g} wrote no results (its output is above, its temp folder in {work}/{g - 1})")
print(f"{counts['passed']} passed, {counts['failed']} failed, {counts['skipped']} skipped")
sys.exit(1 if missing else 0)
PY
exit $rc
