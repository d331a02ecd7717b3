-- Bajas: trabajadores y usuario propios, ids 97000-97999. Idempotente.
-- 97000 = administrativo con "Acceso" y "Altas y Bajas" (sin "Gestor Central"), contrato en MADRID CENTRO.
-- 97001, 97002 = trabajadores con el último contrato en MADRID CENTRO (centro 1).
-- 97003 = trabajador con el último contrato en BARCELONA PUERTO (centro 2): línea rechazada.
SET NAMES utf8mb4;

INSERT IGNORE INTO empleados (cod_empleado, cod_RRHH, apellidos, nombre, dni_num, dni_letra, num_seg_soc, f_nacimiento, sexo,
  nacionalidad, delegacion_domicilio, delegacion_por_defecto, oficio, categoria_tipo, id_origen, cod_empleado_creacion) VALUES
 (97000, 'RH97000', 'ADMIN BAJAS', 'ROSA', '97000000', 'A', '289700000000', '1984-02-10', 'M', 'ESPAÑOLA', 'MADRID', 'MADRID', 'ADMINISTRATIVO', 'ESTRUCTURA', 1, 1),
 (97001, 'RH97001', 'BAJA PRIMERO', 'ANTONIO', '97000001', 'B', '289700000001', '1979-05-03', 'H', 'ESPAÑOLA', 'MADRID', 'MADRID', 'SOLDADOR', 'OBRA', 1, 1),
 (97002, 'RH97002', 'BAJA SEGUNDO', 'LUCIA', '97000002', 'C', '289700000002', '1991-10-21', 'M', 'ESPAÑOLA', 'MADRID', 'MADRID', 'AYUDANTE', 'OBRA', 1, 1),
 (97003, 'RH97003', 'BAJA OTRO CENTRO', 'MARCOS', '97000003', 'D', '289700000003', '1987-12-30', 'H', 'ESPAÑOLA', 'BARCELONA', 'BARCELONA', 'TUBERO', 'OBRA', 1, 1);

INSERT IGNORE INTO historico_contratos (id_historico_contrato, cod_empleado, id_centro_cotizacion, f_alta, f_baja, f_alta_contrato, id_contrato, objeto_contrato, oficio_gestoria, categoria_gestoria) VALUES
 (97000, 97000, 1, '2020-02-01', NULL, '2020-02-01', '100', 'Indefinido estructura', 'ADMINISTRATIVO', 'OFICINA'),
 (97001, 97001, 1, DATE_SUB(CURDATE(), INTERVAL 300 DAY), NULL, DATE_SUB(CURDATE(), INTERVAL 300 DAY), '401', 'Obra parada refineria', 'OFICIAL 1ª', 'SOLDADOR'),
 (97002, 97002, 1, DATE_SUB(CURDATE(), INTERVAL 150 DAY), NULL, DATE_SUB(CURDATE(), INTERVAL 150 DAY), '402', 'Obra parada refineria', 'AYUDANTE', 'GENERAL'),
 (97003, 97003, 2, DATE_SUB(CURDATE(), INTERVAL 200 DAY), NULL, DATE_SUB(CURDATE(), INTERVAL 200 DAY), '401', 'Mantenimiento puerto', 'OFICIAL 1ª', 'TUBERO');

-- (tabla sin clave: solo si el trabajador aún no tiene fila)
INSERT INTO excel_empleados_categoria_superior (id_empleado, id_puesto, puesto_solvirel, categoria_n, oficio_n, profesion_n, especialidad_n)
 SELECT v.* FROM (SELECT 97001 AS id_empleado, 1 AS id_puesto, 'OFICIAL 1ª SOLDADOR' AS puesto_solvirel, 'OFICIAL 1ª' AS categoria_n, 'SOLDADOR' AS oficio_n, 'METAL' AS profesion_n, 'SOLDADURA' AS especialidad_n
  UNION ALL SELECT 97002, 3, 'AYUDANTE', 'AYUDANTE', 'AYUDANTE', 'METAL', 'GENERAL') AS v
 WHERE NOT EXISTS (SELECT 1 FROM excel_empleados_categoria_superior AS x WHERE x.id_empleado = v.id_empleado);

INSERT IGNORE INTO cptcn_permisos_empleado (id_permiso_empleado, id_permiso, cod_empleado, acceso, e_crear) VALUES
 (97000, 1, 97000, '1', 1),
 (97001, 8, 97000, '1', 1);
