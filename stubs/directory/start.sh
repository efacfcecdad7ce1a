#!/usr/bin/env bash
# Stand-in directory server: starts a fresh slapd on 127.0.0.1 that plays Active Directory
# (DC=corp,DC=example, from corp.ldif) and the ID-card certificate directory (c=EE). The
# certificates are made here with openssl by a test CA. Usage: start.sh [port] [serverless]
# (default port 3890). With "serverless" it also answers LDAP://DC=corp,DC=example as Mono reads
# that path, the DN as a host name on port 389: a line in /etc/hosts and a listener on port 389.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
port=${1:-3890}
state=${DIRECTORY_STATE:-/tmp/idlogin-directory-$port}
[ -f "$state/slapd.pid" ] && kill "$(cat "$state/slapd.pid")" 2>/dev/null && sleep 1 || true
rm -rf "$state" && mkdir -p "$state/ad" "$state/ee" "$state/certs"
sed -e "s|@STATE@|$state|g" -e "s|@HERE@|$here|g" "$here/slapd.conf.in" > "$state/slapd.conf"
slapadd -q -f "$state/slapd.conf" -b "DC=corp,DC=example" -l "$here/corp.ldif"

cd "$state/certs"
openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -keyout ca.key -out ca.pem \
	-subj "/C=EE/O=Test Certification Centre/CN=TEST ID-CARD CA" 2>/dev/null
{
	printf 'dn: c=EE\nobjectClass: country\nc: EE\n\n'
	printf 'dn: o=ESTEID,c=EE\nobjectClass: organization\no: ESTEID\n\n'
	printf 'dn: ou=Authentication,o=ESTEID,c=EE\nobjectClass: organizationalUnit\nou: Authentication\n\n'
} > ee.ldif
# surname given code: the users of corp.ldif whose personal code has a certificate.
while read -r surname given code; do
	openssl req -new -newkey rsa:2048 -nodes -keyout "$code.key" -out "$code.csr" -utf8 \
		-subj "/C=EE/O=ESTEID/OU=authentication/CN=$surname\\,$given\\,$code/SN=$surname/GN=$given/serialNumber=$code" 2>/dev/null
	openssl x509 -req -in "$code.csr" -CA ca.pem -CAkey ca.key -CAcreateserial -days 1095 \
		-outform DER -out "$code.cer" 2>/dev/null
	printf 'dn: cn=%s\\,%s\\,%s,ou=Authentication,o=ESTEID,c=EE\nobjectClass: inetOrgPerson\nobjectClass: idLoginHolder\ncn: %s,%s,%s\nsn: %s\ngivenName: %s\nserialNumber: %s\nuserCertificate;binary:: %s\n\n' \
		"$surname" "$given" "$code" "$surname" "$given" "$code" "$surname" "$given" "$code" "$(base64 -w0 "$code.cer")" >> ee.ldif
done <<'CODES'
USER TEST 47101010033
MAASIKAS MARI 48907050212
USER LOCKED 39001010004
CODES
slapadd -q -f "$state/slapd.conf" -b "c=EE" -l ee.ldif

if [ "${2:-}" = serverless ]; then
	grep -qi '[[:space:]]dc=corp,dc=example\([[:space:]]\|$\)' /etc/hosts 2>/dev/null ||
		echo "127.0.0.1 dc=corp,dc=example" 2>/dev/null >> /etc/hosts ||
		echo "/etc/hosts cannot be written: the name dc=corp,dc=example is left out" >&2
	slapd -f "$state/slapd.conf" -h "ldap://127.0.0.1:$port/ ldap://127.0.0.1:389/" ||
		{ echo "port 389 is taken or not open to this user: the directory listens on port $port only" >&2
		slapd -f "$state/slapd.conf" -h "ldap://127.0.0.1:$port/"; }
else
	slapd -f "$state/slapd.conf" -h "ldap://127.0.0.1:$port/"
fi
for _ in $(seq 50); do
	ldapsearch -x -H "ldap://127.0.0.1:$port" -b "" -s base >/dev/null 2>&1 && exit 0
	sleep 0.2
done
echo "slapd did not answer on port $port" >&2
exit 1
