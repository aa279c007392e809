#!/bin/sh
# Builds the three parts and the tests, then runs the tests under Mono on a virtual display.
# Extra arguments go to the NUnit console (e.g. --where "class =~ LicenceKeyTests").
cd "$(dirname "$0")"
dotnet build Tests.vbproj -nologo -v q -clp:ErrorsOnly || exit 1
runner=$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/nunit.consolerunner/3.16.3/tools/nunit3-console.exe)
# Mono's WinForms can take the test agent down now and then; a run that ends without results
# is run once more.
for attempt in 1 2; do
    rm -f bin/TestResult.xml
    MONO_IOMAP=all timeout 1500 xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" bin/Debug/net48/Tests.dll --result=bin/TestResult.xml "$@"
    rc=$?
    grep -q 'passed="' bin/TestResult.xml 2>/dev/null && break
done
python3 - <<'PY'
import xml.etree.ElementTree as ET
r = ET.parse('bin/TestResult.xml').getroot()
print(f"{r.get('passed')} passed, {r.get('failed')} failed, {r.get('skipped')} skipped")
PY
exit $rc
