#!/usr/bin/env bash
# Builds everything and runs all tests (xunit console runner under Mono, in a virtual X display).
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build FormDesignerDemos.slnx -nologo -v q
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
# A display of its own, started and waited for here (xvfb-run now and then let the tests start
# before its server was up).
n=90
while [ -e /tmp/.X$n-lock ]; do n=$((n + 1)); done
Xvfb :$n -screen 0 1280x1024x24 -nolisten tcp > /dev/null 2>&1 &
xvfb=$!
trap 'kill $xvfb' EXIT
for i in $(seq 100); do [ -S /tmp/.X11-unix/X$n ] && break; sleep 0.1; done
DISPLAY=:$n MONO_IOMAP=all mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  tests/FormDesignerVBDemo.Tests/bin/Debug/net48/FormDesignerVBDemo.Tests.dll \
  tests/Demo.Tests/bin/Debug/net48/Demo.Tests.dll -parallel none -noappdomain
