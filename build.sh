#!/usr/bin/env bash
# Installs what is missing (Debian packages), then builds every part: the interop and stub
# assemblies, the program, the tests and the CDoc COM server stand-in (libole32.so).
set -euo pipefail
cd "$(dirname "$0")"
packages="mono-devel libmono-system-windows-forms4.0-cil libmono-system-ldap4.0-cil libmono-ldap4.0-cil
	xvfb xauth slapd ldap-utils libldap-dev gcc openssl"
missing=$(for p in $packages; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$missing" ]; then
	apt-get update -q
	DEBIAN_FRONTEND=noninteractive apt-get install -y -q $missing
fi
mkdir -p stubs/cdoc/bin
gcc -shared -fPIC -Wall -O2 -o stubs/cdoc/bin/libole32.so stubs/cdoc/ole32.c -lldap
dotnet build -nologo -v q tests/StandardProject.Tests/StandardProject.Tests.vbproj
