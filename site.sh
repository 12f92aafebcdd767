#!/usr/bin/env bash
# Serves one of the two web sites on this machine's loopback: Debian's nginx in front of Debian's
# fastcgi-mono-server4, the site's src folder as the application root.
#   bash site.sh start <site folder> <port>   e.g. bash site.sh start 001_AxNetworkCSharp 8080
#   bash site.sh stop <port>
# Then open http://127.0.0.1:<port>/Default.aspx. Each port has its own config, pid files, log and
# socket under /tmp/axnetwork-site-<port>. stubs/ is on the server's PATH, so Mono finds vbnc there
# for the VB pages; the caller's environment is passed on.
set -eu
root="$(cd "$(dirname "$0")" && pwd)"

# true when the site itself answers (nginx says 502 while the server isn't up)
answers() {
  case "$(curl -s --noproxy '*' -o /dev/null -m 150 -w '%{http_code}' "http://127.0.0.1:$1/Default.aspx")" in
    000|502|503|504) return 1 ;;
  esac
}

stop() {
  local dir=/tmp/axnetwork-site-$1 f pid
  for f in nginx.pid mono.pid; do
    pid=$(cat "$dir/$f" 2>/dev/null) || continue
    # only our own process: its command line names this port's folder
    grep -qF "$dir/" "/proc/$pid/cmdline" 2>/dev/null && kill "$pid" || true
    rm -f "$dir/$f"
  done
  rm -f "$dir/fastcgi.sock"
}

start() {
  local site=${1%/} port=$2
  local app="$root/$site/src" dir=/tmp/axnetwork-site-$port
  [ -f "$app/Web.config" ] || { echo "site.sh: no site in $app" >&2; exit 2; }
  exec 9> "$dir.lock"; flock 9   # one start at a time on a port
  if [ "$(cat "$dir/app" 2>/dev/null)" = "$app" ] && [ -f "$dir/mono.pid" ] && kill -0 "$(cat "$dir/mono.pid")" 2>/dev/null && answers "$port"; then
    return 0
  fi
  stop "$port"
  mkdir -p "$dir"
  echo "$app" > "$dir/app"
  cat > "$dir/nginx.conf" <<EOF
pid $dir/nginx.pid;
error_log $dir/error.log;
events {}
http {
  include /etc/nginx/mime.types;
  access_log off;
  client_body_temp_path $dir/temp;
  fastcgi_temp_path $dir/fastcgi-temp;
  fastcgi_read_timeout 300;
  server {
    listen 127.0.0.1:$port;
    root $app;
    index Default.aspx;
    location / {
      fastcgi_index Default.aspx;
      fastcgi_pass unix:$dir/fastcgi.sock;
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
    }
  }
}
EOF
  PATH="$root/stubs:$PATH" MONO_IOMAP=all setsid fastcgi-mono-server4 --applications="/:$app" \
    --socket="unix:$dir/fastcgi.sock" --printlog --loglevels=Standard \
    < /dev/null > "$dir/mono.log" 2>&1 9>&- &
  echo $! > "$dir/mono.pid"
  for _ in $(seq 100); do [ -S "$dir/fastcgi.sock" ] && break; sleep 0.2; done
  chmod 666 "$dir/fastcgi.sock" 2>/dev/null || true   # nginx's workers run as nobody
  nginx -c "$dir/nginx.conf" -e "$dir/error.log" 9>&- || { stop "$port"; exit 1; }
  # the first request compiles the pages: it may take a minute or two
  local until=$((SECONDS + 150))
  while [ $SECONDS -lt $until ]; do answers "$port" && return 0; sleep 1; done
  echo "site.sh: $site does not answer on port $port; see $dir/mono.log and $dir/error.log" >&2
  stop "$port"
  exit 1
}

case "${1:-}" in
  start) [ $# -eq 3 ] || { sed -n '4,5p' "$0"; exit 2; }; start "$2" "$3" ;;
  stop) [ $# -eq 2 ] || { sed -n '4,5p' "$0"; exit 2; }; stop "$2" ;;
  *) sed -n '2,8p' "$0"; exit 2 ;;
esac
