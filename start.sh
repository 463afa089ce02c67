#!/bin/bash
# Starts the appointment list on 127.0.0.1: PostgreSQL (schema and sample data on first start),
# fastcgi-mono-server4 serving the site, and nginx in front of it. "start.sh stop" stops them.
# Settings: RUN, the folder of the served site and the logs (.run); WEB_PORT (8080), PG_PORT
# (5433), FCGI_PORT (9000); SAMPLE=no leaves the sample data out of a new database.
set -e
cd "$(dirname "$0")"
RUN=$(realpath -m "${RUN:-.run}")
WEB_PORT=${WEB_PORT:-8080} PG_PORT=${PG_PORT:-5433} FCGI_PORT=${FCGI_PORT:-9000}
[ "$1" = stop ] || bash deps.sh
PGBIN=$(ls -d /usr/lib/postgresql/*/bin 2>/dev/null | sort -V | tail -n 1)
# PostgreSQL won't run as root: then its folder is one that the postgres user owns.
if [ "$(id -u)" = 0 ]; then PGDATA=/var/lib/postgresql/op-$PG_PORT; AS=(runuser -u postgres --); else PGDATA=$RUN/pg; AS=(); fi

stop() {
    [ -f "$RUN/fastcgi.pid" ] && kill "$(cat "$RUN/fastcgi.pid")" 2>/dev/null || true
    [ -f "$RUN/nginx/nginx.pid" ] && kill "$(cat "$RUN/nginx/nginx.pid")" 2>/dev/null || true
    [ -f "$PGDATA/postmaster.pid" ] && "${AS[@]}" "$PGBIN/pg_ctl" -D "$PGDATA" -m fast -w stop >/dev/null || true
    rm -f "$RUN/fastcgi.pid"
}
if [ "$1" = stop ]; then stop; exit 0; fi
stop

dotnet build src/App.vbproj -nologo -v quiet -clp:ErrorsOnly
mkdir -p "$RUN/site/bin" "$RUN/site/Scripts" "$RUN/nginx"
cp -r site/. "$RUN/site/"
cp src/bin/Debug/net48/*.dll "$RUN/site/bin/"
cp /usr/share/javascript/jquery/jquery.min.js "$RUN/site/Scripts/"
sed -i "s/Port=5433;/Port=$PG_PORT;/" "$RUN/site/Web.config"

if [ ! -f "$PGDATA/PG_VERSION" ]; then
    mkdir -p "$PGDATA"
    if [ ${#AS[@]} -gt 0 ]; then chown postgres: "$PGDATA"; fi
    "${AS[@]}" "$PGBIN/initdb" -D "$PGDATA" -U op --auth=trust -E UTF8 >/dev/null
    NEW=1
fi
"${AS[@]}" "$PGBIN/pg_ctl" -D "$PGDATA" -w -l "$PGDATA/server.log" \
    -o "-p $PG_PORT -c listen_addresses=127.0.0.1 -k $PGDATA" start >/dev/null
if [ -n "$NEW" ]; then
    psql -h 127.0.0.1 -p "$PG_PORT" -U op -d postgres -qc "CREATE DATABASE op"
    psql -h 127.0.0.1 -p "$PG_PORT" -U op -d op -q -v ON_ERROR_STOP=1 -f db/schema.sql
    [ "$SAMPLE" = no ] || psql -h 127.0.0.1 -p "$PG_PORT" -U op -d op -q -v ON_ERROR_STOP=1 -f db/sample.sql
fi

nohup fastcgi-mono-server4 /applications=/:"$RUN/site" /socket=tcp:127.0.0.1:"$FCGI_PORT" \
    /logfile="$RUN/fastcgi.log" /loglevels=Error >"$RUN/fastcgi.out" 2>&1 &
echo $! > "$RUN/fastcgi.pid"
cat > "$RUN/nginx/nginx.conf" <<CONF
worker_processes 1;
pid $RUN/nginx/nginx.pid;
error_log $RUN/nginx/error.log;
events { worker_connections 64; }
http {
    access_log off;
    client_body_buffer_size 1m;
    server {
        listen 127.0.0.1:$WEB_PORT;
        root $RUN/site;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
            fastcgi_max_temp_file_size 0;
            fastcgi_pass 127.0.0.1:$FCGI_PORT;
        }
    }
}
CONF
nginx -p "$RUN/nginx" -e "$RUN/nginx/error.log" -c "$RUN/nginx/nginx.conf"

URL=http://127.0.0.1:$WEB_PORT/OP/AppointmentList.aspx
for _ in $(seq 60); do
    curl -sf -o /dev/null "http://127.0.0.1:$WEB_PORT/Login.aspx" && break
    sleep 1
done
echo "The appointment list is at $URL"
