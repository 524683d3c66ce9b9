#!/bin/bash
# Builds every part in VellaZa.slnx and runs every part's xunit tests under mono, windows under Xvfb.
set -e
cd "$(dirname "$0")"
dotnet build VellaZa.slnx -nologo -v q
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
set +e
MONO_IOMAP=all xvfb-run -a mono "$runner" */tests/bin/Debug/net48/*.Tests.dll -noappdomain | tee .test-output.txt
status=${PIPESTATUS[0]}
awk '/Total:/ { for (i = 1; i <= NF; i++) { if ($i == "Total:") t += $(i+1); if ($i == "Errors:") e += $(i+1); if ($i == "Failed:") f += $(i+1) } }
     END { printf "%d passed, %d failed\n", t - e - f, e + f }' .test-output.txt
rm -f .test-output.txt
exit $status
