#!/usr/bin/env bash
# Builds the site and serves it at http://127.0.0.1:8080/ (or at the port PRESENCEWEB_PORT names)
# with fastcgi-mono-server4 behind nginx, both on loopback only. The stand-ins find their data in
# stubs/. Stop it with stop.sh.
set -e
root=$(cd "$(dirname "$0")" && pwd)
run=${PRESENCEWEB_RUN:-/tmp/presenceweb}
port=${PRESENCEWEB_PORT:-8080}
mkdir -p "$run"
dotnet build "$root/src/PresenceWeb.vbproj" -nologo -v quiet -clp:ErrorsOnly
cat > "$run/nginx.conf" <<CONF
worker_processes 1;
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events { worker_connections 64; }
http {
  access_log $run/nginx-access.log;
  client_body_temp_path $run/body;
  fastcgi_temp_path $run/fastcgi;
  proxy_temp_path $run/proxy;
  uwsgi_temp_path $run/uwsgi;
  scgi_temp_path $run/scgi;
  include /etc/nginx/mime.types;
  server {
    listen 127.0.0.1:$port;
    charset utf-8;
    root $root/src;
    location = / { return 302 /default.aspx; }
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:$((port + 1000));
    }
  }
}
CONF
PRESENCEWEB_STUBS="$root/stubs" nohup fastcgi-mono-server4 /applications=/:"$root/src/" /socket=tcp:127.0.0.1:$((port + 1000)) \
  > "$run/fastcgi.log" 2>&1 &
echo $! > "$run/fastcgi.pid"
nginx -c "$run/nginx.conf" -p "$run"
for i in $(seq 1 120); do
  curl -sf -o /dev/null "http://127.0.0.1:$port/login.aspx" && break
  sleep 1
done
echo "PresenceWeb: http://127.0.0.1:$port/"
