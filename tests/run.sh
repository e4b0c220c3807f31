#!/bin/bash
# Builds the library, the stubs and the tests, then runs the tests under Mono (and Xvfb, for the
# dialogs) against a fresh MariaDB database made from src/sql. Ends with 'N passed, N failed'.
set -eu
cd "$(dirname "$0")/.."
dotnet build tests/POSManageOrderModule.Tests.vbproj -nologo -v:q -clp:NoSummary
runner=$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
export MONO_IOMAP=all
# The kitchen-printing stand-in writes its print jobs here, and the kitchen tests read them back.
export POS_PRINTJOB_FOLDER=${POS_PRINTJOB_FOLDER:-$PWD/tests/bin/printjobs}
status=0
xvfb-run -a -s "-screen 0 1024x768x24" mono "$runner" tests/bin/Debug/net48/POSManageOrderModule.Tests.dll -parallel none -noshadow \
    -xml tests/bin/test-results.xml "$@" || status=$?
python3 - <<'PY'
import xml.etree.ElementTree as ET
a = ET.parse("tests/bin/test-results.xml").getroot().find("assembly")
print(f"{a.get('passed')} passed, {a.get('failed')} failed, {a.get('skipped')} skipped")
PY
exit $status
