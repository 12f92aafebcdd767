# Debian's OpenSSH sshd on 127.0.0.1:2222 with its own configuration, host key and pid file. The
# test user sshuser logs in with the password sshpass or with the key pair $STATE/sshd/id_ed25519.
# packages: openssh-server openssh-sftp-server
dir="$STATE/sshd"

start() {
  alive "$dir/sshd.pid" && return 0
  mkdir -p "$dir/home/.ssh" /run/sshd
  [ -f "$dir/host_key" ] || ssh-keygen -q -t ed25519 -N '' -f "$dir/host_key"
  [ -f "$dir/id_ed25519" ] || ssh-keygen -q -t ed25519 -N '' -f "$dir/id_ed25519"
  id sshuser >/dev/null 2>&1 || useradd -M -d "$dir/home" -s /bin/sh sshuser
  echo 'sshuser:sshpass' | chpasswd
  cp "$dir/id_ed25519.pub" "$dir/home/.ssh/authorized_keys"
  chown -R sshuser: "$dir/home" && chmod 700 "$dir/home" "$dir/home/.ssh"
  cat > "$dir/sshd_config" <<CONF
ListenAddress 127.0.0.1:2222
HostKey $dir/host_key
PidFile $dir/sshd.pid
UsePAM no
PasswordAuthentication yes
KbdInteractiveAuthentication no
AllowUsers sshuser
Subsystem sftp /usr/lib/openssh/sftp-server
CONF
  /usr/sbin/sshd -f "$dir/sshd_config" -E "$dir/sshd.log" || return 1
  for _ in $(seq 50); do
    alive "$dir/sshd.pid" && (: < /dev/tcp/127.0.0.1/2222) 2>/dev/null && return 0
    sleep 0.1
  done
  return 1
}

stop() {
  stop_pid "$dir/sshd.pid"
}
