#!/usr/bin/env bash
# Starts the program with the Modbus slave stand-in on the other end of a
# pseudo-terminal pair. Arguments, if any, go to the slave (its station number).
cd "$(dirname "$0")" || exit 1
dotnet build -v q -clp:ErrorsOnly src/WindowsApplication1.vbproj || exit 1
dotnet build -v q -clp:ErrorsOnly stubs/ModbusSlave/ModbusSlave.vbproj || exit 1
source stubs/ptypair.sh
LD_PRELOAD=$PTY_LIB mono stubs/ModbusSlave/bin/Debug/net48/ModbusSlave.exe "$PTY_B" "$@" &
SLAVE_PID=$!
trap 'kill $SLAVE_PID $SOCAT_PID; rm -rf "$PTY_DIR"' EXIT
echo "Type this path into the Port field and press Open: $PTY_A"
LD_PRELOAD=$PTY_LIB mono src/bin/Debug/net48/WindowsApplication1.exe
