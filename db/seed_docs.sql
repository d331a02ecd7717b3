-- Semilla de documentos y correo: los datos de un empleado en la solicitud
-- 91001, sobre los que las pruebas de DocumentosTests suben, adjuntan, ven y envían documentos (no
-- hay fila en cptcn_altasbajas_solicitud: esa solicitud no sale en las pantallas de Altas y Bajas).
INSERT IGNORE INTO empleados (cod_empleado, apellidos, nombre, dni, dni_num, dni_letra, cod_empleado_creacion) VALUES
 (91001, 'PRUEBA DOCUMENTOS', 'LUCIA', '91001001T', '91001001', 'T', 1);
INSERT IGNORE INTO cptcn_altasbajas_solicitud_datos (id_dato_solicitud_altabaja, id_solicitud_altabaja, cod_empleado, nombre, nif, e_crear) VALUES
 (91001, 91001, 91001, 'PRUEBA DOCUMENTOS, LUCIA', '91001001T', 1);

-- Ver un documento de altas/bajas (Enviar_email.ver_documento) toma su carpeta del gestor
-- documental por tipo de fichero: los tipos de las solicitudes van a documentos_altasbajas (ruta 1).
INSERT IGNORE INTO gestorDocumental_gestion_upload (id_gestordocumental, id_tipo_fichero, documento, tabla_upload, id_ruta) VALUES
 (91001, 90, 'DNI', 'documentos_altasbajas_uploads', 1),
 (91002, 91, 'Contrato', 'documentos_altasbajas_uploads', 1),
 (91003, 92, 'Finiquito', 'documentos_altasbajas_uploads', 1),
 (91004, 97, 'Permiso de trabajo', 'documentos_altasbajas_uploads', 1);
