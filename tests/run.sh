#!/bin/bash
# Builds every project and runs all tests under Mono, in a virtual X display (the forms need one).
set -o pipefail
cd "$(dirname "$0")/.."
dotnet build CarreraSlot.slnx -nologo -v q || exit 1
export MONO_IOMAP=all LANG=es_ES.UTF-8
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" tests/bin/Debug/net48/CarreraSlot.Tests.dll -noshadow -parallel none -verbose "$@" | tee /tmp/carreraslot-tests.log
status=$?
# The runner's summary as a plain closing line: "N passed, N failed"
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' /tmp/carreraslot-tests.log |
  tail -1 | awk '{ print $1 - $2 - $3 - $4 " passed, " $2 + $3 " failed, " $4 " skipped" }'
exit $status
