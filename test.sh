#!/usr/bin/env bash
# Builds every part and runs all tests under mono (Windows Forms tests need an X display: one Xvfb for the run).
# Each test class runs in a runner of its own, with a scratch HOME and registry: the add-in keeps static state,
# its settings and keys there. Arguments name classes to run (e.g. DraftingTests); none runs them all.
set -eo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build All.sln -c Debug -nologo -v q
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
classes=("$@")
[ ${#classes[@]} -gt 0 ] || mapfile -t classes < <(grep -rl "<Fact" tests --include=*.vb | xargs grep -h "^Public Class" | awk '{print $3}' | sort)
# Xvfb picks a free display and writes its number to fd 3 once it accepts connections.
dispfile=$(mktemp)
Xvfb -displayfd 3 -screen 0 1280x1024x24 -nolisten tcp 3>"$dispfile" >/dev/null 2>&1 &
xvfb=$!
trap 'kill $xvfb 2>/dev/null || true' EXIT
for _ in $(seq 300); do [ -s "$dispfile" ] && break; sleep 0.1; done
[ -s "$dispfile" ] || { echo "Xvfb did not start"; exit 1; }
export DISPLAY=":$(tr -d '\n' < "$dispfile")"
log=$(mktemp /tmp/xunit.XXXXXX)
: > "$log"
crashed=0
for c in "${classes[@]}"; do
    scratch=$(mktemp -d)
    # Output goes to a file, not a pipe: the phrase engine the add-in starts would hold a pipe open.
    HOME="$scratch" MONO_REGISTRY_PATH="$scratch/registry" timeout 900 mono "$runner" "out${BUILD_SLOT}/Tests.dll" \
        -parallel none -noshadow -verbose -class "Tests.$c" > "$log.1" 2>&1 || true
    cat "$log.1" | tee -a "$log" | grep -vE "^\s+at |^\s*$|\[STARTING\]" || true
    if ! grep -q "Total:" "$log.1"; then
        if grep -q "^  Finished:" "$log.1"; then
            # Every test reported its result, and then the runner died unloading the test AppDomain: Mono aborts
            # the domain's threads, and its timer thread, aborted while sorting its timers, raised an unhandled
            # exception. The reported results count.
            echo "Tests.$c: the runner died after its tests finished; their reported results count"
            echo "   Tests  Total: $(grep -c "\[FINISHED\]" "$log.1"), Errors: 0, Failed: $(grep -c "\[FAIL\]" "$log.1")" >> "$log"
        else
            echo "Tests.$c: the runner ended without a summary (counted as one failure)"
            crashed=$((crashed + 1))
        fi
    fi
    # End the engines the tests left running.
    pkill -f "out${BUILD_SLOT}/(runtime/)?server" || true
done
# The plain closing line: "N passed, N failed"; any failure fails the run.
awk -v crashed=$crashed '/Total:/{gsub(",","");for(i=1;i<=NF;i++){if($i=="Total:")t+=$(i+1);if($i=="Failed:")f+=$(i+1);if($i=="Errors:")e+=$(i+1)}} END{printf "%d passed, %d failed\n", t-f-e, f+e+crashed; exit (f+e+crashed > 0)}' "$log"
