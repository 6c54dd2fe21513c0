#!/usr/bin/env bash
# Builds everything and runs all tests under Mono; the last line is "N passed, N failed".
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
if [ -z "${DISPLAY:-}" ]; then
    Xvfb :99 -screen 0 1280x1024x24 -nolisten tcp >/dev/null 2>&1 &
    export DISPLAY=:99
    sleep 1
fi

dotnet build SlideShowManager.slnx -c Release -nologo || { echo "0 passed, 1 failed"; exit 1; }

passed=0
failed=0
for tests in obsanor.STPadLibNet/tests/bin/Release/net48/obsanor.STPadLibNet.Tests.dll \
             SlideShowManagerRootNamespace/tests/bin/Release/net48/SlideShowManagerRootNamespace.Tests.dll; do
    [ -f "$tests" ] || { echo "$tests is missing"; failed=$((failed + 1)); continue; }
    folder=$(dirname "$tests")
    rm -f "$folder/results.xml"
    # the runner starts from the tests' folder, which the programs under test take as their own
    (cd "$folder" && mono ./xunit.console.exe "$(basename "$tests")" -noappdomain -parallel none -xml results.xml)
    if [ -f "$folder/results.xml" ]; then
        assembly=$(grep -o '<assembly [^>]*>' "$folder/results.xml" | head -n 1)
        count() { echo "$assembly" | sed -n "s/.* $1=\"\([0-9]*\)\".*/\1/p"; }
        passed=$((passed + $(count passed)))
        failed=$((failed + $(count failed) + $(count errors)))
    else
        echo "$tests: the runner ended without results"
        failed=$((failed + 1))
    fi
done

echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
