#!/usr/bin/env bash
# Builds everything, starts the licence server stand-in on a free loopback port and runs every
# test under Mono in a virtual X display. Ends with the line "N passed, N failed".
set -u
cd "$(dirname "$0")"
dotnet build Security.sln -nologo -v quiet || exit 1

PORT=$(python3 -c 'import socket; s = socket.socket(); s.bind(("127.0.0.1", 0)); print(s.getsockname()[1])')
export LICENCE_SERVER="http://127.0.0.1:$PORT/"
mono stubs/LicenceServer/bin/Debug/net48/LicenceServer.exe "$LICENCE_SERVER" > /dev/null &
SERVER=$!
trap 'kill $SERVER' EXIT
for _ in $(seq 50); do (echo > "/dev/tcp/127.0.0.1/$PORT") 2> /dev/null && break; sleep 0.2; done

RUNNER="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
rm -f test-results.xml
xvfb-run -a mono "$RUNNER" BravaVio/tests/bin/Debug/net48/BravaVio.Tests.dll IxraVex/tests/bin/Debug/net48/IxraVex.Tests.dll -xml test-results.xml
export RUNNER_EXIT=$?

python3 - <<'PY'
import os, sys, xml.etree.ElementTree as tree
try:
    assemblies = tree.parse('test-results.xml').getroot().findall('assembly')
except (OSError, tree.ParseError):
    assemblies = []
passed = sum(int(a.get('passed')) for a in assemblies)
failed = sum(int(a.get('failed')) + int(a.get('errors')) for a in assemblies) or (0 if assemblies else 1)
print(f'{passed} passed, {failed} failed')
sys.exit(1 if failed or os.environ['RUNNER_EXIT'] != '0' else 0)
PY
