#!/usr/bin/env bash
# Starts the program as a user would: builds it, then runs two stand-in players and the program under
# Mono inside a network namespace of its own, so its start-up player search finds the stand-ins and
# nothing leaves this machine. Uses Xvfb as the display when there is none.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build CalviTo.slnx -v q -nologo | grep -E "error|Error" || true
exec unshare -n bash -c '
  set -e
  ip link set lo up
  ip link add qsa type veth peer name qsb
  ip addr add 192.168.77.1/24 dev qsa
  ip addr add 192.168.77.2/24 dev qsb
  ip addr add 192.168.77.3/24 dev qsb
  ip link set qsa up; ip link set qsb up
  trap "kill 0" EXIT
  if [ -z "${DISPLAY:-}" ]; then
    # Xvfb listens only on an abstract socket, which is private to this namespace, so :0 is free whatever
    # else runs; it writes the display number once it accepts clients
    dfile=$(mktemp)
    Xvfb :0 -nolock -nolisten tcp -nolisten unix -displayfd 3 -screen 0 1280x1024x24 3>"$dfile" >/dev/null 2>&1 &
    for i in $(seq 300); do [ -s "$dfile" ] && break; sleep 0.1; done
    export DISPLAY=:$(head -n1 "$dfile")
  fi
  export MONO_IOMAP=all
  player=stubs/Player/bin/Debug/net48/StubPlayer.exe
  mono $player --ip=192.168.77.2 --serial=00A0B0C0D002 --name=Lobby &
  mono $player --ip=192.168.77.3 --serial=00A0B0C0D003 --name=Cafe &
  mono 003_CalviTo/src/bin/Debug/net48/CalviTo.exe
'
