# NTP: chronyd on 127.0.0.1:123 serving its local clock ("local stratum"); -x leaves this
# machine's clock alone. Maps ntp.example to 127.0.0.1.
# packages: chrony
chrony_dir="$STATE/chrony"
chrony_pid="$chrony_dir/chronyd.pid"

start() {
  map_hosts ntp.example
  alive "$chrony_pid" && return 0
  mkdir -p "$chrony_dir"
  cat > "$chrony_dir/chrony.conf" <<CONF
local stratum 8
allow 127.0.0.1
bindaddress 127.0.0.1
port 123
cmdport 0
pidfile $chrony_pid
CONF
  chronyd -x -f "$chrony_dir/chrony.conf" -l "$chrony_dir/chronyd.log"
  for i in $(seq 1 50); do [ -s "$chrony_pid" ] && return 0; sleep 0.1; done
  echo "chronyd did not start" >&2; return 1
}

stop() {
  stop_pid "$chrony_pid"
}
