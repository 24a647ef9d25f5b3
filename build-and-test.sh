#!/usr/bin/env bash
# Builds AldaVel and DDSender and runs every test under Mono on a virtual display.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build AldaVel/src/AldaVel.vbproj -nologo -v q
dotnet build DDSender/src/DDSender.vbproj -nologo -v q
dotnet build tests/AldaVel.Tests/AldaVel.Tests.vbproj -nologo -v q
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
home=$(mktemp -d)
trap 'rm -rf "$home"' EXIT
env -u XDG_CONFIG_HOME -u XDG_DATA_HOME HOME=$home MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" \
  mono "$runner" tests/AldaVel.Tests/bin/Debug/net48/AldaVel.Tests.dll -noshadow -xml "$home/results.xml" || status=$?
python3 - "$home/results.xml" <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().find('assembly')
print(f"tests: {int(a.get('passed'))} passed, {int(a.get('failed')) + int(a.get('errors', 0))} failed")
PY
exit "${status:-0}"
