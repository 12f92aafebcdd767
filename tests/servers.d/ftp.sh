# Debian's pyftpdlib FTP server on 127.0.0.1:21: account ftpuser, password ftppass, home
# $STATE/ftp/root with the writable folder upload.
# packages: python3-pyftpdlib
dir="$STATE/ftp"

start() {
  alive "$dir/pid" && return 0
  mkdir -p "$dir/root/upload"
  setsid /usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 21 -u ftpuser -P ftppass -w -d "$dir/root" \
    > "$dir/log" 2>&1 < /dev/null &
  echo $! > "$dir/pid"
  for i in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/21) 2>/dev/null && return 0; sleep 0.2; done
  return 1
}

stop() {
  stop_pid "$dir/pid"
}
