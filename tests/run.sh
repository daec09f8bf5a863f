#!/bin/bash
# Builds the whole solution and runs every xunit test assembly under Mono inside Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build Daltato.slnx -c Release -nologo -v quiet
dlls=$(ls tests/*/bin/Release/net48/*Tests.dll 2>/dev/null || true)
if [ -z "$dlls" ]; then echo "no test assemblies built yet"; exit 0; fi
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
runner="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
export MONO_IOMAP=all
log=$(mktemp)
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" $dlls -parallel none -noshadow | tee "$log"
awk '/GRAND TOTAL:/ {printf "xunit: %d passed, %d failed, %d skipped\n", $3-$4-$5-$6, $4+$5, $6}' "$log"
