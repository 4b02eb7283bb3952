#!/usr/bin/env bash
# Builds everything and runs all the tests under Mono and Xvfb; ends with "N passed, N failed".
# Needs the packages and the PDF printer that .ci/run sets up.
set -u
cd "$(dirname "$0")/.."
dotnet build BraraVo.sln -nologo -v q || { echo "0 passed, 1 failed"; exit 1; }
runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472)/xunit.console.exe
export MONO_IOMAP=all
passed=0 failed=0
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
    dir=$(dirname "$dll")
    (cd "$dir" && timeout 900 xvfb-run -a -s "-screen 0 1024x768x24" mono "$runner" "$(basename "$dll")" -parallel none -noshadow -xml results.xml)
    if [ -f "$dir/results.xml" ]; then
        read -r t f e < <(python3 -c "import xml.etree.ElementTree as X,sys;a=X.parse(sys.argv[1]).getroot().findall('assembly');print(sum(int(x.get('total'))-int(x.get('skipped')) for x in a),sum(int(x.get('failed')) for x in a),sum(int(x.get('errors')) for x in a))" "$dir/results.xml")
        passed=$((passed + t - f)); failed=$((failed + f + e))
        rm -f "$dir/results.xml"
    else
        failed=$((failed + 1))
    fi
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
