#!/usr/bin/env bash
# Builds the solution and runs every test. The tests run inside a network namespace of their own
# (nothing leaves this machine; the program's player search broadcasts only there), under Mono with
# Xvfb as the display.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build CalviTo.slnx -v q -nologo
exec unshare -n bash -c '
  set -e
  ip link set lo up
  ip link add qsa type veth peer name qsb
  ip addr add 192.168.77.1/24 dev qsa
  ip addr add 192.168.77.2/24 dev qsb; ip addr add 192.168.77.3/24 dev qsb
  ip link set qsa up; ip link set qsb up
  if [ -z "${DISPLAY:-}" ]; then
    # Xvfb listens only on an abstract socket, which is private to this namespace, so :0 is free whatever
    # else runs; it writes the display number once it accepts clients
    dfile=$(mktemp)
    Xvfb :0 -nolock -nolisten tcp -nolisten unix -displayfd 3 -screen 0 1280x1024x24 3>"$dfile" >/dev/null 2>&1 & xvfb=$!
    trap "kill $xvfb 2>/dev/null || true" EXIT
    for i in $(seq 300); do [ -s "$dfile" ] && break; sleep 0.1; done
    export DISPLAY=:$(head -n1 "$dfile")
  fi
  export MONO_IOMAP=all
  # a native crash ends the test host at once (Mono would otherwise fork gdb, and can hang there)
  export MONO_DEBUG=no-gdb-backtrace
  # the program keeps its database, settings and temporary files under these: a new, empty place for each run
  export XDG_CONFIG_HOME=$(mktemp -d) XDG_DATA_HOME=$(mktemp -d) TMPDIR=$(mktemp -d)
  dotnet test CalviTo.slnx --no-build --no-restore -v q -nologo --logger "console;verbosity=minimal" "$@"
' test "$@"
