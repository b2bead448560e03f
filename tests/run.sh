#!/usr/bin/env bash
# Builds the program and the tests, then runs the tests under Mono and Xvfb with an empty
# standard input, from the test output folder (the program reads and writes its files there).
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/Sjakk.Tests -c Release -nologo -v q -clp:ErrorsOnly
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
cd tests/Sjakk.Tests/bin/Release/net48
export MONO_IOMAP=all
xvfb-run -a -s "-screen 0 1920x1080x24" mono "$runner" Sjakk.Tests.dll -noshadow -parallel none "$@" < /dev/null 2>&1 | tee /tmp/sjakk-tests.log
awk '/Total: [0-9]+/ { gsub(",", ""); for (i = 1; i <= NF; i++) { if ($i == "Total:") t = $(i+1); if ($i == "Errors:") e = $(i+1); if ($i == "Failed:") f = $(i+1); if ($i == "Skipped:") s = $(i+1) } }
     END { if (t == "") exit 1; print (t - f - e - s) " passed, " (f + e) " failed, " s " skipped" }' /tmp/sjakk-tests.log
