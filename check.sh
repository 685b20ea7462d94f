#!/bin/bash
# Builds every project of NorlaRix.sln and runs all tests under Mono inside Xvfb.
# Ends with the line "N passed, N failed"; exits non-zero when the build or a test fails.
cd "$(dirname "$0")"
export MONO_IOMAP=all Temp="${Temp:-/tmp}"
dotnet build NorlaRix.sln -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
bash tools/servers.sh start; trap 'bash tools/servers.sh stop' EXIT   # local SMTP, POP3, chat servers
runner="$(dotnet nuget locals global-packages -l | sed 's/^[^/]*//')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
results=tests/bin/Debug/results.xml
rm -f "$results"
timeout 3000 xvfb-run -a mono "$runner" tests/bin/Debug/NorlaRix.Tests.dll -parallel none -noshadow -xml "$results"
python3 - "$results" <<'PY'
import sys, xml.etree.ElementTree as ET
try:
    a = ET.parse(sys.argv[1]).getroot().find("assembly")
    total, failed, errors, skipped = (int(a.get(k, 0)) for k in ("total", "failed", "errors", "skipped"))
except Exception:
    total, failed, errors, skipped = 0, 1, 0, 0
print(f"{total - failed - skipped} passed, {failed + errors} failed" + (f", {skipped} skipped" if skipped else ""))
sys.exit(1 if failed + errors or total == 0 else 0)
PY
