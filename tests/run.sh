#!/bin/bash
# Baut Programm und Tests und führt alle Tests unter Mono auf Xvfb aus, mit den Stand-ins aus stubs/.
set -e
cd "$(dirname "$0")/.."
bash .ci/install
source stubs/env.sh
dotnet build tests/syroraBIMeasyWizard.Tests.vbproj -c Release -nologo -v q
RUNNER=$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
set +e
LOG=$(mktemp); rm -f "${TMPDIR:-/tmp}/xdg-open.log"
LD_PRELOAD=$OEFFNER mono "$RUNNER" tests/bin/Release/net48/syroraBIMeasyWizard.Tests.dll -parallel none -noshadow | tee "$LOG"
RC=${PIPESTATUS[0]}
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$LOG" |
    while read T E F S; do echo "tests: $((T - F - S)) passed, $((F + E)) failed, $S skipped"; done
exit $RC
