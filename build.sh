#!/bin/bash
# Builds the whole program into out/; "./build.sh test" then runs every test under Mono and Xvfb.
set -e
cd "$(dirname "$0")"
dotnet build FalzLochmarken.slnx -nologo -v q -clp:ErrorsOnly
[ "$1" = test ] || exit 0
runner=$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
export MONO_IOMAP=all HOME=$(mktemp -d)
# One runner process an assembly: Mono's Windows Forms does not survive a second AppDomain. The tests
# run in the runner's own domain: unloading a test domain aborts Mono's timer thread there, and that
# can deadlock the runner.
status=0
for t in ObroVik LanroNo; do
  xvfb-run -a mono "$runner" out/$t.Tests.dll -noshadow -noappdomain -parallel none -xml out/$t.Tests.xml || status=1
done
exit $status
