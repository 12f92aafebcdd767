# Debian's dovecot POP3 server on 127.0.0.1:110 and :995 (TLS, own self-signed certificate),
# own config and base dir; user pop3user, password pop3pass, two messages in its Maildir.
# packages: dovecot-pop3d openssl
dir="$STATE/dovecot"

start() {
  alive "$dir/run/master.pid" && return 0
  mkdir -p "$dir/run" "$dir/state" "$dir/home/Maildir/new" "$dir/home/Maildir/cur" "$dir/home/Maildir/tmp"
  [ -f "$dir/cert.pem" ] || openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj /CN=localhost \
    -keyout "$dir/key.pem" -out "$dir/cert.pem" 2>/dev/null
  echo "pop3user:{PLAIN}pop3pass:65534:65534::$dir/home" > "$dir/passwd"
  rm -f "$dir"/home/Maildir/new/* "$dir"/home/Maildir/cur/*
  for n in 1 2; do
    printf 'Message-ID: <msg%s@mail.example>\r\nFrom: Alice Sender <alice@mail.example>\r\nTo: pop3user@mail.example\r\nSubject: Test message %s\r\nDate: Mon, 0%s Jan 2024 10:00:00 +0000\r\n\r\nBody %s\r\n' \
      $n $n $n $n > "$dir/home/Maildir/cur/100000000$n.M$n.test:2,"
  done
  chown -R 65534:65534 "$dir/home"
  cat > "$dir/dovecot.conf" <<CONF
protocols = pop3
listen = 127.0.0.1
base_dir = $dir/run
state_dir = $dir/state
log_path = $dir/dovecot.log
ssl = yes
ssl_cert = <$dir/cert.pem
ssl_key = <$dir/key.pem
disable_plaintext_auth = no
auth_mechanisms = plain
mail_location = maildir:~/Maildir
passdb {
  driver = passwd-file
  args = $dir/passwd
}
userdb {
  driver = passwd-file
  args = $dir/passwd
}
service pop3-login {
  inet_listener pop3 {
    address = 127.0.0.1
    port = 110
  }
  inet_listener pop3s {
    address = 127.0.0.1
    port = 995
    ssl = yes
  }
}
CONF
  dovecot -c "$dir/dovecot.conf" < /dev/null > /dev/null 2>> "$dir/dovecot.log"
  for i in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/110) 2>/dev/null && return 0; sleep 0.2; done
  return 1
}

stop() {
  stop_pid "$dir/run/master.pid"
}
