# Debian's telnetd on 127.0.0.1:23, run by an inetd instance of its own (own config, kept in the
# foreground with its own pid file, so it leaves other inetd instances alone). The greeting is the
# login prompt (-h: no host banner before it).
# packages: inetutils-telnetd openbsd-inetd
dir="$STATE/telnetd"

start() {
  inetd_start "$dir" 23 '127.0.0.1:telnet stream tcp nowait root /usr/sbin/telnetd telnetd -h'
}

stop() {
  stop_pid "$dir/inetd.pid"
}
