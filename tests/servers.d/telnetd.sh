# Debian's telnetd on 127.0.0.1:23, run by an inetd instance of its own (own config, kept in the
# foreground with its own pid file, so it leaves other inetd instances alone). The greeting is the
# login prompt (-h: no host banner before it).
# packages: inetutils-telnetd openbsd-inetd
dir="$STATE/telnetd"

running() { [ -s "$dir/inetd.pid" ] && kill -0 "$(cat "$dir/inetd.pid")" 2>/dev/null; }

start() {
  running && return 0
  mkdir -p "$dir"
  echo '127.0.0.1:telnet stream tcp nowait root /usr/sbin/telnetd telnetd -h' > "$dir/inetd.conf"
  setsid /usr/sbin/inetd -i "$dir/inetd.conf" > "$dir/inetd.log" 2>&1 < /dev/null &
  echo $! > "$dir/inetd.pid"
  for _ in $(seq 50); do
    running || return 1
    (: < /dev/tcp/127.0.0.1/23) 2>/dev/null && return 0
    sleep 0.1
  done
  return 1
}

stop() {
  running && kill "$(cat "$dir/inetd.pid")"
  rm -f "$dir/inetd.pid"
}
