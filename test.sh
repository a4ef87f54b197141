#!/usr/bin/env bash
# Builds the program, the radio stand-in and the tests, and runs the tests under Mono and Xvfb.
cd "$(dirname "$0")"
dotnet build -nologo -v q tests/Tests.vbproj || exit 1
gcc -shared -fPIC -o stubs/bin/modemlines.so stubs/modemlines.c -ldl || exit 1
results=tests/bin/results.xml
rm -f $results
timeout 1200 xvfb-run -a env LD_PRELOAD="$PWD/stubs/bin/modemlines.so" \
  mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe \
  tests/bin/Debug/net48/Tests.dll -parallel none -noshadow -xml $results
status=$?
[ -f $results ] || exit 1
passed=$(grep -o 'passed="[0-9]*"' $results | head -1 | tr -dc 0-9)
failed=$(grep -o 'failed="[0-9]*"' $results | head -1 | tr -dc 0-9)
echo "$passed passed, $failed failed"
exit $status
