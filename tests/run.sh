#!/usr/bin/env bash
# Builds the solution and the tests, then runs the tests under Mono (with Xvfb where there is no
# display). Ends with the line "N passed, N failed".
set -eo pipefail
cd "$(dirname "$0")/.."
dotnet build CiscoJuniperswitchsimulator.slnx -nologo -v q -clp:ErrorsOnly
out=tests/SwitchSimTests/bin/Debug
runner=$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
export MONO_IOMAP=all MONO_REGISTRY_PATH="$PWD/$out/registry"
run=(mono "$runner" "$out/SwitchSimTests.dll" -noshadow -noappdomain -parallel none -xml "$out/results.xml")
if [ -z "${DISPLAY:-}" ]; then run=(xvfb-run -a "${run[@]}"); fi
set +e
"${run[@]}"
rc=$?
set -e
python3 - "$out/results.xml" <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().find('assembly')
print(f"{a.get('passed')} passed, {int(a.get('failed')) + int(a.get('errors', 0))} failed")
PY
exit $rc
