#!/bin/bash
# Stand-in for the Active Directory that ServerNames.vb searches over LDAP: Debian's slapd serving
# dc=test,dc=local (the computers in directory.ldif, schema ad.schema) on 127.0.0.1:389 only.
# The console's setting Option.LDAP = 127.0.0.1/dc=test,dc=local points at it; reads are anonymous,
# and cn=admin,dc=test,dc=local with password "secret" also binds.
# Run as root: stubs/Ldap/start.sh (installs slapd and ldap-utils when missing, then (re)starts
# with a fresh copy of the entries); stubs/Ldap/start.sh stop. State: $LDAP_STATE (/tmp/auditconsole-ldap).
set -e
here=$(cd "$(dirname "$0")" && pwd)
state=${LDAP_STATE:-/tmp/auditconsole-ldap}
if [ -f "$state/slapd.pid" ]; then kill "$(cat "$state/slapd.pid")" 2>/dev/null || true; sleep 1; fi
[ "$1" = stop ] && exit 0
if ! command -v slapd >/dev/null || ! command -v ldapsearch >/dev/null; then
  echo 'slapd slapd/no_configuration boolean true' | debconf-set-selections
  apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y slapd ldap-utils
fi
rm -rf "$state" && mkdir -p "$state/db"
cat > "$state/slapd.conf" <<EOF
include /etc/ldap/schema/core.schema
include /etc/ldap/schema/cosine.schema
include $here/ad.schema
pidfile $state/slapd.pid
modulepath /usr/lib/ldap
moduleload back_mdb
database mdb
suffix "dc=test,dc=local"
rootdn "cn=admin,dc=test,dc=local"
rootpw secret
directory $state/db
access to * by * read
EOF
slapadd -q -f "$state/slapd.conf" -l "$here/directory.ldif"
slapd -f "$state/slapd.conf" -h ldap://127.0.0.1:389/
ldapsearch -x -H ldap://127.0.0.1:389/ -b dc=test,dc=local -LLL '(objectClass=computer)' dn
