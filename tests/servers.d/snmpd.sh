# Debian's snmpd on 127.0.0.1:161: community public reads the system and interfaces groups,
# community private may also write sysContact.0 (so sysContact is not set here).
# packages: snmpd
SNMPD_DIR="$STATE/snmpd"
start() {
  alive "$SNMPD_DIR/pid" && return 0
  mkdir -p "$SNMPD_DIR"
  cat > "$SNMPD_DIR/snmpd.conf" <<CONF
agentAddress udp:127.0.0.1:161
sysLocation loopback test agent
com2sec readers 127.0.0.1 public
com2sec writers 127.0.0.1 private
group ro v1 readers
group ro v2c readers
group rw v1 writers
group rw v2c writers
view agent included .1.3.6.1.2.1.1
view agent included .1.3.6.1.2.1.2
view contact included .1.3.6.1.2.1.1.4
access ro "" any noauth exact agent none none
access rw "" any noauth exact agent contact none
CONF
  SNMP_PERSISTENT_DIR="$SNMPD_DIR" MIBS= snmpd -C -c "$SNMPD_DIR/snmpd.conf" -p "$SNMPD_DIR/pid" -Lf "$SNMPD_DIR/log" -M /dev/null || return 1
  for i in $(seq 50); do [ -s "$SNMPD_DIR/pid" ] && ss -uln | grep -q '127.0.0.1:161 ' && return 0; sleep 0.2; done
  return 1
}
stop() {
  stop_pid "$SNMPD_DIR/pid"
}
