#!/usr/bin/env bash
# Builds the solution and runs every test assembly under Mono (forms under xvfb-run).
# The last line is "N passed, N failed".
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
if ! dotnet build mProRemote.sln -nologo -v q -clp:ErrorsOnly; then echo "0 passed, 1 failed"; exit 1; fi
passed=0; failed=0
# Each run gets its own HOME with a Desktop, where Mono's file dialogs start (they keep their last
# folder in ~/.mono/mwf_config and do nothing in a folder that is missing), and its own TMPDIR, where
# the backup service's shared memory file lies.
home=$(mktemp -d); mkdir "$home/Desktop" "$home/tmp"
for t in tests/CSharpTests/bin/Debug/net48/CSharpTests.dll tests/VbTests/bin/Debug/net48/VbTests.dll; do
  [ -f "$t" ] || continue
  out=$(HOME="$home" TMPDIR="$home/tmp" xvfb-run -a mono "$runner" "$t" -noshadow 2>&1); echo "$out"
  sum=$(echo "$out" | grep -oE "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+" | tail -1)
  if [ -z "$sum" ]; then failed=$((failed + 1)); continue; fi
  read -r total errors fail skip <<<"$(echo "$sum" | grep -oE "[0-9]+" | tr '\n' ' ')"
  passed=$((passed + total - fail - skip)); failed=$((failed + fail + errors))
done
rm -rf "$home"
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
