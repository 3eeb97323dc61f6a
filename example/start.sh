#!/usr/bin/env bash
# Builds the solution, copies the parts' DLLs into example/bin and serves this site on
# http://127.0.0.1:$EXAMPLE_PORT/ (8080 by default) until stopped: fastcgi-mono-server4 runs the
# pages and nginx passes every request to it. Its config and temp files live in a temp folder.
set -euo pipefail
site=$(cd "$(dirname "$0")" && pwd)
port=${EXAMPLE_PORT:-8080}
fastcgi=${EXAMPLE_FASTCGI_PORT:-9000}
dotnet build "$site/../WebControls.sln" -nologo -v q
mkdir -p "$site/bin"
cp "$site"/../0*/src/bin/Debug/net48/*.dll "$site"/../stubs/*/bin/Debug/net48/*.dll "$site/bin/"
tmp=$(mktemp -d)
cat > "$tmp/nginx.conf" <<CONF
daemon off;
user root;
worker_processes 1;
pid $tmp/nginx.pid;
error_log $tmp/error.log;
events {}
http {
  access_log off;
  client_body_temp_path $tmp/body;
  fastcgi_temp_path $tmp/fastcgi;
  proxy_temp_path $tmp/proxy;
  scgi_temp_path $tmp/scgi;
  uwsgi_temp_path $tmp/uwsgi;
  server {
    listen 127.0.0.1:$port;
    root $site;
    location / {
      fastcgi_pass 127.0.0.1:$fastcgi;
      include /etc/nginx/fastcgi_params;
      fastcgi_index Default.aspx;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
    }
  }
}
CONF
pids=()
stop() { kill "${pids[@]}" 2>/dev/null; wait; rm -rf "$tmp"; }
trap stop EXIT
trap 'exit 0' INT TERM
# MONO_IOMAP=all: FileUploadEx joins SaveFolder and the file name with a backslash.
MONO_IOMAP=all fastcgi-mono-server4 /applications=/:"$site" /socket=tcp:127.0.0.1:"$fastcgi" & pids+=($!)
nginx -c "$tmp/nginx.conf" & pids+=($!)
echo "Serving http://127.0.0.1:$port/ (Ctrl+C stops it)"
wait -n
