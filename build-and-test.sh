#!/usr/bin/env bash
# Builds the plug-in, the stand-ins and the tests (NuGet restore included), then runs the tests
# under Mono on a virtual display, with HOME in a scratch folder so that My.Settings starts clean.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build aitextraspireuse.sln -c Release
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
scratch=$(mktemp -d)
HOME="$scratch" MONO_IOMAP=all xvfb-run -a mono "$runner" tests/ReUse.Tests/bin/Release/net48/ReUse.Tests.dll -parallel none
