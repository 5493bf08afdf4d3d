#!/usr/bin/env bash
# Builds both games and runs every test; ends with the line "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1
log=$(mktemp)
status=0
# Asteroids.Net and the Invader classes: net48, tests under mono and Xvfb
dotnet build 001_AsteroidsNet/tests/AsteroidsNet.Tests.vbproj -c Release -nologo -v q || status=1
if [ $status -eq 0 ]; then
  xvfb-run -a mono "$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    001_AsteroidsNet/tests/bin/Release/net48/AsteroidsNet.Tests.dll -noshadow 2>&1 | tee -a "$log" || status=1
fi
# StarterGame2D on its stand-ins: the SDK's own .NET
if [ -d 002_StarterGame2D/tests ]; then
  dotnet test 002_StarterGame2D/tests -nologo 2>&1 | tee -a "$log" || status=1
fi
passed=$(grep -oE '(Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+)|(Failed: +[0-9]+, Passed: +[0-9]+)' "$log" | awk '
  /Total:/ { gsub(/,/, ""); t += $2; f += $6 + $4 }
  /Passed:/ { gsub(/,/, ""); f += $2; p += $4 }
  END { print p + t - f }')
failed=$(grep -oE '(Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+)|(Failed: +[0-9]+, Passed: +[0-9]+)' "$log" | awk '
  /Total:/ { gsub(/,/, ""); f += $6 + $4 }
  /Passed:/ { gsub(/,/, ""); f += $2 }
  END { print f + 0 }')
rm -f "$log"
[ "$failed" -eq 0 ] || status=1
echo "$passed passed, $failed failed"
exit $status
