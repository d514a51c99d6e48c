#!/usr/bin/env bash
# Builds every part and runs the tests under Mono, with Xvfb for the forms and Azurite for Azure storage.
# Needs: dotnet, mono, xvfb (Debian: mono-complete xvfb) and azurite (npm); .ci/run installs them.
#   ./build.sh            build all, run the tests
#   ./build.sh publisher  build and start the help-topics publisher (002)
#   ./build.sh velvatix [COMMAND]  build and start the velvatix program (001), optionally with a typed command
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
AZURITE_DIR=${AZURITE_DIR:-$HOME/.cache/velvatix/azurite}

projects=(
  003_velvatixUI/src/velvatixUI.vbproj
  001_velvatix/src/velvatix.vbproj
  002_velvatixUI/src/velvatixUI.vbproj
  tests/velvatix.Publisher.Tests/velvatix.Publisher.Tests.vbproj
  tests/velvatix.Tests/velvatix.Tests.vbproj
)
[ "${1:-}" = publisher ] && projects=(002_velvatixUI/src/velvatixUI.vbproj)
[ "${1:-}" = velvatix ] && projects=(001_velvatix/src/velvatix.vbproj)
for p in "${projects[@]}"; do
  dotnet build -nologo -v quiet -clp:ErrorsOnly "$p"
done

pids=()
cleanup() {
  for pid in "${pids[@]}"; do kill "$pid" 2>/dev/null || true; done
  for pid in "${pids[@]}"; do
    for _ in $(seq 20); do kill -0 "$pid" 2>/dev/null || break; sleep 0.5; done
    kill -9 "$pid" 2>/dev/null || true
  done
}
trap cleanup EXIT

# Azurite on 127.0.0.1, ports BASE (blob), BASE+1 (queue), BASE+2 (table), keeping its data in DIR, unless one
# already listens there.
start_azurite() {
  if ! (echo > /dev/tcp/127.0.0.1/$1) 2>/dev/null; then
    "$AZURITE_DIR/node_modules/.bin/azurite" --silent --location "$2" --blobHost 127.0.0.1 --queueHost 127.0.0.1 \
      --tableHost 127.0.0.1 --blobPort "$1" --queuePort $(($1 + 1)) --tablePort $(($1 + 2)) &
    pids+=($!)
    for _ in $(seq 60); do (echo > /dev/tcp/127.0.0.1/$1) 2>/dev/null && break; sleep 0.5; done
  fi
}
# The programs use the emulator's usual ports and keep its data; the tests use ports of their own (10100) and a
# fresh folder, so they never touch the programs' data.
if [ -n "${1:-}" ]; then start_azurite 10000 "$HOME/.cache/velvatix/azurite-data"; else start_azurite 10100 "$(mktemp -d)"; fi
# A screen for the forms, unless one is given.
if [ -z "${DISPLAY:-}" ]; then
  n=97; while [ -e /tmp/.X$n-lock ]; do n=$((n + 1)); done
  export DISPLAY=:$n
  Xvfb "$DISPLAY" -screen 0 1280x900x24 -nolisten tcp &
  pids+=($!)
  for _ in $(seq 50); do [ -S /tmp/.X11-unix/X$n ] && break; sleep 0.2; done
fi

if [ "${1:-}" = publisher ]; then
  mono 002_velvatixUI/src/bin/Debug/net48/velvatixUI.exe
  exit
fi
if [ "${1:-}" = velvatix ]; then
  shift
  mono 001_velvatix/src/bin/Debug/net48/velvatix.exe "$@"
  exit
fi

runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
# The tests run in a home of their own, so Mono's file dialogs start from no remembered folder (one that is gone
# makes them stop on a message box) and per-user files of earlier runs don't count.
export HOME=$(mktemp -d)
mkdir -p "$HOME/Desktop"
status=0
passed=0; failed=0
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
  xml=$(mktemp)
  rc=0
  # Mono itself now and then stops at start with a native crash (and waits in its crash dumper): a run that wrote no
  # results is run once more.
  for attempt in 1 2; do
    rc=0; timeout 600 mono "$runner" "$dll" -noshadow -parallel none -xml "$xml" || rc=$?
    grep -q '<assembly ' "$xml" && break
  done
  [ "$rc" = 0 ] || status=1
  counts=$(grep -o '<assembly [^>]*' "$xml" | sed -n 's/.* passed="\([0-9]*\)".* failed="\([0-9]*\)".*/\1 \2/p' | head -1)
  read -r p f <<< "${counts:-0 1}"
  passed=$((passed + p)); failed=$((failed + f))
done
echo "$passed passed, $failed failed"
exit $status
