#!/bin/bash
# Builds the program, the stand-ins and the tests, and runs the tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build Tests/PMGUI.Tests.vbproj -nologo -v q
cd Tests/bin/Debug/net48
export MONO_IOMAP=all
# A display of its own, used once it accepts connections.
n=90; while [ -e /tmp/.X$n-lock ]; do n=$((n + 1)); done
Xvfb :$n -screen 0 1400x1000x24 -nolisten tcp >/dev/null 2>&1 &
xvfb=$!
trap 'kill $xvfb 2>/dev/null' EXIT
for i in $(seq 100); do [ -S /tmp/.X11-unix/X$n ] && break; sleep 0.1; done
sleep 0.5
set +e
DISPLAY=:$n mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe PMGUI.Tests.dll -noshadow | tee /tmp/pmgui-tests.log
rc=${PIPESTATUS[0]}
set -e
summary=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' /tmp/pmgui-tests.log | tail -1)
read -r total errors failed skipped <<<"$(echo "$summary" | tr -dc '0-9 ' | xargs)"
echo "tests: $(( ${total:-0} - ${errors:-0} - ${failed:-0} - ${skipped:-0} )) passed, $(( ${errors:-0} + ${failed:-0} )) failed, ${skipped:-0} skipped"
[ "${total:-0}" -gt 0 ] && exit $rc || exit 1
