#!/usr/bin/env bash
# Serves the web application: scripts/site.sh start|stop [PORT] [WEBCONFIG]
# start: copies Web/ (markup, bin/) to .data/site-PORT, with WEBCONFIG (default Web/web.config) as its
# web.config and any .dll beside WEBCONFIG added to its bin/; the database in the connection string
# becomes $MM_DB_NAME when set. Runs Debian's mono-fastcgi-server4 (MONO_IOMAP=all) behind
# nginx-light on 127.0.0.1:PORT (default 8080), installing both when missing; waits until the site
# answers and prints its address. stop: ends both servers of that port. Build first (dotnet build).
set -e
cd "$(dirname "$0")/.."
ROOT=$PWD
CMD=$1; PORT=${2:-8080}; CONFIG=${3:-$ROOT/Web/web.config}
SITE=$ROOT/.data/site-$PORT
FCGI=$((PORT + 1000))
stop() {
  for f in "$SITE.nginx.pid" "$SITE.fcgi.pid"; do
    [ -f "$f" ] && kill "$(cat "$f")" 2>/dev/null || true
    rm -f "$f"
  done
}
case "$CMD" in
start)
  command -v nginx >/dev/null && command -v fastcgi-mono-server4 >/dev/null || {
    apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq nginx-light mono-fastcgi-server4 >/dev/null; }
  stop
  rm -rf "$SITE" && mkdir -p "$ROOT/.data" && cp -r "$ROOT/Web" "$SITE" && rm -rf "$SITE/obj"
  cp "$CONFIG" "$SITE/web.config"
  for dll in "$(dirname "$CONFIG")"/*.dll; do [ -f "$dll" ] && cp "$dll" "$SITE/bin/"; done
  [ -n "$MM_DB_NAME" ] && sed -i "s/Database=[^;\"]*/Database=$MM_DB_NAME/" "$SITE/web.config"
  cat > "$SITE.nginx.conf" <<CONF
worker_processes 1;
user root;
error_log $SITE.nginx.log;
pid $SITE.nginx.pid;
events { worker_connections 64; }
http {
  access_log off;
  client_body_temp_path $SITE.tmp; fastcgi_temp_path $SITE.tmp;
  client_max_body_size 50m;
  server {
    listen 127.0.0.1:$PORT;
    root $SITE;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:$FCGI;
    }
  }
}
CONF
  mkdir -p "$SITE.tmp"
  (MONO_IOMAP=all setsid fastcgi-mono-server4 /applications=/:"$SITE" /socket=tcp:127.0.0.1:$FCGI \
     >"$SITE.fcgi.log" 2>&1 & echo $! > "$SITE.fcgi.pid")
  nginx -c "$SITE.nginx.conf" -p "$SITE.tmp" 2>/dev/null
  for i in $(seq 90); do
    code=$(curl -s -o /dev/null -w '%{http_code}' "http://127.0.0.1:$PORT/login.aspx" || true)
    [ "$code" != "000" ] && [ "$code" != "502" ] && break
    sleep 1
  done
  echo "http://127.0.0.1:$PORT/"
  ;;
stop) stop ;;
*) echo "usage: $0 start|stop [port] [webconfig]" >&2; exit 2 ;;
esac
