# Functions shared by start.sh and test.sh. Source it with ROOT set to the repository's root.
# SITE is the site's folder, RUN the git-ignored folder for logs, pids and nginx's own files.
SITE=${SITE:-$ROOT/src}
RUN=${RUN:-$ROOT/run}
DB_PORT=14330
PIDS=""
# No build servers left running after a build; nothing between us and 127.0.0.1.
export MSBUILDDISABLENODEREUSE=1 UseSharedCompilation=false DOTNET_NOLOGO=1 no_proxy=127.0.0.1

site_install() {
    local missing="" p
    for p in mono-complete mono-fastcgi-server4 nginx-light libmono-sqlite4.0-cil; do
        dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"
    done
    if [ -n "$missing" ]; then
        apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q $missing
    fi
}

site_build() {
    dotnet build "$ROOT/stubs/SqlServer/SqlServer.vbproj" -c Release -o "$ROOT/stubs/SqlServer/bin" -nologo -v q &&
    dotnet build "$SITE/App.vbproj" -nologo -v q
}

# Starts the stand-in for SQL Server on the .sql files given.
site_start_db() {
    mkdir -p "$RUN"
    mono "$ROOT/stubs/SqlServer/bin/SqlServer.exe" $DB_PORT "$@" >"$RUN/db.log" 2>&1 &
    PIDS="$PIDS $!"
    local i
    for i in $(seq 60); do
        grep -q listening "$RUN/db.log" && return 0
        kill -0 $! 2>/dev/null || break
        sleep 1
    done
    cat "$RUN/db.log" >&2
    return 1
}

# Starts fastcgi-mono-server4 on the site and nginx in front of it on 127.0.0.1:8080.
site_start_web() {
    mkdir -p "$RUN/nginx"
    cat >"$RUN/nginx.conf" <<EOF
user root;
worker_processes 1;
daemon off;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events { worker_connections 64; }
http {
    access_log $RUN/nginx-access.log;
    client_body_temp_path $RUN/nginx/body;
    fastcgi_temp_path $RUN/nginx/fastcgi;
    proxy_temp_path $RUN/nginx/proxy;
    uwsgi_temp_path $RUN/nginx/uwsgi;
    scgi_temp_path $RUN/nginx/scgi;
    client_max_body_size 10m;
    server {
        listen 127.0.0.1:8080;
        root $SITE;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:9000;
        }
    }
}
EOF
    MONO_IOMAP=all fastcgi-mono-server4 /applications=/:"$SITE"/ /socket=tcp:127.0.0.1:9000 >"$RUN/fastcgi.log" 2>&1 &
    PIDS="$PIDS $!"
    nginx -p "$RUN" -e "$RUN/nginx-error.log" -c "$RUN/nginx.conf" &
    PIDS="$PIDS $!"
    # The first request waits for Mono to start the application.
    local i code
    for i in $(seq 120); do
        code=$(curl -s -o /dev/null -m 60 -w '%{http_code}' http://127.0.0.1:8080/Admin/login.aspx) || code=000
        case $code in 000|502|503|504) sleep 1 ;; *) return 0 ;; esac
    done
    echo "the site did not answer; see $RUN/fastcgi.log" >&2
    return 1
}

# Stops what the functions above started.
site_stop() {
    local p
    for p in $PIDS; do kill "$p" 2>/dev/null || true; done
    for p in $PIDS; do wait "$p" 2>/dev/null || true; done
    PIDS=""
}
