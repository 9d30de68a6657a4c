#!/usr/bin/env bash
# Builds the whole solution and the serial shim, then runs every test assembly inside the
# amplifier stand-in's network namespace (stubs/with-amplifier.sh). Last line: N passed, N failed.
set -u
cd "$(dirname "$0")"
dotnet build Amplifier.sln -nologo -v q -clp:ErrorsOnly || exit 1
gcc -shared -fPIC -o stubs/ptyshim.so stubs/ptyshim.c -ldl || exit 1
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
passed=0
failed=0
for t in Sydelin.Tests App.Tests AmplifierControl.Tests; do
    dll="$PWD/tests/$t/bin/Debug/net48/$t.dll"
    [ -f "$dll" ] || continue
    log=$(mktemp)
    stubs/with-amplifier.sh mono "$runner" "$dll" -parallel none -noappdomain 2>&1 | tee "$log" | grep -vE "^[A-Za-z]*:(TCP|GPIB|RS422|USB|TCP-CONN):|Lock:"
    summary=$(grep -E "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+" "$log" | tail -n 1)
    rm -f "$log"
    if [ -z "$summary" ]; then
        echo "$t: no test summary"
        failed=$((failed + 1))
        continue
    fi
    read -r total errors fails skipped <<<"$(echo "$summary" | sed -E 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3 \4/')"
    passed=$((passed + total - errors - fails - skipped))
    failed=$((failed + errors + fails))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
