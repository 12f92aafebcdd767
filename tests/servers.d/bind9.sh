# Debian's bind9 (named) on 127.0.0.1:53, with its own config, pid file and zones under $STATE/bind9:
# sample.example (SOA, NS, MX, A, AAAA, the alias www) and 0.0.127.in-addr.arpa (a PTR).
# The machine's resolver is left alone: nothing points at this server but the tests' input.
# packages: bind9 bind9-dnsutils
dir="$STATE/bind9"

start() {
  alive "$dir/named.pid" && return 0
  mkdir -p "$dir"
  cat > "$dir/named.conf" <<CONF
options {
  directory "$dir";
  pid-file "$dir/named.pid";
  session-keyfile "$dir/session.key";
  listen-on port 53 { 127.0.0.1; };
  listen-on-v6 { none; };
  recursion no;
};
controls { };
zone "sample.example" { type primary; file "$dir/sample.example.zone"; };
zone "0.0.127.in-addr.arpa" { type primary; file "$dir/0.0.127.zone"; };
CONF
  cat > "$dir/sample.example.zone" <<'ZONE'
$TTL 3600
@     IN SOA  ns1.sample.example. hostmaster.sample.example. 2024061501 7200 900 1209600 300
      IN NS   ns1.sample.example.
      IN MX   10 mail.sample.example.
      IN A    127.0.0.10
      IN AAAA 2001:db8::10
ns1   IN A    127.0.0.1
mail  IN A    127.0.0.11
www   IN CNAME sample.example.
ZONE
  cat > "$dir/0.0.127.zone" <<'ZONE'
$TTL 3600
@     IN SOA  ns1.sample.example. hostmaster.sample.example. 2024061501 7200 900 1209600 300
      IN NS   ns1.sample.example.
10    IN PTR  sample.example.
ZONE
  named -c "$dir/named.conf"
  for _ in $(seq 50); do
    [ -f "$dir/named.pid" ] && dig +short +time=1 +tries=1 @127.0.0.1 sample.example SOA | grep -q . && return 0
    sleep 0.2
  done
  echo "bind9: named did not answer on 127.0.0.1:53" >&2; return 1
}

stop() {
  stop_pid "$dir/named.pid"
}
