#!/usr/bin/env bash
# Builds the forum and serves it at http://127.0.0.1:8080/ (forum.aspx for readers, topic.aspx for the admin):
# MariaDB, then fastcgi-mono-server4 behind nginx, all started here and stopped here by process id.
#   bash forum.sh start   keeps serving until Ctrl-C
#   bash forum.sh test    starts on an empty database, runs the tests, then stops
set -e
cd "$(dirname "$0")"
need=""
for pair in mono:mono-complete fastcgi-mono-server4:mono-fastcgi-server4 nginx:nginx-light mariadb:mariadb-server curl:curl; do
  command -v "${pair%%:*}" >/dev/null || need="$need ${pair#*:}"
done
if [ -n "$need" ]; then
  apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y $need
fi
dotnet build dotForum.slnx

pids=""
trap 'kill $pids 2>/dev/null || true' EXIT
if ! mariadb-admin ping >/dev/null 2>&1; then
  service mariadb start
  pids="$(cat /run/mysqld/mysqld.pid)"
fi
[ "$1" = test ] && mariadb -e "DROP DATABASE IF EXISTS dotforum"
mariadb -e "CREATE DATABASE IF NOT EXISTS dotforum;
  CREATE USER IF NOT EXISTS dotforum@127.0.0.1 IDENTIFIED BY 'dotforum';
  GRANT ALL ON dotforum.* TO dotforum@127.0.0.1"
mariadb dotforum < schema.sql

web="$PWD/web"
run="$(mktemp -d)"
cat > "$run/nginx.conf" <<CONF
pid $run/nginx.pid;
error_log $run/nginx.log;
events {}
http {
  access_log off;
  server {
    listen 127.0.0.1:8080;
    location / {
      root $web;
      fastcgi_pass 127.0.0.1:9000;
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
    }
  }
}
CONF
fastcgi-mono-server4 /applications=/:"$web"/ /socket=tcp:127.0.0.1:9000 > "$run/mono.log" 2>&1 &
pids="$pids $!"
nginx -c "$run/nginx.conf" -g 'daemon off;' &
pids="$pids $!"
for try in $(seq 60); do
  curl -sf -o /dev/null http://127.0.0.1:8080/forum.aspx && break
  sleep 2
done

if [ "$1" = test ]; then
  dotnet test tests
else
  echo "Serving http://127.0.0.1:8080/forum.aspx (readers) and http://127.0.0.1:8080/topic.aspx (admin); Ctrl-C stops."
  wait
fi
