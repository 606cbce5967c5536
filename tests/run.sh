#!/usr/bin/env bash
# Builds and runs all tests under Xvfb, with a pseudo-terminal pair for the serial line.
cd "$(dirname "$0")/.." || exit 1
source stubs/ptypair.sh
trap 'kill $SOCAT_PID; rm -rf "$PTY_DIR"' EXIT
export PTY_A PTY_B
run() {
    timeout 900 xvfb-run -a env LD_PRELOAD="$PTY_LIB" dotnet test tests/WindowsApplication1.Tests.vbproj "$@" 2>&1 | tee "$PTY_DIR/log"
    return "${PIPESTATUS[0]}"
}
# Under LD_PRELOAD, Mono's X11 start-up now and then fails to open the display
# (about one run in twenty here); only such a run is tried once more.
run "$@" || { grep -q "Could not open display" "$PTY_DIR/log" && run "$@"; }
