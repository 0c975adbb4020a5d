#!/usr/bin/env bash
# Builds and serves a fresh site on 127.0.0.1:$EI_PORT (default 8090) in $EI_SITE (default test-site/),
# with a local FTP server standing in for the vendor's update server, then runs the tests against it.
set -euo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
export EI_PORT=${EI_PORT:-8090}
export EI_SITE=$(realpath -m "${EI_SITE:-$root/test-site}")
export EI_URL="http://127.0.0.1:$EI_PORT/"
grep -q 'vendor.example' /etc/hosts || echo '127.0.0.1 vendor.example' >> /etc/hosts
ftp_pid=""
trap '[ -n "$ftp_pid" ] && kill $ftp_pid 2>/dev/null; EI_SITE=$EI_SITE EI_PORT=$EI_PORT "$root/scripts/serve.sh" stop' EXIT
if ! (exec 3<>/dev/tcp/127.0.0.1/21) 2>/dev/null; then
    /usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 21 -u updater -P FTP_PASSWORD_PLACEHOLDER -d "$root/tests/data/ftp" >/dev/null 2>&1 &
    ftp_pid=$!
fi
EI_FRESH=1 "$root/scripts/serve.sh"
dotnet test "$root/tests/Tests.vbproj" -nologo "$@"
