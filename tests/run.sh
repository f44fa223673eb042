#!/usr/bin/env bash
# Builds everything and runs all tests against a fresh database and the PDF printer queue.
set -eu
source "$(dirname "$0")/../stubs/setup.sh"
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
rc=0
xvfb-run -a mono "$runner" tests/bin/Debug/net48/GarlaRen.Tests.dll -noshadow -parallel none -xml /tmp/garlaren-tests-$TORTERIO_PGPORT.xml "$@" || rc=$?
python3 - <<'PY'
import xml.etree.ElementTree as E
import os; a=E.parse('/tmp/garlaren-tests-'+os.environ['TORTERIO_PGPORT']+'.xml').getroot().find('assembly')
print(f"tests: {int(a.get('passed'))} passed, {int(a.get('failed'))+int(a.get('errors',0))} failed, {int(a.get('skipped'))} skipped")
PY
exit $rc
