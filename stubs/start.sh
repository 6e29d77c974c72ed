#!/bin/bash
# Startet den Wizard wie seine Anwender, hier unter Mono mit den Stand-ins aus stubs/ (als root).
set -e
cd "$(dirname "$0")/.."
bash .ci/install
source stubs/env.sh
dotnet build src/syroraBIMeasyWizard.vbproj -c Release -nologo -v q
LD_PRELOAD=$OEFFNER exec mono src/bin/Release/net48/syroraBIMeasyWizard.exe
