#!/usr/bin/env bash
# Builds and runs all tests under Xvfb, with a pseudo-terminal pair for the serial line.
cd "$(dirname "$0")/.." || exit 1
source stubs/ptypair.sh
trap 'kill $SOCAT_PID; rm -rf "$PTY_DIR"' EXIT
export PTY_A PTY_B
LD_PRELOAD=$PTY_LIB timeout 900 xvfb-run -a dotnet test tests/WindowsApplication1.Tests.vbproj "$@"
