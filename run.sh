#!/usr/bin/env bash
# ./run.sh test  - builds src/, stubs/ and tests/ and runs the tests under Mono and Xvfb.
# ./run.sh start - builds and opens the stand-in Inventor window (stubs/InventorHost) with the add-in.
# The add-in keeps its settings in ApplicationData\eAssistant (HOME) and exchanges files through the
# temp folder (TEMP), so both point at folders of this run: .run/home and .run/temp.
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD
run=$root/.run
mkdir -p "$run/home" "$run/temp"
in_env() {
  env -u XDG_CONFIG_HOME MONO_IOMAP=all HOME="$run/home" TEMP="$run/temp" temp="$run/temp" TMP="$run/temp" tmp="$run/temp" "$@"
}
in_run() { in_env xvfb-run -a -s "-screen 0 1280x1024x24" "$@"; }
case "${1:-test}" in
  test)
    dotnet build tests/DALLETOR.Tests.vbproj -nologo -v q
    console=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
    cd tests/bin/Debug
    set +e
    in_run mono "$console" DALLETOR.Tests.dll -parallel none -noshadow 2>&1 | tee "$run/test.log"
    status=${PIPESTATUS[0]}
    set -e
    # The plain closing line: N passed, N failed.
    grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*' "$run/test.log" | tail -1 |
      awk -F'[:,] *' '{print "tests: " $2-$4-$6 " passed, " $4+$6 " failed"}'
    exit $status ;;
  start)
    dotnet build stubs/InventorHost/InventorHost.vbproj -nologo -v q
    cd stubs/InventorHost/bin/Debug
    # On the display that is set; under xvfb-run only where there is none.
    if [ -n "${DISPLAY:-}" ]; then in_env mono InventorHost.exe; else in_run mono InventorHost.exe; fi ;;
  *) echo "usage: $0 test|start" >&2; exit 2 ;;
esac
