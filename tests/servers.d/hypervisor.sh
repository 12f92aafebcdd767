# The plain stand-in hypervisor server (stubs/HypervisorServer) on 127.0.0.1:17443, for Xen,
# VMware ESXi and VERDE; its settings file stubs/HypervisorServer/hypervisor.conf.
# packages: mono-devel
hv_pid="$STATE/hypervisor.pid"
hv_running() { [ -f "$hv_pid" ] && kill -0 "$(cat "$hv_pid")" 2>/dev/null; }
start() {
  bash "$ROOT/tests/servers.sh" hosts esx01 xenhost.example xen02 verde01
  hv_running && return 0
  nohup mono "$ROOT/stubs/HypervisorServer/bin/Debug/HypervisorServer.exe" "$ROOT/stubs/HypervisorServer/hypervisor.conf" \
    > "$STATE/hypervisor.log" 2>&1 &
  echo $! > "$hv_pid"
  for _ in $(seq 50); do
    grep -q listening "$STATE/hypervisor.log" && return 0
    hv_running || break; sleep 0.2
  done
  cat "$STATE/hypervisor.log" >&2; return 1
}
stop() { hv_running && kill "$(cat "$hv_pid")"; rm -f "$hv_pid"; }
