#!/usr/bin/env bash
# Builds the site and serves it at http://127.0.0.1:$PORT/ through nginx, whose basic authentication (users in
# stubs/users) stands in for the application's sign-in, and Mono's FastCGI server on the next port.
# SITE is the site's folder (src), RUN the folder for the servers' files. "start.sh stop" stops both.
set -e
cd "$(dirname "$0")"
SITE=$(realpath "${SITE:-src}") PORT=${PORT:-8080}
RUN=${RUN:-/tmp/hostdiscovery-$PORT}
if [ "$1" = stop ]; then
    kill "$(cat "$RUN/fastcgi.pid")" 2>/dev/null || true
    nginx -c "$RUN/nginx.conf" -s stop 2>/dev/null || true
    exit 0
fi
dotnet build src/App.vbproj -nologo -v q
[ -f "$SITE/App_Data/hosts.db" ] || sqlite3 "$SITE/App_Data/hosts.db" < src/App_Data/schema.sql
mkdir -p "$RUN"
cat > "$RUN/nginx.conf" <<CONF
user $(id -un);
pid $RUN/nginx.pid;
error_log $RUN/nginx.log;
events {}
http {
    access_log off;
    server {
        listen 127.0.0.1:$PORT;
        auth_basic "Host Discovery Jobs";
        auth_basic_user_file $PWD/stubs/users;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME $SITE\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:$((PORT + 1));
        }
    }
}
CONF
PATH=$PWD/stubs:$PATH nohup fastcgi-mono-server4 /applications=/:"$SITE" /socket=tcp:127.0.0.1:$((PORT + 1)) > "$RUN/fastcgi.log" 2>&1 &
echo $! > "$RUN/fastcgi.pid"
for i in $(seq 30); do (: < "/dev/tcp/127.0.0.1/$((PORT + 1))") 2>/dev/null && break; sleep 1; done
nginx -c "$RUN/nginx.conf"
echo "Serving http://127.0.0.1:$PORT/hosts/hostdiscovery.aspx"
echo "Users (stand-in sign-in): admin/admin (Host Permissions, permissions on jobs), guest/guest (neither)"
