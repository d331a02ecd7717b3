#!/bin/bash
# SFTP local para el programa: openssh-server de Debian en el puerto 222 con las dos cuentas que
# nombra el código (Clase_VisorPDF y Visor: usuario_sftp; Enviar_email: SFTP_USER), que comparten
# la carpeta de inicio /srv/documentos (grupo sftpdocs). Las rutas de la tabla `rutas` son relativas
# (documentos_altasbajas, documentos_empleados): se crean ahí, así lo que sube una cuenta lo
# descarga la otra. Una ruta absoluta se crea tal cual. Se puede ejecutar varias veces.
set -e
RAIZ=/srv/documentos
getent group sftpdocs >/dev/null || groupadd sftpdocs
mkdir -p "$RAIZ"; chgrp sftpdocs "$RAIZ"; chmod 2775 "$RAIZ"
crear_usuario() {
  id "$1" >/dev/null 2>&1 || useradd --badname -M -d "$RAIZ" -s /bin/bash "$1"
  local viejo; viejo=$(getent passwd "$1" | cut -d: -f6)
  if [ "$viejo" != "$RAIZ" ]; then
    # lo que ya se hubiera subido a la carpeta de inicio anterior pasa a la compartida
    [ -d "$viejo" ] && find "$viejo" -mindepth 1 -maxdepth 1 ! -name '.*' -exec cp -an {} "$RAIZ/" \;
    usermod -d "$RAIZ" "$1"
  fi
  echo "$1:$2" | chpasswd
  usermod -aG sftpdocs "$1"
}
crear_usuario usuario_sftp '<SFTP_PASSWORD>'
crear_usuario SFTP_USER 'SFTP_PASSWORD'
for puerto in 23306 43306; do
  mariadb -h127.0.0.1 -P$puerto -uapp.usuario -p'<DB_PASSWORD>' -N -e "SELECT ruta FROM intranet.rutas" 2>/dev/null || true
done | sort -u | while read -r ruta; do
  case "$ruta" in /*) carpeta=$ruta ;; *) carpeta=$RAIZ/$ruta ;; esac
  mkdir -p "$carpeta"; chgrp sftpdocs "$carpeta"; chmod 2775 "$carpeta"
done
mkdir -p /run/sshd
ssh-keygen -A >/dev/null
if ! (exec 3<>/dev/tcp/127.0.0.1/222) 2>/dev/null; then
  /usr/sbin/sshd -p 222 -o PasswordAuthentication=yes -o KbdInteractiveAuthentication=yes </dev/null >/dev/null 2>&1
fi
