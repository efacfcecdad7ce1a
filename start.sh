#!/usr/bin/env bash
# Starts the program on the directory object and type given, as a directory console does:
#   ./start.sh "LDAP://127.0.0.1:3890/CN=Test User,OU=Testing,OU=Company,OU=Users,OU=Org,DC=corp,DC=example" user
# Builds first when needed and starts the directory stand-in (port 3890, and port 389 for the
# serverless domain root) when it is not running.
# Without a display it runs under xvfb-run.
set -euo pipefail
cd "$(dirname "$0")"
[ -f stubs/cdoc/bin/libole32.so ] && [ -f StandardProject/bin/Debug/net48/StandardProject.exe ] || ./build.sh
. ./settings.sh
ldapsearch -x -H "ldap://127.0.0.1:$port" -b "" -s base >/dev/null 2>&1 || stubs/directory/start.sh "$port" serverless
run=(mono StandardProject/bin/Debug/net48/StandardProject.exe "$@")
if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a "${run[@]}"; else exec "${run[@]}"; fi
