# Debian's nginx on 127.0.0.1:80 with its own config and pid file, for the telnet programs and the
# http pages: the demo page, a page behind basic authentication (demo / demo-password) and
# /cgi-bin/echo.cgi, which answers with the POST body it received (Debian's nginx echo module).
# packages: nginx libnginx-mod-http-echo
dir="$STATE/nginx-80"

start() {
  alive "$dir/nginx.pid" && return 0
  mkdir -p "$dir/www/network-component/demopage" "$dir/temp"
  echo '<html><body><h1>Demo page</h1><p>Network component demo page.</p></body></html>' \
    > "$dir/www/network-component/demopage/index.html"
  echo '<html><body><h1>Products</h1><p>Only for registered users.</p></body></html>' > "$dir/www/products.html"
  echo 'demo:{PLAIN}demo-password' > "$dir/htpasswd"
  cat > "$dir/nginx.conf" <<EOF
load_module /usr/lib/nginx/modules/ngx_http_echo_module.so;
pid $dir/nginx.pid;
error_log $dir/error.log;
events {}
http {
  include /etc/nginx/mime.types;
  access_log off;
  client_body_temp_path $dir/temp;
  server {
    listen 127.0.0.1:80 default_server;
    root $dir/www;
    location = /products {
      auth_basic "Demo products";
      auth_basic_user_file $dir/htpasswd;
      default_type text/html;
      try_files /products.html =404;
    }
    location = /cgi-bin/echo.cgi {
      default_type text/plain;
      echo_read_request_body;
      echo_request_body;
    }
  }
}
EOF
  nginx -c "$dir/nginx.conf" -e "$dir/error.log"
  for _ in $(seq 50); do alive "$dir/nginx.pid" && return 0; sleep 0.1; done
  return 1
}

stop() {
  stop_pid "$dir/nginx.pid"
}
