#!/usr/bin/env bash
# Builds everything and runs all tests (xunit console runner under Mono, in a virtual X display).
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build FormDesignerDemos.slnx -nologo -v q
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
xvfb-run -a env MONO_IOMAP=all mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  tests/FormDesignerVBDemo.Tests/bin/Debug/net48/FormDesignerVBDemo.Tests.dll \
  tests/Demo.Tests/bin/Debug/net48/Demo.Tests.dll -parallel none -noappdomain
