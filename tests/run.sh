#!/bin/bash
# Builds everything in build.proj, then runs every self-running NUnit test exe under Mono inside Xvfb and closes with
# one summed line 'N passed, N failed, N skipped'. Exit 1 if the build or any test fails.
# Usage: bash tests/run.sh [name part]   (the name part filters the tests)
set -uo pipefail
cd "$(dirname "$0")/.."
dotnet build build.proj -m -nologo -v q -clp:ErrorsOnly || { echo "BUILD FAILED"; exit 1; }
export MONO_IOMAP=all
# Mono keeps the Windows registry in files: the tests get an empty one of their own (a machine without Revit)
export MONO_REGISTRY_PATH=$(mktemp -d)
trap 'rm -rf "$MONO_REGISTRY_PATH"' EXIT
P=0; F=0; S=0; rc=0
for exe in tests/VbTests/bin/Debug/net48/VbTests.exe tests/CsTests/bin/Debug/net48/CsTests.exe; do
  out=$(cd "$(dirname "$exe")" && xvfb-run -a -s "-screen 0 1280x1024x24" mono "$(basename "$exe")" "$@" 2>&1); r=$?
  echo "$out"
  last=$(echo "$out" | grep -E '^[0-9]+ passed, [0-9]+ failed' | tail -1)
  if [ -z "$last" ]; then echo "NO SUMMARY from $exe (exit $r)"; F=$((F+1)); rc=1; continue; fi
  p=$(echo "$last" | sed -E 's/^([0-9]+) passed.*/\1/'); f=$(echo "$last" | sed -E 's/.* ([0-9]+) failed.*/\1/')
  s=$(echo "$last" | sed -nE 's/.* ([0-9]+) skipped.*/\1/p'); P=$((P+p)); F=$((F+f)); S=$((S+${s:-0}))
  [ $r -ne 0 ] && rc=1
done
echo "$P passed, $F failed, $S skipped"
[ $F -eq 0 ] && [ $rc -eq 0 ]
