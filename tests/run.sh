#!/usr/bin/env bash
# Builds the program and its tests, runs the tests under Mono (inside Xvfb), and ends with the line
# "N passed, N failed".
set -euo pipefail
cd "$(dirname "$0")"
dotnet build Tests.vbproj -nologo -v q
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
results=$(mktemp)
status=0
# Each run looks for a free display from its own number on: the Xvfb of a run that just ended
# may still hold the first one. -noreset keeps the server from resetting when its last client
# leaves: without it, the first display that System.Drawing opens under Mono was refused in about
# a third of runs, and with it never.
MONO_IOMAP=all xvfb-run -n $((100 + $$ % 400)) -a -s "-screen 0 1280x1024x24 -noreset" mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    bin/Debug/net48/Tests.dll -noshadow -xml "$results" || status=$?
python3 - "$results" <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().find('assembly')
total, failed, skipped = int(a.get('total')), int(a.get('failed')) + int(a.get('errors')), int(a.get('skipped'))
print(f"{total - failed - skipped} passed, {failed} failed" + (f", {skipped} skipped" if skipped else ""))
PY
rm -f "$results"
exit $status
