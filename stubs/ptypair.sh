# Stand-in for a serial cable, sourced by start.sh and tests/run.sh: builds the
# LD_PRELOAD library ptyserial.so and links two pseudo-terminals with socat, so
# that what is written to $PTY_A is read at $PTY_B and back. Sets PTY_DIR,
# PTY_A, PTY_B, PTY_LIB and SOCAT_PID.
PTY_DIR=$(mktemp -d)
PTY_A=$PTY_DIR/A
PTY_B=$PTY_DIR/B
PTY_LIB=$PTY_DIR/ptyserial.so
gcc -shared -fPIC -o "$PTY_LIB" "$(dirname "${BASH_SOURCE[0]}")/ptyserial.c" -ldl || exit 1
socat pty,raw,echo=0,link="$PTY_A" pty,raw,echo=0,link="$PTY_B" &
SOCAT_PID=$!
for i in $(seq 50); do [ -e "$PTY_A" ] && [ -e "$PTY_B" ] && break; sleep 0.1; done
