#!/usr/bin/env bash
# Builds CMSPro and serves site/ through nginx and fastcgi-mono-server4 on 127.0.0.1:${PORT:-8080}.
# SITE=<folder> serves another copy of site/ (the tests use a fresh copy); SKIP_BUILD=1 skips the build.
set -euo pipefail
cd "$(dirname "$0")"
PORT=${PORT:-8080}
FCGI_PORT=${FCGI_PORT:-$((PORT + 1))}
SITE=$(realpath "${SITE:-site}")
export MONO_IOMAP=all
if [ "${SKIP_BUILD:-0}" != 1 ]; then
  dotnet build CMSPro.sln -nologo -v q -clp:ErrorsOnly
fi
if [ ! -f "$SITE/App_Data/CMSPro.db" ]; then
  sqlite3 "$SITE/App_Data/CMSPro.db" < site/App_Data/CMSPro.sql
fi
RUN=$(mktemp -d /tmp/cmspro-run.XXXXXX)
# nginx workers (not root) keep large request bodies, such as a long __VIEWSTATE, in $RUN/body.
chmod 755 "$RUN"
# ASP.NET compiles the markup under $TMPDIR: one folder per run keeps two sites apart.
export TMPDIR=$RUN
cat > "$RUN/nginx.conf" <<CONF
worker_processes 1;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events { worker_connections 64; }
http {
  include /etc/nginx/mime.types;
  access_log off;
  client_body_temp_path $RUN/body;
  fastcgi_temp_path $RUN/fastcgi;
  proxy_temp_path $RUN/proxy;
  uwsgi_temp_path $RUN/uwsgi;
  scgi_temp_path $RUN/scgi;
  client_max_body_size 20m;
  server {
    listen 127.0.0.1:$PORT;
    root $SITE;
    index Default.aspx;
    location ~* \.(js|css|png|gif|jpg|ico)$ { try_files \$uri @mono; }
    location / { try_files /nonexistent @mono; }
    location @mono {
      include /etc/nginx/fastcgi_params;
      fastcgi_index Default.aspx;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
      fastcgi_pass 127.0.0.1:$FCGI_PORT;
    }
  }
}
CONF
fastcgi-mono-server4 /applications=/:"$SITE" /socket=tcp:127.0.0.1:$FCGI_PORT /printlog=false > "$RUN/mono.log" 2>&1 &
MONO_PID=$!
nginx -c "$RUN/nginx.conf" -p "$RUN" -g 'daemon off;' &
NGINX_PID=$!
stop() { kill "$NGINX_PID" "$MONO_PID" 2>/dev/null || true; wait 2>/dev/null || true; rm -rf "$RUN"; }
trap 'stop; exit 0' INT TERM
trap stop EXIT
echo "CMSPro is at http://127.0.0.1:$PORT/ (Ctrl-C stops it)"
wait
