# Debian's snmptrapd on 127.0.0.1:162: logs the traps of community traptest, with numeric
# OIDs, to $STATE/snmptrapd/traps.log for the tests to read.
# packages: snmptrapd
TRAPD_DIR="$STATE/snmptrapd"
start() {
  alive "$TRAPD_DIR/pid" && return 0
  mkdir -p "$TRAPD_DIR"
  printf 'snmpTrapdAddr udp:127.0.0.1:162\nauthCommunity log traptest\n' > "$TRAPD_DIR/snmptrapd.conf"
  SNMP_PERSISTENT_DIR="$TRAPD_DIR" MIBS= snmptrapd -C -c "$TRAPD_DIR/snmptrapd.conf" -p "$TRAPD_DIR/pid" \
    -M /dev/null -On -Lf "$TRAPD_DIR/traps.log" || return 1
  for i in $(seq 50); do [ -s "$TRAPD_DIR/pid" ] && ss -uln | grep -q '127.0.0.1:162 ' && return 0; sleep 0.2; done
  return 1
}
stop() {
  stop_pid "$TRAPD_DIR/pid"
}
