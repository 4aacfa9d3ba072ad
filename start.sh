#!/usr/bin/env bash
# Installs what is missing, loads the schema into a new database, builds, and serves the page with
# mono-fastcgi-server4 behind nginx on 127.0.0.1:$PORT (8080 unless set).
set -euo pipefail
cd "$(dirname "$0")"
root=$(pwd)/src
port=${PORT:-8080}
run=/tmp/leadmanagement
missing=""
for package in mono-complete mono-fastcgi-server4 nginx-light mariadb-server; do
    dpkg -s $package >/dev/null 2>&1 || missing="$missing $package"
done
if [ -n "$missing" ]; then
    apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y $missing
fi
(cd src && npm install --no-audit --no-fund)
mysqladmin status >/dev/null 2>&1 || service mariadb start
mysql -e 'USE leads' 2>/dev/null || mysql < src/App_Data/leads.sql
dotnet build src/App.vbproj

mkdir -p $run
[ -f $run/nginx.pid ] && nginx -c $run/nginx.conf -s stop 2>/dev/null || true
pkill -f "fastcgi-mono-server4.*socket=tcp:127.0.0.1:$((port + 1))" || true
sleep 1
nohup fastcgi-mono-server4 /applications=/:$root /socket=tcp:127.0.0.1:$((port + 1)) > $run/mono.log 2>&1 &
cat > $run/nginx.conf <<CONF
pid $run/nginx.pid;
error_log $run/nginx.log;
events {}
http {
    access_log off;
    client_body_temp_path $run;
    fastcgi_temp_path $run;
    server {
        listen 127.0.0.1:$port;
        root $root;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:$((port + 1));
        }
    }
}
CONF
nginx -c $run/nginx.conf
for i in $(seq 60); do
    curl -sf -o /dev/null http://127.0.0.1:$port/signin.ashx && break
    sleep 1
done
echo "Lead management: http://127.0.0.1:$port/leadmanagement.aspx"
