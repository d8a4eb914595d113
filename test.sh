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
    # the first free display from :77 on
    for d in $(seq 77 99); do
      Xvfb :$d -screen 0 1280x1024x24 -nolisten tcp >/dev/null 2>&1 & xvfb=$!
      sleep 1
      if kill -0 $xvfb 2>/dev/null; then export DISPLAY=:$d; break; fi
    done
    trap "kill $xvfb 2>/dev/null || true" EXIT
  fi
  export MONO_IOMAP=all
  # the program keeps its database and settings under these: a new, empty place for each run
  export XDG_CONFIG_HOME=$(mktemp -d) XDG_DATA_HOME=$(mktemp -d)
  dotnet test CalviTo.slnx --no-build --no-restore -v q -nologo "$@"
' test "$@"
