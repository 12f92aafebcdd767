#!/usr/bin/env bash
# Starts and stops the Debian servers that the tests use, all on loopback.
#   bash tests/servers.sh start [NAME...]   start the named servers (all when none is named)
#   bash tests/servers.sh stop [NAME...]    stop them
#   bash tests/servers.sh hosts NAME...     map demo host names to 127.0.0.1 in /etc/hosts
#   bash tests/servers.sh packages          list the Debian packages that the servers need
# Each server is one file tests/servers.d/NAME.sh; it defines start and stop functions and
# names its packages in a line "# packages: ...".
set -eu
here="$(cd "$(dirname "$0")" && pwd)"
export ROOT="$(dirname "$here")" STATE=/tmp/axnetwork-servers
mkdir -p "$STATE"

map_hosts() {
  for name in "$@"; do
    grep -qE "^127\.0\.0\.1[[:space:]](.*[[:space:]])?$name([[:space:]]|$)" /etc/hosts || echo "127.0.0.1 $name" >> /etc/hosts
  done
}

# Shared by the files of servers.d: whether the process of a pid file runs; stop it and wait
# until it has gone; an inetd instance of its own in DIR for one config LINE, ready when PORT answers.
alive() { [ -s "$1" ] && kill -0 "$(cat "$1")" 2>/dev/null; }

stop_pid() {
  local pid; pid="$(cat "$1" 2>/dev/null)" || return 0
  kill "$pid" 2>/dev/null; for _ in $(seq 25); do kill -0 "$pid" 2>/dev/null || break; sleep 0.2; done
  rm -f "$1"
}

inetd_start() {
  local dir="$1" port="$2"
  alive "$dir/inetd.pid" && return 0
  mkdir -p "$dir"
  echo "$3" > "$dir/inetd.conf"
  setsid /usr/sbin/inetd -i "$dir/inetd.conf" > "$dir/inetd.log" 2>&1 < /dev/null &
  echo $! > "$dir/inetd.pid"
  for _ in $(seq 50); do
    alive "$dir/inetd.pid" || return 1
    (: < /dev/tcp/127.0.0.1/$port) 2>/dev/null && return 0
    sleep 0.1
  done
  return 1
}

names() {
  if [ $# -gt 0 ]; then echo "$@"; else for f in "$here"/servers.d/*.sh; do basename "$f" .sh; done; fi
}

cmd="${1:-}"; shift || true
case "$cmd" in
  start|stop)
    for name in $(names "$@"); do
      ( source "$here/servers.d/$name.sh"; "$cmd" ) || { echo "servers.sh: $cmd $name failed" >&2; exit 1; }
    done ;;
  hosts) map_hosts "$@" ;;
  packages) sed -n 's/^# packages: //p' "$here"/servers.d/*.sh | tr ' ' '\n' | sort -u | tr '\n' ' ' ;;
  *) sed -n '2,9p' "$0"; exit 2 ;;
esac
