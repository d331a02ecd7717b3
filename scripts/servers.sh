#!/bin/bash
# Arranca en esta máquina los servidores con los que habla el programa: MariaDB (producción 23306 y
# preproducción 43306, cargadas desde db/), slapd (LDAP), openssh (SFTP en el puerto 222) y postfix
# (SMTP en el 587; todo el correo va al buzón /var/mail/buzon/new/).
# Requiere los paquetes que instala .ci/run. Se puede ejecutar varias veces.
set -e
cd "$(dirname "$0")/.."

# El certificado de localhost que hace correo.sh sirve también a MariaDB (TLS) y a slapd (LDAPS)
bash scripts/correo.sh
bash db/start.sh
# La base recién cargada vuelve a contar los id_upload desde la semilla: fuera los ficheros subidos antes
[ -d /srv/documentos ] && find /srv/documentos -mindepth 2 -type f ! -path '*/.*' -delete
bash ldap/start.sh

# SFTP (openssh en el puerto 222)
bash scripts/sftp.sh
