#!/usr/bin/env bash
# Builds the stand-ins and the whole solution into bin/, then runs every test project under Mono and Xvfb.
# Prints the closing line "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
# A folder of its own for temporary files: the IDE's IPC channel puts its socket there.
export TMPDIR=$(mktemp -d)
set -e
for s in stubs/*/build.sh; do [ -f "$s" ] && bash "$s"; done
dotnet build ADwin.sln -c Debug -nologo -v q
set +e
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net452/xunit.console.exe)
mapfile -t dlls < <(ls tests/*/bin/Debug/*.Tests.dll 2>/dev/null)
rm -rf TestResults && mkdir -p TestResults
[ -f stubs/setup-registry.sh ] && bash stubs/setup-registry.sh
i=0
died=0
for d in "${dlls[@]}"; do
  i=$((i+1))
  # A home of its own: the IDE keeps its settings and layout in the user's (Mono) registry there.
  # libgdiplus can abort inside fontconfig when a Font is finalized while another is in use (Mono, not the
  # project): a run that died without writing its results, or that found no display, is run once more.
  for try in 1 2; do
    HOME="$TMPDIR/home" xvfb-run -a -s "-screen 0 1280x1024x24" timeout -k 10 300 mono "$runner" "$d" -noshadow -parallel none -xml "TestResults/$i.xml"
    [ -s "TestResults/$i.xml" ] && ! grep -q "Could not open display" "TestResults/$i.xml" && break
    echo "test run of $d died or found no display (try $try)"
  done
  [ -s "TestResults/$i.xml" ] || died=$((died+1))
done
export died
python3 - <<'PY'
import glob, os, xml.etree.ElementTree as ET
p, f, s = 0, int(os.environ["died"]), 0  # an assembly that died twice counts as one failure
for x in glob.glob("TestResults/*.xml"):
    for a in ET.parse(x).getroot().iter("assembly"):
        p += int(a.get("passed", 0)); f += int(a.get("failed", 0)) + int(a.get("errors", 0)); s += int(a.get("skipped", 0))
print(f"{p} passed, {f} failed" + (f", {s} skipped" if s else ""))
raise SystemExit(1 if f or not p else 0)
PY
