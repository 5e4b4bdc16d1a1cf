#!/bin/bash
# Builds IxriVia, lays out tests/run with build.sh, and runs the tests under Xvfb with the
# stand-ins loaded as start.sh loads them. Each test runs in a test host of its own: Mono's
# Windows Forms did not survive a second test's screens in the same process.
set -e
cd "$(dirname "$0")"
./build.sh tests/run
RUN="$(pwd)/tests/run"
rm -rf "$RUN/app-pristine"
dotnet build -nologo -v q tests/IxriVia.Tests.vbproj
passed=0; failed=0
for name in $(grep -h -A1 '<Fact>' tests/*.vb | sed -n 's/.*Public Sub \([A-Za-z_0-9]*\).*/\1/p'); do
    if DOTNET_CLI_UI_LANGUAGE=en xvfb-run -a -s "-screen 0 1024x768x24" dotnet test tests/IxriVia.Tests.vbproj --no-build \
        --filter "FullyQualifiedName~.$name" -e IXRIVIA_RUN="$RUN" -e LD_PRELOAD="$RUN/lib/libwinpath.so" \
        -e MONO_IOMAP=all -e LOCPATH="$RUN/lib" -e LANG=ja_JP.SJIS "$@"; then
        passed=$((passed + 1))
    else
        failed=$((failed + 1)); echo "FAILED: $name"
    fi
done
echo "$passed passed, $failed failed"
[ "$failed" = 0 ]
