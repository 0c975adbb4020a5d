#!/usr/bin/env bash
# Builds src/App.vbproj, lays the site out in $EI_SITE (git ignores it) and serves it on 127.0.0.1:$EI_PORT
# with fastcgi-mono-server4 behind nginx. EI_FRESH=1 starts from an empty site folder. Stop with scripts/serve.sh stop.
set -euo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
site=$(realpath -m "${EI_SITE:-$root/site}")
port=${EI_PORT:-8080}
fcgi=$((port + 1000))
run="$site.run"

stop() {
    [ -f "$run/nginx.pid" ] && kill "$(cat "$run/nginx.pid")" 2>/dev/null || true
    [ -f "$run/mono.pid" ] && kill "$(cat "$run/mono.pid")" 2>/dev/null || true
    rm -f "$run/nginx.pid" "$run/mono.pid"
    sleep 1
}
if [ "${1:-}" = stop ]; then stop; exit 0; fi
stop

dotnet build "$root/src/App.vbproj" -c Release -o "$run/build" -nologo -v q
[ "${EI_FRESH:-0}" = 1 ] && rm -rf "$site"
# The content root and home folder of the default settings: eidefault makes them only where Windows' access check
# lets it, and that check can't answer yes here.
mkdir -p "$site/bin" "$site/App_Data/registry" "$site/Intranet_Content/a~Home" "$run"
cp "$run/build/App.dll" "$run/build/CIODMLib.dll" "$site/bin/"
(cd "$root/src" && find . -type f ! -name '*.vb' ! -name '*.vbproj' ! -path './bin/*' ! -path './obj/*' -exec cp --parents {} "$site/" \;)

cat > "$run/nginx.conf" <<CONF
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events {}
http {
    access_log $run/nginx-access.log;
    client_max_body_size 50m;
    client_body_temp_path $run/body;
    server {
        listen 127.0.0.1:$port;
        root $site;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
            fastcgi_pass 127.0.0.1:$fcgi;
        }
    }
}
CONF

export MONO_IOMAP=all MONO_REGISTRY_PATH="$site/App_Data/registry"
nohup fastcgi-mono-server4 /applications=/:"$site" /socket=tcp:127.0.0.1:$fcgi >"$run/mono.log" 2>&1 &
echo $! >"$run/mono.pid"
nginx -c "$run/nginx.conf" -g 'daemon on;'
for i in $(seq 60); do
    code=$(curl -s -o /dev/null -w '%{http_code}' "http://127.0.0.1:$port/eiauth.aspx" || true)
    [ "$code" = 401 ] && { echo "serving $site on http://127.0.0.1:$port/"; exit 0; }
    sleep 1
done
echo "site did not start; see $run/mono.log" >&2; exit 1
