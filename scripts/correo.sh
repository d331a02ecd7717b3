#!/bin/bash
# SMTP local para el programa: postfix de Debian en 127.0.0.1, puerto 587 (submission) con STARTTLS
# y autenticación SASL (dovecot) con las cuentas que nombra el código, y un certificado para
# "localhost" (el ServidorSMTP de app.config) en el que confían la máquina y Mono; MariaDB y slapd
# usan el mismo.
# Todo mensaje, sea cual sea el dominio del destinatario, se entrega en un único buzón Maildir:
#   /var/mail/buzon/new/   (un fichero por mensaje, con sus cabeceras To/Cc/Subject originales)
# Requiere los paquetes postfix (preconfigurado con debconf: "Local only"), dovecot-core, openssl
# y ca-certificates-mono, que instala .ci/run. Se puede ejecutar varias veces.
set -e

BUZON=buzon
CERT=/etc/ssl/certs/correo-localhost.pem
CLAVE=/etc/ssl/private/correo-localhost.key
DOVECOT_CONF=/etc/dovecot/correo-sasl.conf

# Cuentas SMTP (usuario, contraseña) como las nombran el código y app.config
cuentas() {
  cat <<'EOF'
notificaciones@empresa.example:SMTP_PASSWORD
avisos@empresa.example:<EMAIL_PASSWORD>
EOF
}

# Buzón: un usuario local sin acceso que recibe todo el correo
id "$BUZON" >/dev/null 2>&1 || useradd -r -M -d /nonexistent -s /usr/sbin/nologin "$BUZON"
mkdir -p "/var/mail/$BUZON/new" "/var/mail/$BUZON/cur" "/var/mail/$BUZON/tmp"
chown -R "$BUZON:mail" "/var/mail/$BUZON"; chmod 2770 "/var/mail/$BUZON"

# Certificado para localhost, de confianza para el sistema (update-ca-certificates) y Mono (cert-sync)
if [ ! -s "$CERT" ] || [ ! -s "$CLAVE" ]; then
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=localhost" \
    -addext "subjectAltName=DNS:localhost,IP:127.0.0.1" -keyout "$CLAVE" -out "$CERT" 2>/dev/null
  chmod 600 "$CLAVE"
fi
if ! cmp -s "$CERT" /usr/local/share/ca-certificates/correo-localhost.crt; then
  cp "$CERT" /usr/local/share/ca-certificates/correo-localhost.crt
  update-ca-certificates >/dev/null 2>&1
  cert-sync --quiet /etc/ssl/certs/ca-certificates.crt >/dev/null 2>&1 || true
fi

# SASL con dovecot: una base passwd-file por cuenta; dovecot prueba la siguiente si la primera no acepta.
n=0; passdbs=""
while IFS=: read -r usuario clave; do
  n=$((n + 1))
  printf '%s:{PLAIN}%s\n' "$usuario" "$clave" > "/etc/dovecot/correo-usuarios-$n"
  passdbs+="passdb {
  driver = passwd-file
  args = /etc/dovecot/correo-usuarios-$n
}
"
done < <(cuentas)
chmod 640 /etc/dovecot/correo-usuarios-*; chgrp dovecot /etc/dovecot/correo-usuarios-* 2>/dev/null || true
cat > "$DOVECOT_CONF" <<EOF
# Solo el servicio de autenticación de postfix (scripts/correo.sh)
protocols =
base_dir = /run/dovecot-correo
log_path = /var/log/dovecot-correo.log
auth_mechanisms = plain login
ssl = no
${passdbs}userdb {
  driver = static
  args = uid=$BUZON gid=mail home=/nonexistent
}
service auth {
  unix_listener /var/spool/postfix/private/auth {
    mode = 0660
    user = postfix
    group = postfix
  }
}
EOF

# postfix: solo en loopback, todo destinatario reescrito al buzón local, entrega Maildir
echo '/.*/ buzon@localhost' > /etc/postfix/correo_todo_al_buzon
[ -s /etc/mailname ] || echo localhost > /etc/mailname
postconf -e \
  "myhostname = localhost" \
  "mydestination = localhost" \
  "inet_interfaces = loopback-only" \
  "default_transport = error" \
  "relay_transport = error" \
  "virtual_alias_maps = regexp:/etc/postfix/correo_todo_al_buzon" \
  "mail_spool_directory = /var/mail/" \
  "smtpd_tls_cert_file = $CERT" \
  "smtpd_tls_key_file = $CLAVE" \
  "smtpd_sasl_type = dovecot" \
  "smtpd_sasl_path = private/auth" \
  "maillog_file = /var/log/postfix.log" \
  "virtual_alias_domains =" \
  "enable_original_recipient = no"
postconf -M "submission/inet=submission inet n - y - - smtpd"
postconf -P "submission/inet/syslog_name=postfix/submission" \
  "submission/inet/smtpd_tls_security_level=encrypt" \
  "submission/inet/smtpd_sasl_auth_enable=yes" \
  "submission/inet/smtpd_tls_auth_only=yes" \
  "submission/inet/smtpd_relay_restrictions=permit_sasl_authenticated,reject" \
  "submission/inet/smtpd_recipient_restrictions=permit_sasl_authenticated,reject"
newaliases

# Arranque (o recarga de la configuración)
if [ -f /run/dovecot-correo/master.pid ] && kill -0 "$(cat /run/dovecot-correo/master.pid)" 2>/dev/null; then
  doveadm -c "$DOVECOT_CONF" reload
else
  dovecot -c "$DOVECOT_CONF" </dev/null >/dev/null 2>&1
fi
if postfix status >/dev/null 2>&1; then postfix reload >/dev/null 2>&1; else postfix start >/dev/null 2>&1; fi
for _ in $(seq 20); do (exec 3<>/dev/tcp/127.0.0.1/587) 2>/dev/null && break; sleep 0.5; done
