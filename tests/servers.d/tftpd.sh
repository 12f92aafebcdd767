# TFTP: tftpd-hpa's in.tftpd on 127.0.0.1:69, serving $STATE/tftp (network-component/readme.txt,
# more than one 512-byte block), uploads allowed.
# packages: tftpd-hpa
tftp_root="$STATE/tftp"
tftp_pid="$STATE/tftpd.pid"

start() {
  alive "$tftp_pid" && return 0
  mkdir -p "$tftp_root/network-component"
  chmod 777 "$tftp_root" "$tftp_root/network-component"
  for i in $(seq 1 30); do echo "Line $i of the readme that the TFTP tests download in blocks."; done \
    > "$tftp_root/network-component/readme.txt"
  chmod 644 "$tftp_root/network-component/readme.txt"
  in.tftpd --listen --address 127.0.0.1:69 --secure --create --user tftp --pidfile "$tftp_pid" "$tftp_root"
  for i in $(seq 1 50); do [ -s "$tftp_pid" ] && return 0; sleep 0.1; done
  echo "in.tftpd did not start" >&2; return 1
}

stop() {
  stop_pid "$tftp_pid"
}
