# Debian's freeradius on 127.0.0.1:1812 with its own small config: client 127.0.0.1 with the
# demo secret, users demo (the demo program's password), alice (alice-pass)
# and carol (a password of more than two 16-byte blocks).
# packages: freeradius
dir="$STATE/freeradius"

start() {
  alive "$dir/radiusd.pid" && return 0
  mkdir -p "$dir"
  cat > "$dir/users" <<'USERS'
demo Cleartext-Password := "<DEMO_PASSWORD>"
alice Cleartext-Password := "alice-pass"
carol Cleartext-Password := "a password of more than two blocks"
USERS
  cat > "$dir/radiusd.conf" <<CONF
prefix = /usr
localstatedir = /var
libdir = /usr/lib/freeradius
raddbdir = $dir
confdir = $dir
logdir = $dir
run_dir = $dir
pidfile = $dir/radiusd.pid
log {
  destination = files
  file = $dir/radius.log
}
client localhost {
  ipaddr = 127.0.0.1
  secret = "<RADIUS_SECRET>"
}
modules {
  pap {
  }
  files {
    filename = $dir/users
  }
}
server default {
  listen {
    type = auth
    ipaddr = 127.0.0.1
    port = 1812
  }
  authorize {
    files
    pap
  }
  authenticate {
    Auth-Type PAP {
      pap
    }
  }
}
CONF
  freeradius -d "$dir" -n radiusd < /dev/null >> "$dir/radius.log" 2>&1 || return 1
  for i in $(seq 50); do [ -s "$dir/radiusd.pid" ] && return 0; sleep 0.2; done
  return 1
}

stop() {
  stop_pid "$dir/radiusd.pid"
}
