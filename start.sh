#!/usr/bin/env bash
# Installs what the dashboard needs, builds it, starts PostgreSQL with the schema and the site
# (fastcgi-mono-server4 behind nginx) on 127.0.0.1, and prints the address to open.
set -e
cd "$(dirname "$0")"
dpkg -s mono-devel mono-fastcgi-server4 nginx-light postgresql >/dev/null 2>&1 || {
    apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y mono-devel mono-fastcgi-server4 nginx-light postgresql; }
dotnet build src/App.vbproj && dotnet build stubs/Stubs.vbproj
(cd src && npm ci --no-audit --no-fund)
cp stubs/Login.aspx src/

pg=$(ls /usr/lib/postgresql)
echo "listen_addresses = '127.0.0.1'" >/etc/postgresql/$pg/main/conf.d/ipdashboard.conf
pg_ctlcluster $pg main restart
su postgres -c "psql -qc \"CREATE ROLE ipdashboard LOGIN PASSWORD 'ipdashboard'\"; createdb -O ipdashboard ipdashboard" 2>/dev/null || true
PGPASSWORD=ipdashboard psql -q -h 127.0.0.1 -U ipdashboard -f db/schema.sql ipdashboard

# Mono binds without SO_REUSEADDR: wait until the old server's port has no sockets left, TIME-WAIT included.
pkill -f fastcgi-mono-server4 || true
while [ -n "$(ss -Htan 'sport = :9000')" ]; do sleep 1; done
setsid nohup fastcgi-mono-server4 /applications=/:$PWD/src /socket=tcp:127.0.0.1:9000 >/tmp/ipdashboard-fastcgi.log 2>&1 &
cat >/tmp/ipdashboard-nginx.conf <<CONF
pid /tmp/ipdashboard-nginx.pid;
error_log /tmp/ipdashboard-nginx.log;
events {}
http {
    access_log off;
    server {
        listen 127.0.0.1:8080;
        root $PWD/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:9000;
        }
    }
}
CONF
nginx -c /tmp/ipdashboard-nginx.conf -s stop 2>/dev/null || true
nginx -c /tmp/ipdashboard-nginx.conf
for i in $(seq 60); do curl -sf -o /dev/null http://127.0.0.1:8080/Login.aspx && break; sleep 2; done
echo "The dashboard is at http://127.0.0.1:8080/IP-Dashboard.aspx (sign in at http://127.0.0.1:8080/Login.aspx)"
