#!/bin/bash
# Builds the site and starts it: PostgreSQL with the schema, then fastcgi-mono-server4 behind
# nginx on 127.0.0.1:8080 (Debian's xsp4 does not start with Mono 6.8).
set -e
cd "$(dirname "$0")"
root="$PWD/src"
dotnet build src/App.vbproj -nologo -v q

service postgresql start
psql_admin() { su postgres -c "psql -tAc \"$1\""; }
psql_admin "SELECT 1 FROM pg_roles WHERE rolname = 'events'" | grep -q 1 || psql_admin "CREATE ROLE events LOGIN PASSWORD 'events'"
psql_admin "SELECT 1 FROM pg_database WHERE datname = 'events'" | grep -q 1 || psql_admin "CREATE DATABASE events OWNER events"
PGPASSWORD=events psql -h localhost -U events -d events -q -f src/App_Data/schema.sql

pkill -f fastcgi-mono-server4 || true
[ -f /tmp/events-nginx.pid ] && nginx -s stop -c /tmp/events-nginx.conf 2>/dev/null || true
MONO_IOMAP=all nohup fastcgi-mono-server4 /applications=/:"$root" /socket=tcp:127.0.0.1:9000 > /tmp/events-mono.log 2>&1 &
cat > /tmp/events-nginx.conf <<CONF
pid /tmp/events-nginx.pid;
error_log /tmp/events-nginx-error.log;
events {}
http {
    access_log off;
    client_max_body_size 10m;
    server {
        listen 127.0.0.1:8080;
        root $root;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:9000;
        }
    }
}
CONF
nginx -c /tmp/events-nginx.conf

# The first request compiles the master page and the theme, which takes a while.
for i in $(seq 60); do
    curl -s -o /dev/null -w '%{http_code}' http://127.0.0.1:8080/ControlPanel/Events.aspx | grep -q 200 && break
    sleep 2
done
echo "The events page: http://127.0.0.1:8080/ControlPanel/Events.aspx"
