# Debian's in.rshd on 127.0.0.1:514, run by an inetd instance of its own (own config, kept in the
# foreground with its own pid file, so it leaves other inetd instances alone). The test user
# rshuser lets rshuser from this machine in by its .rhosts; any other user is refused.
# packages: rsh-server openbsd-inetd
dir="$STATE/rshd"

start() {
  alive "$dir/inetd.pid" && return 0
  mkdir -p "$dir/home"
  id rshuser >/dev/null 2>&1 || useradd -M -d "$dir/home" -s /bin/sh rshuser
  printf 'localhost rshuser\n127.0.0.1 rshuser\n' > "$dir/home/.rhosts"
  chown -R rshuser: "$dir/home" && chmod 700 "$dir/home" && chmod 600 "$dir/home/.rhosts"
  inetd_start "$dir" 514 '127.0.0.1:shell stream tcp nowait root /usr/sbin/in.rshd in.rshd'
}

stop() {
  stop_pid "$dir/inetd.pid"
}
