# The plain stand-in hypervisor server (stubs/HypervisorServer) on 127.0.0.1:17443, for Xen,
# VMware ESXi and VERDE; its settings file stubs/HypervisorServer/hypervisor.conf.
# packages: mono-devel
hv_pid="$STATE/hypervisor.pid"
start() {
  bash "$ROOT/tests/servers.sh" hosts esx01 xenhost.example xen02 verde01
  alive "$hv_pid" && return 0
  nohup mono "$ROOT/stubs/HypervisorServer/bin/Debug/HypervisorServer.exe" "$ROOT/stubs/HypervisorServer/hypervisor.conf" \
    > "$STATE/hypervisor.log" 2>&1 &
  echo $! > "$hv_pid"
  for _ in $(seq 50); do
    grep -q listening "$STATE/hypervisor.log" && return 0
    alive "$hv_pid" || break; sleep 0.2
  done
  cat "$STATE/hypervisor.log" >&2; return 1
}
stop() { stop_pid "$hv_pid"; }
