#!/bin/bash
# Builds the whole program into out/; "./build.sh test" then runs every test under Mono and Xvfb.
set -e
cd "$(dirname "$0")"
dotnet build FalzLochmarken.slnx -nologo -v q -clp:ErrorsOnly
[ "$1" = test ] || exit 0
runner=$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
export MONO_IOMAP=all HOME=$(mktemp -d)
xvfb-run -a mono "$runner" out/ObroVik.Tests.dll out/LanroNo.Tests.dll -noshadow -parallel none -xml out/test-results.xml
