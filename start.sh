#!/usr/bin/env bash
# Starts the Blood Requisition Form on this machine: installs the missing Debian packages, builds,
# creates the database when it is absent (schema, then the sample data of stubs/), and serves the
# web root (this folder) with fastcgi-mono-server4 behind nginx on 127.0.0.1:$PORT (8080).
set -euo pipefail
cd "$(dirname "$0")"
root=$(pwd)
port=${PORT:-8080}
run="$root/run"

need=()
for p in mono-complete mono-fastcgi-server4 nginx-light postgresql; do
  dpkg -s "$p" >/dev/null 2>&1 || need+=("$p")
done
if [ ${#need[@]} -gt 0 ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${need[@]}" >/dev/null
fi

npm ci --no-audit --no-fund --loglevel=error
dotnet build src/App.vbproj -nologo -v q

# The database: a role and a database of their own, reached by password over 127.0.0.1.
pgver=$(ls /etc/postgresql | sort -n | tail -n 1)
pg_ctlcluster "$pgver" main start 2>/dev/null || true
psql_admin() { su postgres -c "psql -v ON_ERROR_STOP=1 -qtAc \"$1\""; }
[ "$(psql_admin "SELECT 1 FROM pg_roles WHERE rolname = 'bloodbank'")" = 1 ] ||
  psql_admin "CREATE ROLE bloodbank LOGIN PASSWORD 'bloodbank'"
if [ "$(psql_admin "SELECT 1 FROM pg_database WHERE datname = 'bloodbank'")" != 1 ]; then
  psql_admin "CREATE DATABASE bloodbank OWNER bloodbank"
  for f in src/Database/BloodBank.sql stubs/sample-data.sql; do
    PGPASSWORD=bloodbank psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U bloodbank -d bloodbank -f "$f"
  done
fi

# The site: a previous instance is stopped first.
mkdir -p "$run/tmp" "$run/nginx"
for f in "$run/fastcgi.pid" "$run/nginx.pid"; do
  [ -f "$f" ] && kill "$(cat "$f")" 2>/dev/null || true
  rm -f "$f"
done
sleep 1
# nginx's workers run as this user, with temp folders of their own, apart from Mono's (run/tmp).
cat > "$run/nginx.conf" <<CONF
user $(id -un);
worker_processes 1;
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events { worker_connections 64; }
http {
  access_log $run/nginx-access.log;
  client_body_temp_path $run/nginx;
  fastcgi_temp_path $run/nginx;
  include /etc/nginx/mime.types;
  server {
    listen 127.0.0.1:$port;
    root $root;
    location / {
      fastcgi_pass 127.0.0.1:$((port + 1));
      fastcgi_read_timeout 300s;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
PATH="$root/stubs:$PATH" TMPDIR="$run/tmp" MONO_IOMAP=all setsid nohup fastcgi-mono-server4 \
  /applications=/:"$root" /socket=tcp:127.0.0.1:$((port + 1)) > "$run/fastcgi.log" 2>&1 &
echo $! > "$run/fastcgi.pid"
nginx -c "$run/nginx.conf"

# The first request to a folder compiles its pages: wait for the form's and the sign-in page's answers.
url="http://127.0.0.1:$port/src/BloodRequest.aspx"
deadline=$((SECONDS + 600))
for page in "$url" "http://127.0.0.1:$port/stubs/SignIn.aspx"; do
  code=000
  until [ "$code" = 200 ] || [ "$code" = 302 ]; do
    if [ $SECONDS -gt $deadline ]; then
      echo "The site did not answer $page (HTTP $code). The end of its logs:" >&2
      tail -n 40 "$run/fastcgi.log" "$run/nginx-error.log" >&2
      exit 1
    fi
    code=$(curl -s -o /dev/null -w '%{http_code}' --max-time 310 "$page" || true)
    case "$code" in 200|302) ;; *) sleep 2 ;; esac
  done
done
echo "The site is up. Blood Requisition Form for a sample patient (sign in with any user code and hospital H1):"
echo "  $url?Pt_No=P0001&EditVal=&Cmodule=NS"
