#!/bin/bash
# Builds everything in build.proj, then runs the self-running NUnit test exes under Mono inside Xvfb and closes with
# one summed line 'N passed, N failed, N skipped'. Exit 1 if the build or any test fails.
# Each test class runs in a Mono process of its own (state and windows of one class can't reach the next). Mono's
# WinForms on X11 now and then hangs or crashes inside its own window code; a class whose process times out or
# crashes is run once more, and fails if that happens again. So is one whose process, now and then, finds no display at
# its first window.
# Usage: bash tests/run.sh [name part]   (only the test classes whose name holds that part)
set -uo pipefail
cd "$(dirname "$0")/.."
dotnet build build.proj -m -nologo -v q -clp:ErrorsOnly || { echo "BUILD FAILED"; exit 1; }
export MONO_IOMAP=all
# Mono keeps the Windows registry in files: the tests get an empty one of their own (a machine without Revit)
export MONO_REGISTRY_PATH=$(mktemp -d)
trap 'rm -rf "$MONO_REGISTRY_PATH"' EXIT
# Mono's file dialogs (the reports' save dialogs) start in the user's Desktop folder and fail where it is absent
mkdir -p "$HOME/Desktop"
P=0; F=0; S=0
run_class() {  # exe dir, exe, class: prints the output, leaves the exit code in $r and the output in $out
  local log; log=$(mktemp)
  (cd "$1" && timeout 600 xvfb-run -a -s "-screen 0 1280x1024x24" mono "$2" "$3") > "$log" 2>&1
  r=$?; out=$(cat "$log"); rm -f "$log"
}
for exe in tests/VbTests/bin/Debug/net48/VbTests.exe tests/CsTests/bin/Debug/net48/CsTests.exe; do
  dir=$(dirname "$exe"); name=$(basename "$exe")
  for class in $(cd "$dir" && xvfb-run -a mono "$name" --fixtures | grep -i -- "${1:-.}"); do
    run_class "$dir" "$name" "$class"
    last=$(echo "$out" | grep -E '^[0-9]+ passed, [0-9]+ failed' | tail -1)
    if [ -z "$last" ] || echo "$out" | grep -q "Could not open display"; then
      echo "$out" | tail -20; echo "RETRY $class (exit $r: Mono hung or crashed, or the display was gone)"
      run_class "$dir" "$name" "$class"
      last=$(echo "$out" | grep -E '^[0-9]+ passed, [0-9]+ failed' | tail -1)
    fi
    echo "$out" | grep -vE '^[0-9]+ passed, [0-9]+ failed'
    if [ -z "$last" ]; then echo "$out" | tail -20; echo "NO SUMMARY from $class (exit $r)"; F=$((F+1)); continue; fi
    p=$(echo "$last" | sed -E 's/^([0-9]+) passed.*/\1/'); f=$(echo "$last" | sed -E 's/.* ([0-9]+) failed.*/\1/')
    s=$(echo "$last" | sed -nE 's/.* ([0-9]+) skipped.*/\1/p'); P=$((P+p)); F=$((F+f)); S=$((S+${s:-0}))
    [ "$r" -ne 0 ] && [ "$f" -eq 0 ] && { echo "EXIT $r from $class"; F=$((F+1)); }
  done
done
echo "$P passed, $F failed, $S skipped"
[ $F -eq 0 ]
