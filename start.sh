#!/usr/bin/env bash
# Installs what is missing from Debian, starts PostgreSQL, creates the database from
# src/App_Data/step2.sql when it is new (--fresh: loads it anew), builds, and serves src/ through
# fastcgi-mono-server4 behind nginx on 127.0.0.1:$PORT (default 8080; FASTCGI_PORT default 9000).
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD run=$PWD/.run port=${PORT:-8080} fcgi=${FASTCGI_PORT:-9000}
mkdir -p "$run"

missing=()
for package in mono-complete mono-fastcgi-server4 nginx-light postgresql curl; do
    dpkg -s "$package" >/dev/null 2>&1 || missing+=("$package")
done
if [ ${#missing[@]} -gt 0 ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${missing[@]}" >/dev/null
fi

read -r version cluster _ < <(pg_lsclusters -h | head -n 1)
pg_ctlcluster "$version" "$cluster" status >/dev/null || pg_ctlcluster "$version" "$cluster" start
pg() { runuser -u postgres -- psql -v ON_ERROR_STOP=1 -qAt "$@"; }
[ "${1:-}" = --fresh ] && pg -c "drop database if exists step2 with (force)"
[ "$(pg -c "select 1 from pg_roles where rolname = 'step2'")" = 1 ] || pg -c "create role step2 login password 'step2'"
if [ "$(pg -c "select 1 from pg_database where datname = 'step2'")" != 1 ]; then
    pg -c "create database step2 owner step2"
    PGPASSWORD=step2 psql -h 127.0.0.1 -U step2 -d step2 -v ON_ERROR_STOP=1 -q -f src/App_Data/step2.sql
fi

dotnet build src/App.vbproj -nologo -v q

for pidfile in "$run"/*.pid; do
    [ -f "$pidfile" ] && kill "$(cat "$pidfile")" 2>/dev/null || true
done
sleep 1
MONO_IOMAP=all nohup fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:"$fcgi" >"$run/fastcgi.log" 2>&1 &
echo $! >"$run/fastcgi.pid"
cat >"$run/nginx.conf" <<CONF
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events {}
http {
    access_log off;
    client_body_temp_path $run/body;
    fastcgi_temp_path $run/fastcgi;
    server {
        listen 127.0.0.1:$port;
        root $root/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:$fcgi;
        }
    }
}
CONF
nginx -c "$run/nginx.conf" -p "$run"

for _ in $(seq 120); do
    curl -fs -o /dev/null "http://127.0.0.1:$port/mobile/cydetec/Login.aspx" && break
    sleep 1
done
echo "Step 2 is served at http://127.0.0.1:$port/step2.aspx"
