#!/bin/bash
# Builds every project of NorlaRix.sln and runs all tests under Mono inside Xvfb.
# Ends with the line "N passed, N failed"; exits non-zero when the build or a test fails.
cd "$(dirname "$0")"
export MONO_IOMAP=all Temp="${Temp:-/tmp}"
dotnet build NorlaRix.sln -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
bash tools/servers.sh start; trap 'bash tools/servers.sh stop' EXIT   # local SMTP, POP3, chat servers
runner="$(dotnet nuget locals global-packages -l | sed 's/^[^/]*//')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
# Each test class runs in a process of its own (own statics, registry names and windows), with a time limit.
results=tests/bin/Debug/results
rm -rf "$results"; mkdir -p "$results"
display=100   # each class gets a display number of its own: no Xvfb starts on one that the last class's Xvfb still frees
for class in $(grep -l "<Fact" tests/*.vb | xargs grep -ho "^Public Class [A-Za-z0-9_]*" | awk '{print $3}' | grep "Tests$" | sort -u); do
    for try in 1 2; do   # once more when Xvfb gave no display or Mono died unloading the tests' domain
        display=$((display + 1))
        x="xvfb-run -n $display -a"; [[ $class == *NoDisplayTests ]] && x="env -u DISPLAY"   # a service's tests: no display
        timeout 900 $x mono "$runner" tests/bin/Debug/NorlaRix.Tests.dll -class "Tests.$class" -parallel none -noshadow -xml "$results/$class.xml"
        [ -s "$results/$class.xml" ] && ! grep -q "Could not open display" "$results/$class.xml" && break
        echo "$class: the run ended without results or display"
    done
    [ -s "$results/$class.xml" ] || echo '<assemblies><assembly total="1" failed="1"/></assemblies>' > "$results/$class.xml"
done
python3 - "$results" <<'PY'
import sys, glob, xml.etree.ElementTree as ET
total = failed = skipped = 0
for f in glob.glob(sys.argv[1] + "/*.xml"):
    try:
        a = ET.parse(f).getroot().find("assembly")
        t, fl, e, s = (int(a.get(k, 0)) for k in ("total", "failed", "errors", "skipped"))
    except Exception:
        t, fl, e, s = 1, 1, 0, 0
    total, failed, skipped = total + t, failed + fl + e, skipped + s
print(f"{total - failed - skipped} passed, {failed} failed" + (f", {skipped} skipped" if skipped else ""))
sys.exit(1 if failed or total == 0 else 0)
PY
