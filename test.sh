#!/usr/bin/env bash
# Installs what the machine lacks (Mono, Xvfb), builds the program, its stand-ins and the tests,
# then runs the tests under Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete xvfb
fi
dotnet build tests/IxraZo.Tests/IxraZo.Tests.vbproj -c Release
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
export MONO_IOMAP=all LANG=C.UTF-8 HOME="$(mktemp -d)"
xvfb-run -a mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  tests/IxraZo.Tests/bin/Release/net48/IxraZo.Tests.dll -parallel none -noshadow
