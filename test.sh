#!/usr/bin/env bash
# Builds every part, the stubs/ stand-ins with it, and runs all tests under Mono; each test
# assembly's results go to TestResults/<name>.xml.
set -u
cd "$(dirname "$0")"
dotnet build All.slnx -nologo -v q || exit 1
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
# Mono keeps the registry under $HOME/.mono: the run gets its own. CommonLib's folders end in "\".
export HOME=$(mktemp -d) MONO_IOMAP=all
rm -rf TestResults && mkdir TestResults
rc=0
for tests in 001_My/tests/bin/Debug/net48/App.Tests.dll \
             002_OBTATIAMW/tests/bin/Debug/net48/OBTATIA.MW.Tests.dll \
             003_rfidreaderapi/tests/bin/Debug/net48/rfid.reader.api.Tests.dll; do
    name=$(basename "$tests" .dll)
    (cd "$(dirname "$tests")" && timeout 600 xvfb-run -a -s "-screen 0 1024x768x24 -extension MIT-SHM" \
        mono "$runner" "$name.dll" -xml "$OLDPWD/TestResults/$name.xml") || rc=1
done
exit $rc
