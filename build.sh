#!/usr/bin/env bash
# Builds every part (net48, served reference assemblies) and runs every test under Mono.
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
dotnet build TelleVioDesktop.slnx -nologo -v q -clp:ErrorsOnly || exit 1
mkdir -p stubs/WindowsTools/shell32/bin
gcc -shared -fPIC -o stubs/WindowsTools/shell32/bin/libshell32.so stubs/WindowsTools/shell32/shell32.c || exit 1
# the tests' registry (HKLM), home and application data live in scratch folders
export MONO_REGISTRY_PATH=$(mktemp -d) HOME=$(mktemp -d) XDG_DATA_HOME=$(mktemp -d)
runner="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
tests=$(for dir in tests/*/; do name=$(basename "$dir"); echo "$dir""bin/Debug/$name.dll"; done)
if [ -z "${DISPLAY:-}" ]; then run=(xvfb-run -a -s "-screen 0 1280x1024x24"); else run=(); fi
# one runner a test assembly: each serves the catalogue stand-in on its own
status=0
: > /tmp/xunit.out
for test in $tests; do
    "${run[@]}" mono "$runner" "$test" -noshadow -parallel none | tee -a /tmp/xunit.out
    [ "${PIPESTATUS[0]}" -eq 0 ] || status=1
done
total=$(grep -oE 'Total: +[0-9]+' /tmp/xunit.out | awk '{s+=$2} END {print s+0}')
failed=$(grep -oE '(Errors|Failed): +[0-9]+' /tmp/xunit.out | awk '{s+=$2} END {print s+0}')
echo "tests: $((total - failed)) passed, $failed failed"
[ "$status" -eq 0 ] && [ "$total" -gt 0 ] && [ "$failed" -eq 0 ]
