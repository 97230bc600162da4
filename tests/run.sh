#!/usr/bin/env bash
# Builds the program and its tests, then runs the tests under Mono on a virtual X display.
set -eu
cd "$(dirname "$0")"
dotnet build -nologo -v q -clp:ErrorsOnly Tests.vbproj
rm -f bin/Debug/net48/*.xpf bin/Debug/net48/MobileCrossword.config bin/Debug/net48/PuzzleURLS.dat
runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48)
export MONO_IOMAP=all FONTCONFIG_FILE="$PWD/../stubs/fonts.conf" HOME="$(mktemp -d)"
timeout 1200 xvfb-run -a mono "$runner/xunit.console.exe" bin/Debug/net48/Tests.dll -noshadow -noappdomain -parallel none "$@"
