#!/bin/bash
# Stand-in for the amplifier's surroundings: runs CMD inside a network namespace of its own that
# holds the amplifier stand-in, so a scan reaches nothing but this machine (see README.md).
#  - a network namespace with lo up and a veth pair inside, one end holding 127.0.9.1/24;
#  - AmpSim on 127.0.9.1:9761 (serial side on 9762), given $AMPSIM_ARGS (e.g. --gsi);
#  - socat linking a pty as /dev/ttyS_COM1 to the serial side, with stubs/ptyshim.so preloaded;
#  - NI4882_STANDIN=127.0.9.1:9761 for the GPIB stand-in;
#  - CMD under xvfb-run -a when DISPLAY is unset.
# Everything it started is stopped by pid afterwards; it exits with CMD's exit code. Needs root.
# Usage: stubs/with-amplifier.sh CMD [ARGS...]
set -euo pipefail

if [ $# -eq 0 ]; then
    echo "usage: $0 CMD [ARGS...]" >&2
    exit 2
fi
if [ "$(id -u)" -ne 0 ]; then
    echo "$0: needs root (ip netns)" >&2
    exit 2
fi

STUBS="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
AMPSIM="$STUBS/AmpSim/bin/Debug/net48/AmpSim.exe"
SHIM="$STUBS/ptyshim.so"
ADDR=127.0.9.1
PORT=9761
TTY=/dev/ttyS_COM1
NS="ampsim$$"
VETH_A="vampa$$"
VETH_B="vampb$$"

if [ ! -f "$AMPSIM" ]; then
    echo "$0: $AMPSIM is missing: dotnet build $STUBS/AmpSim/AmpSim.csproj" >&2
    exit 2
fi

CMD_PID=""
AMP_PID=""
SOCAT_PID=""
HOLD_PID=""
NS_MADE=""

cleanup() {
    set +e
    if [ -n "$CMD_PID" ]; then
        kill -TERM -- "-$CMD_PID" 2>/dev/null
        wait "$CMD_PID" 2>/dev/null
    fi
    for pid in $HOLD_PID $SOCAT_PID $AMP_PID; do
        kill "$pid" 2>/dev/null
        wait "$pid" 2>/dev/null
    done
    if [ -L "$TTY" ] && [ -n "$SOCAT_PID" ]; then
        rm -f "$TTY"
    fi
    if [ -n "$NS_MADE" ]; then
        ip netns del "$NS" 2>/dev/null
    fi
}
trap cleanup EXIT
trap 'exit 130' INT
trap 'exit 143' TERM

# One run at a time, as the pty's name is the same for every run. The lock is held on fd 9,
# which the processes started below do not get, so it ends with this script.
exec 9>/run/lock/with-amplifier.lock
until flock -w 1 9; do :; done

if [ ! -f "$SHIM" ]; then
    gcc -shared -fPIC -o "$SHIM" "$STUBS/ptyshim.c" -ldl
fi
if [ -L "$TTY" ] && [ ! -e "$TTY" ]; then
    rm -f "$TTY"    # left by a run that was killed
fi
if [ -e "$TTY" ]; then
    echo "$0: $TTY exists already (a run that was killed?)" >&2
    exit 2
fi

in_ns() { ip netns exec "$NS" "$@"; }

# The namespace: lo, and a veth pair whose both ends live inside it, so the root namespace and
# eth0's network see nothing. Mono lists the end with 127.0.9.1/24 as Up, mask 255.255.255.0.
ip netns add "$NS"
NS_MADE=1
in_ns ip link set lo up
in_ns ip link add "$VETH_A" type veth peer name "$VETH_B"
in_ns ip addr add "$ADDR/24" dev "$VETH_B"
in_ns ip link set "$VETH_A" up
in_ns ip link set "$VETH_B" up

# shellcheck disable=SC2086
ip netns exec "$NS" mono "$AMPSIM" ${AMPSIM_ARGS:-} "$ADDR" "$PORT" 9>&- &
AMP_PID=$!
listening() {
    local l
    l="$(in_ns ss -Hltn)"
    [[ "$l" == *"$ADDR:$PORT "* && "$l" == *"$ADDR:$((PORT + 1)) "* ]]
}
for _ in $(seq 150); do
    listening && break
    kill -0 "$AMP_PID" 2>/dev/null || { echo "$0: AmpSim ended" >&2; exit 1; }
    sleep 0.1
done
listening || { echo "$0: AmpSim does not listen" >&2; exit 1; }

# The pty. A process holding its slave side open keeps socat's master from seeing a hang-up, so
# the link and its TCP connection stay up while the port is opened and closed again and again.
ip netns exec "$NS" socat "PTY,link=$TTY,raw,echo=0" "TCP:$ADDR:$((PORT + 1))" 9>&- &
SOCAT_PID=$!
for _ in $(seq 50); do
    [ -e "$TTY" ] && break
    kill -0 "$SOCAT_PID" 2>/dev/null || { echo "$0: socat ended" >&2; exit 1; }
    sleep 0.1
done
[ -e "$TTY" ] || { echo "$0: $TTY did not appear" >&2; exit 1; }
sleep infinity <"$TTY" 9>&- &
HOLD_PID=$!

RUN=(env NI4882_STANDIN="$ADDR:$PORT" LD_PRELOAD="$SHIM" MONO_IOMAP=all)
if [ -z "${DISPLAY:-}" ]; then
    RUN+=(xvfb-run -a)
fi
# CMD runs in a process group of its own, so that an interrupted run can stop all of it.
ip netns exec "$NS" setsid "${RUN[@]}" "$@" <&0 9>&- &
CMD_PID=$!
rc=0
wait "$CMD_PID" || rc=$?
exit "$rc"
