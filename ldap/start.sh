#!/bin/sh
# Local LDAP server for SeleccionPersonal's login (autenticarLDAP).
#
# Needs Debian's slapd and ldap-utils installed (apt-get install -y slapd ldap-utils) and root.
# It:
#   1. configures slapd for the domain empresa.example (base dc=empresa,dc=example, admin
#      cn=admin,dc=empresa,dc=example) through a debconf preseed and
#      dpkg-reconfigure -f noninteractive slapd, unless slapd already serves that base with
#      the admin password below;
#   2. starts slapd on ldap://127.0.0.1:389/ and ldaps://127.0.0.1:636/ (plus ldapi:///), with
#      the localhost certificate of scripts/correo.sh (autenticarLDAP binds over LDAPS), unless
#      it already answers there;
#   3. (re)loads ldap/people.ldif: ou=people with the demo users
#        demo@empresa.example       uid=demo       password demo1234
#        sinacceso@empresa.example  uid=sinacceso  password sinacceso1234
#        administrativo@empresa.example  uid=administrativo  password administrativo1234
#
# Safe to run again: a configured server is left as it is and ou=people is replaced by the
# contents of people.ldif.
# Environment: LDAP_ADMIN_PASSWORD (default "admin").
# Stop it with: kill "$(cat /var/run/slapd/slapd.pid)"
set -eu

DIR=$(cd "$(dirname "$0")" && pwd)
DOMAIN=empresa.example
BASE=dc=empresa,dc=example
ADMIN_DN=cn=admin,$BASE
ADMIN_PW=${LDAP_ADMIN_PASSWORD:-admin}
URI=ldap://127.0.0.1:389/
URI_SSL=ldaps://127.0.0.1:636/
TLS_DIR=/etc/ldap/tls
PIDFILE=/var/run/slapd/slapd.pid

answers() {
    ldapsearch -x -H "${1:-$URI}" -b "" -s base -LLL namingContexts >/dev/null 2>&1
}

admin_ok() {
    ldapwhoami -x -H "$URI" -D "$ADMIN_DN" -w "$ADMIN_PW" >/dev/null 2>&1
}

stop_slapd() {
    if [ -s "$PIDFILE" ] && kill -0 "$(cat "$PIDFILE")" 2>/dev/null; then
        kill "$(cat "$PIDFILE")"
        i=0
        while kill -0 "$(cat "$PIDFILE" 2>/dev/null || echo 0)" 2>/dev/null && [ $i -lt 50 ]; do
            sleep 0.2; i=$((i + 1))
        done
    fi
}

start_slapd() {
    mkdir -p /var/run/slapd
    chown openldap:openldap /var/run/slapd
    # LDAPS only once cn=config names the certificate (step 2b): without it slapd does not start
    uris="$URI ldapi:///"
    if grep -rqs "^olcTLSCertificateFile:" /etc/ldap/slapd.d; then uris="$URI $URI_SSL ldapi:///"; fi
    slapd -h "$uris" -u openldap -g openldap
    i=0
    until answers; do
        i=$((i + 1))
        if [ $i -ge 50 ]; then echo "ldap/start.sh: slapd does not answer on $URI" >&2; exit 1; fi
        sleep 0.2
    done
}

reconfigure() {
    echo "ldap/start.sh: configuring slapd for $DOMAIN"
    stop_slapd
    debconf-set-selections <<EOF
slapd slapd/no_configuration boolean false
slapd slapd/domain string $DOMAIN
slapd shared/organization string Empresa
slapd slapd/password1 password $ADMIN_PW
slapd slapd/password2 password $ADMIN_PW
slapd slapd/move_old_database boolean true
slapd slapd/purge_database boolean false
slapd slapd/dump_database select when needed
EOF
    DEBIAN_FRONTEND=noninteractive dpkg-reconfigure -f noninteractive slapd
    # Where services may start, the package's own script may have started slapd on every
    # interface; stop it so that the server below is the one listening.
    stop_slapd
}

# 1. Configuration for the domain: a database with that suffix in slapd's cn=config.
if ! grep -rqsx "olcSuffix: $BASE" /etc/ldap/slapd.d; then
    reconfigure
fi

# 2. Server on 127.0.0.1:389, with the admin password expected above (and the certificate for 2b
#    where slapd reads it).
install -d -o openldap -m 700 "$TLS_DIR"
install -o openldap -m 600 /etc/ssl/private/correo-localhost.key "$TLS_DIR/clave.pem"
install -o openldap -m 644 /etc/ssl/certs/correo-localhost.pem "$TLS_DIR/cert.pem"
if ! answers; then
    start_slapd
fi
if ! admin_ok; then
    reconfigure
    start_slapd
    if ! admin_ok; then
        echo "ldap/start.sh: cannot bind as $ADMIN_DN" >&2
        exit 1
    fi
fi

# 2b. LDAPS on 127.0.0.1:636 with the localhost certificate of scripts/correo.sh.
if ! grep -rqsx "olcTLSCertificateFile: $TLS_DIR/cert.pem" /etc/ldap/slapd.d; then
    ldapmodify -Q -Y EXTERNAL -H ldapi:/// >/dev/null <<EOF
dn: cn=config
changetype: modify
replace: olcTLSCertificateFile
olcTLSCertificateFile: $TLS_DIR/cert.pem
-
replace: olcTLSCertificateKeyFile
olcTLSCertificateKeyFile: $TLS_DIR/clave.pem
EOF
fi
if ! answers "$URI_SSL"; then
    stop_slapd
    start_slapd
    answers "$URI_SSL" || { echo "ldap/start.sh: slapd does not answer on $URI_SSL" >&2; exit 1; }
fi

# 3. Demo users: replace ou=people with the contents of people.ldif.
ldapdelete -x -H "$URI" -D "$ADMIN_DN" -w "$ADMIN_PW" -r "ou=people,$BASE" >/dev/null 2>&1 || true
ldapadd -x -H "$URI" -D "$ADMIN_DN" -w "$ADMIN_PW" -f "$DIR/people.ldif" >/dev/null

echo "ldap/start.sh: slapd serves $BASE on $URI and $URI_SSL (users: demo/demo1234, sinacceso/sinacceso1234, administrativo/administrativo1234)"
