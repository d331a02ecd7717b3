#!/bin/bash
# Arranca en esta máquina los servidores con los que habla el programa: MariaDB (producción 23306 y
# preproducción 43306, cargadas desde db/), slapd (LDAP), openssh (SFTP en el puerto 222).
# Requiere los paquetes que instala .ci/run. Se puede ejecutar varias veces.
set -e
cd "$(dirname "$0")/.."

bash db/start.sh
bash ldap/start.sh

# SFTP: cuentas con las credenciales que nombra el código y las carpetas de la tabla rutas
crear_usuario() {
  id "$1" >/dev/null 2>&1 || useradd --badname -m -s /bin/bash "$1"
  echo "$1:$2" | chpasswd
  usermod -aG sftpdocs "$1"
}
getent group sftpdocs >/dev/null || groupadd sftpdocs
crear_usuario usuario_sftp '<SFTP_PASSWORD>'
crear_usuario SFTP_USER 'SFTP_PASSWORD'
for puerto in 23306 43306; do
  mariadb -h127.0.0.1 -P$puerto -uapp.usuario -p'<DB_PASSWORD>' -N -e "SELECT ruta FROM intranet.rutas WHERE ruta LIKE '/%'" 2>/dev/null
done | sort -u | while read -r ruta; do
  mkdir -p "$ruta"; chgrp sftpdocs "$ruta"; chmod 2775 "$ruta"
done
mkdir -p /run/sshd
ssh-keygen -A >/dev/null
if ! (exec 3<>/dev/tcp/127.0.0.1/222) 2>/dev/null; then
  /usr/sbin/sshd -p 222 -o PasswordAuthentication=yes -o KbdInteractiveAuthentication=yes
fi
