-- Semilla de cursos y formación (ids 94000-94999). Idempotente: se carga
-- después de seed.sql y se puede volver a aplicar en vivo en los dos puertos.
--   Cursos: 94000 TIG (1 año), 94001 TIG avanzado (compatible con 94000), 94002 andamios (3 años),
--           94003 caducado (f_fin_vigencia pasada).
--   Empleados 94000-94004 con contrato. Subidas de cursos: 94000 TIG validada y reciente,
--   94001 TIG avanzado validada (vence dentro del proceso), 94003 TIG validada y vencida,
--   94004 TIG sin validar (id_estado 1).
--   Proceso de selección 94000 (asunto 1) con inicio/fin y los candidatos 94000-94003.
--   Configuraciones genéricas 94000 (andamios y TIG) y 94001 (sin cursos); rol 94000.

INSERT IGNORE INTO empleados (cod_empleado, cod_RRHH, apellidos, nombre, dni, dni_num, dni_letra, num_seg_soc, f_nacimiento, sexo,
  nacionalidad, delegacion_domicilio, delegacion_por_defecto, oficio, categoria_tipo, id_origen, cod_empleado_creacion) VALUES
 (94000, 'RH94000', 'CURSOS PRUEBA', 'ALBA', '94000000A', '94000000', 'A', '289400000001', '1984-02-10', 'M', 'ESPAÑOLA', 'MADRID', 'MADRID', 'SOLDADOR', 'OBRA', 1, 1),
 (94001, 'RH94001', 'CURSOS PRUEBA', 'BRUNO', '94000001B', '94000001', 'B', '289400000002', '1986-06-21', 'H', 'ESPAÑOLA', 'MADRID', 'MADRID', 'SOLDADOR', 'OBRA', 1, 1),
 (94002, 'RH94002', 'CURSOS PRUEBA', 'CARLA', '94000002C', '94000002', 'C', '289400000003', '1991-09-03', 'M', 'ESPAÑOLA', 'MADRID', 'MADRID', 'AYUDANTE', 'OBRA', 1, 1),
 (94003, 'RH94003', 'CURSOS PRUEBA', 'DAVID', '94000003D', '94000003', 'D', '289400000004', '1979-12-30', 'H', 'ESPAÑOLA', 'MADRID', 'MADRID', 'SOLDADOR', 'OBRA', 1, 1),
 (94004, 'RH94004', 'CURSOS PRUEBA', 'ELENA', '94000004E', '94000004', 'E', '289400000005', '1988-04-15', 'M', 'ESPAÑOLA', 'MADRID', 'MADRID', 'SOLDADOR', 'OBRA', 1, 1);

INSERT IGNORE INTO historico_contratos (id_historico_contrato, cod_empleado, id_centro_cotizacion, f_alta, f_baja, f_alta_contrato, id_contrato, objeto_contrato, oficio_gestoria, categoria_gestoria) VALUES
 (94000, 94000, 1, DATE_SUB(CURDATE(), INTERVAL 500 DAY), NULL, DATE_SUB(CURDATE(), INTERVAL 500 DAY), '401', 'Obra', 'OFICIAL 1ª', 'SOLDADOR'),
 (94001, 94001, 1, DATE_SUB(CURDATE(), INTERVAL 500 DAY), NULL, DATE_SUB(CURDATE(), INTERVAL 500 DAY), '401', 'Obra', 'OFICIAL 1ª', 'SOLDADOR'),
 (94002, 94002, 1, DATE_SUB(CURDATE(), INTERVAL 500 DAY), NULL, DATE_SUB(CURDATE(), INTERVAL 500 DAY), '401', 'Obra', 'AYUDANTE', 'GENERAL'),
 (94003, 94003, 1, DATE_SUB(CURDATE(), INTERVAL 500 DAY), NULL, DATE_SUB(CURDATE(), INTERVAL 500 DAY), '401', 'Obra', 'OFICIAL 1ª', 'SOLDADOR'),
 (94004, 94004, 1, DATE_SUB(CURDATE(), INTERVAL 500 DAY), NULL, DATE_SUB(CURDATE(), INTERVAL 500 DAY), '401', 'Obra', 'OFICIAL 1ª', 'SOLDADOR');

INSERT IGNORE INTO cursos (id_curso, curso, descripcion, siglas, horas_duracion, nombre_mostrar, observaciones, f_ini_vigencia, f_fin_vigencia,
  id_delegacion, id_cliente, id_periodo_validez, id_curso_reemplaza, id_tipo_curso, fh_creacion, cod_empleado_creacion) VALUES
 (94000, 'CURSO PRUEBA SOLDADURA TIG', 'Soldadura TIG', 'TIG', 40, 'TIG PRUEBA', NULL, '2024-01-01', NULL, NULL, NULL, 1, NULL, 2, NOW(), 1),
 (94001, 'CURSO PRUEBA TIG AVANZADO', 'Soldadura TIG avanzada', 'TIGA', 60, 'TIG AVANZADO PRUEBA', NULL, '2024-01-01', NULL, NULL, NULL, 1, NULL, 2, NOW(), 1),
 (94002, 'CURSO PRUEBA ANDAMIOS', 'Montaje de andamios', 'AND', 20, 'ANDAMIOS PRUEBA', NULL, '2024-01-01', NULL, NULL, NULL, 2, NULL, 1, NOW(), 1),
 (94003, 'CURSO PRUEBA CADUCADO', 'Curso ya sin vigencia', 'CAD', 10, 'CADUCADO PRUEBA', NULL, '2019-01-01', '2020-12-31', NULL, NULL, 1, NULL, 1, NOW(), 1);

-- Sin clave primaria: se inserta solo lo que falta.
INSERT INTO cptcn_formacion_cursos_compatibles (id_curso, concatenar, id_compatible)
SELECT n.id_curso, n.concatenar, n.id_compatible FROM (
  SELECT 94000 AS id_curso, '94000,94001' AS concatenar, 94001 AS id_compatible UNION ALL
  SELECT 94001, '94000,94001', 94000 UNION ALL
  SELECT 94002, '94002', 94002 UNION ALL
  SELECT 94003, '94003', 94003) AS n
WHERE NOT EXISTS (SELECT 1 FROM cptcn_formacion_cursos_compatibles AS c WHERE c.id_curso = n.id_curso);

INSERT IGNORE INTO uploads (id_upload, nombre_fichero, extension, id_estado, id_empleado_upload, fh_upload, tam_bytes, hash, id_tipo_fichero) VALUES
 (94000, 'tig_alba', 'pdf', 3, 1, NOW(), 1024, 'd41d8cd98f00b204e9800998ecf84270', 68),
 (94001, 'tig_avanzado_bruno', 'pdf', 3, 1, NOW(), 1024, 'd41d8cd98f00b204e9800998ecf84271', 68),
 (94003, 'tig_david', 'pdf', 3, 1, NOW(), 1024, 'd41d8cd98f00b204e9800998ecf84273', 68),
 (94004, 'tig_elena_sin_validar', 'pdf', 1, 1, NOW(), 1024, 'd41d8cd98f00b204e9800998ecf84274', 68);

INSERT INTO empleados_uploads_cursos (id_empleado, id_upload, id_curso, f_realizacion)
SELECT n.id_empleado, n.id_upload, n.id_curso, n.f_realizacion FROM (
  SELECT 94000 AS id_empleado, 94000 AS id_upload, 94000 AS id_curso, DATE_SUB(CURDATE(), INTERVAL 10 DAY) AS f_realizacion UNION ALL
  SELECT 94001, 94001, 94001, DATE_SUB(CURDATE(), INTERVAL 300 DAY) UNION ALL
  SELECT 94003, 94003, 94000, DATE_SUB(CURDATE(), INTERVAL 400 DAY) UNION ALL
  SELECT 94004, 94004, 94000, DATE_SUB(CURDATE(), INTERVAL 10 DAY)) AS n
WHERE NOT EXISTS (SELECT 1 FROM empleados_uploads_cursos AS u WHERE u.id_upload = n.id_upload);

INSERT IGNORE INTO cptcn_proceso_seleccion (id_proceso_seleccion, cod_proceso_seleccion, id_asunto, visible, e_crear, f_crear) VALUES
 (94000, 'PROCESO PRUEBA CURSOS', 1, '1', 1, NOW());
-- Características 1 (inicio) y 2 (fin): el proceso empieza dentro de 30 días y acaba a los 120.
INSERT IGNORE INTO cptcn_datos_caracteristicas_proceso_seleccion (id_datos_caracteristicas_proceso_seleccion, id_proceso_seleccion, id_caracteristica, id_valor, valor, e_crear, f_crear) VALUES
 (94000, 94000, 1, 0, DATE_FORMAT(DATE_ADD(CURDATE(), INTERVAL 30 DAY), '%Y-%m-%d'), 1, NOW()),
 (94001, 94000, 2, 0, DATE_FORMAT(DATE_ADD(CURDATE(), INTERVAL 120 DAY), '%Y-%m-%d'), 1, NOW());
INSERT IGNORE INTO cptcn_listados (id_listado, id_proceso_seleccion, id_estructura, cod_empleado, id_subcapitulo, id_categoria, id_turno,
  inicio, fin, confirmado, zona, e_crear, f_crear) VALUES
 (94000, 94000, NULL, 94000, 5, 1, 1, DATE_ADD(CURDATE(), INTERVAL 30 DAY), DATE_ADD(CURDATE(), INTERVAL 120 DAY), 'Confirmado', 'ZONA A', 1, NOW()),
 (94001, 94000, NULL, 94001, 5, 1, 1, DATE_ADD(CURDATE(), INTERVAL 30 DAY), DATE_ADD(CURDATE(), INTERVAL 120 DAY), 'Confirmado', 'ZONA A', 1, NOW()),
 (94002, 94000, NULL, 94002, 5, 4, 1, DATE_ADD(CURDATE(), INTERVAL 30 DAY), DATE_ADD(CURDATE(), INTERVAL 120 DAY), 'Confirmado', 'ZONA A', 1, NOW()),
 (94003, 94000, NULL, 94003, 5, 1, 1, DATE_ADD(CURDATE(), INTERVAL 30 DAY), DATE_ADD(CURDATE(), INTERVAL 120 DAY), 'Confirmado', 'ZONA A', 1, NOW());

INSERT IGNORE INTO cptcn_formacion_configuracion_generica (id_formacion_configuracion_generica, cod_formacion_configuracion_generica, visible, e_crear, f_crear) VALUES
 (94000, 'CONF PRUEBA ANDAMIOS', '1', 1, NOW()), (94001, 'CONF PRUEBA VACIA', '1', 1, NOW());
INSERT IGNORE INTO cptcn_formacion_configuracion_generica_cursos (id_formacion_configuracion_generica_curso, id_formacion_configuracion_generica, id_curso, e_crear, f_crear) VALUES
 (94000, 94000, 94002, 1, NOW()), (94001, 94000, 94000, 1, NOW());
INSERT IGNORE INTO cptcn_formacion_roles (id_formacion_rol, cod_formacion_rol) VALUES (94000, 'ROL PRUEBA CURSOS');
