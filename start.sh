#!/usr/bin/env bash
# Builds the site, starts PostgreSQL and creates the caredesk database when missing, then starts
# the host (Mono's fastcgi server behind nginx) in the background and prints the page's URL.
# Run as root from anywhere; run it again to restart the host.
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD run=$PWD/.run
mkdir -p "$run/tmp"

dotnet build src/App.vbproj -nologo -v q

read -r version cluster status <<< "$(pg_lsclusters -h | awk 'NR == 1 { print $1, $2, $4 }')"
[ "$status" = online ] || pg_ctlcluster "$version" "$cluster" start
sql() { runuser -u postgres -- psql -qtAc "$1"; }
[ -n "$(sql "SELECT 1 FROM pg_roles WHERE rolname = 'caredesk'")" ] || sql "CREATE ROLE caredesk LOGIN PASSWORD 'caredesk'"
[ -n "$(sql "SELECT 1 FROM pg_database WHERE datname = 'caredesk'")" ] || sql "CREATE DATABASE caredesk OWNER caredesk"
export PGPASSWORD=caredesk
db="psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U caredesk caredesk"
[ "$($db -tAc "SELECT to_regclass('nurse_notes') IS NOT NULL")" = t ] || $db -f src/App_Data/CareDesk.sql

cp stubs/SignIn.aspx src/SignIn.aspx
[ -f "$run/fastcgi.pid" ] && kill "$(cat "$run/fastcgi.pid")" 2>/dev/null || true
[ -f "$run/nginx.pid" ] && kill "$(cat "$run/nginx.pid")" 2>/dev/null || true
sleep 1
PATH=$root/stubs:$PATH MONO_IOMAP=all nohup fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:9000 \
    > "$run/fastcgi.log" 2>&1 &
echo $! > "$run/fastcgi.pid"
nginx -p "$run/" -c "$root/stubs/nginx.conf" -e "$run/error.log"

url=http://127.0.0.1:8080/Caredesk/TriageAssessment.aspx
for _ in $(seq 60); do curl -s -o /dev/null "$url" && break; sleep 1; done
echo "Serving $url"
echo "Stop with: kill \$(cat $run/fastcgi.pid $run/nginx.pid)"
