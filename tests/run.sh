#!/bin/sh
# Builds BridgeMAP and its tests, then runs them under Mono and Xvfb with the stand-ins of stubs/ on PATH.
set -e
cd "$(dirname "$0")/.."
dotnet build tests
rm -rf /fileserver.example/Public/Bridge/BridgeMAP/Data
unset http_proxy
PATH="$PWD/stubs:$PATH" MONO_IOMAP=all timeout 900 xvfb-run -a mono \
  "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" \
  tests/bin/Debug/net48/BridgeMAP.Tests.dll
