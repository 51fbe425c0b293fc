#!/bin/bash
# Builds the program and its tests, then runs the tests under Mono in a virtual display.
set -o pipefail
cd "$(dirname "$0")"
dotnet build -nologo -v q Tests.vbproj || exit 1
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
cd bin/Debug/net48
LANG=ru_RU.UTF-8 MONO_IOMAP=all timeout -k 30 1500 xvfb-run -a -s "-screen 0 1280x1024x24" \
  mono --debug "$runner" Tests.dll -noshadow -noappdomain -parallel none 2>&1 | grep --line-buffered -v -e Gtk-WARNING -e "fallback 'C' locale" | tee /tmp/tests.log
rc=$?
line=$(grep -o "Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*" /tmp/tests.log | tail -1)
total=$(echo "$line" | sed -E 's/Total: ([0-9]+).*/\1/')
failed=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+), Failed: ([0-9]+)/\1+\2/' | bc)
[ -n "$line" ] && echo "$((total - failed)) passed, $failed failed"
[ -n "$line" ] || exit 1
exit $rc
