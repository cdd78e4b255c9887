#!/usr/bin/env bash
# Builds every part and runs all tests under mono (Windows Forms tests need an X display: xvfb-run).
set -eo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build All.sln -c Debug -nologo -v q
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
# The tests run with a scratch HOME and registry (the add-in keeps its settings and keys there).
scratch=$(mktemp -d)
set +e
HOME="$scratch" MONO_REGISTRY_PATH="$scratch/registry" xvfb-run -a mono "$runner" "out${BUILD_SLOT}/Tests.dll" -parallel none -noshadow "$@" | tee /tmp/xunit${BUILD_SLOT}.out
rc=${PIPESTATUS[0]}
set -e
# The plain closing line: "N passed, N failed".
awk '/^=== TEST EXECUTION SUMMARY ===/{s=1} s && /Total:/{gsub(",","");for(i=1;i<=NF;i++){if($i=="Total:")t=$(i+1);if($i=="Failed:")f=$(i+1);if($i=="Errors:")e=$(i+1)}} END{printf "%d passed, %d failed\n", t-f-e, f+e}' /tmp/xunit${BUILD_SLOT}.out
exit $rc
