-- Semilla de las pruebas de Altas (ids 96000-96999). Idempotente.
-- Dos empleados con código, contrato en MADRID CENTRO y datos completos para añadirlos a una
-- solicitud de alta; el primero con categoría superior registrada (OFICIAL 1ª SOLDADOR).
-- El administrativo de delegación (sin "Gestor Central") es el usuario 3 de db/seed.sql.
-- 96004: con "Acceso" pero sin "Altas y Bajas".
SET NAMES utf8mb4;

INSERT IGNORE INTO empleados (cod_empleado, cod_RRHH, apellidos, nombre, dni, dni_x, dni_num, dni_letra, num_seg_soc, f_nacimiento,
  sexo, nacionalidad, delegacion_domicilio, oficio, id_origen, cod_empleado_creacion) VALUES
 (96001, 'RH96001', 'ALTAS PRUEBA', 'PRIMERO', '96000001W', NULL, '96000001', 'W', '289600000101', '1988-02-10', 'H', 'ESPAÑOLA', 'MADRID', 'SOLDADOR', 1, 1),
 (96002, 'RH96002', 'ALTAS PRUEBA', 'SEGUNDO', '96000002A', NULL, '96000002', 'A', '289600000202', '1991-06-21', 'M', 'ESPAÑOLA', 'MADRID', 'AYUDANTE', 1, 1),
 (96004, 'RH96004', 'SIN PERMISO ALTAS', 'CUARTO', '96000004M', NULL, '96000004', 'M', '289600000404', '1979-11-30', 'H', 'ESPAÑOLA', 'MADRID', 'ADMINISTRATIVO', 1, 1);

INSERT IGNORE INTO historico_contratos (id_historico_contrato, cod_empleado, id_centro_cotizacion, f_alta, f_baja, f_alta_contrato, id_contrato, objeto_contrato, oficio_gestoria, categoria_gestoria) VALUES
 (96001, 96001, 1, '2024-01-08', '2024-06-30', '2024-01-08', '401', 'Obra anterior', 'OFICIAL 1ª', 'SOLDADOR'),
 (96002, 96002, 1, '2024-02-05', '2024-05-31', '2024-02-05', '401', 'Obra anterior', 'AYUDANTE', 'GENERAL');

INSERT IGNORE INTO cptcn_permisos_empleado (id_permiso_empleado, id_permiso, cod_empleado, acceso, e_crear) VALUES
 (96003, 1, 96004, '1', 1);

-- Esta tabla no tiene clave: se inserta solo si falta.
INSERT INTO excel_empleados_categoria_superior (id_empleado, id_puesto, puesto_solvirel, categoria_n, oficio_n, profesion_n, especialidad_n)
 SELECT 96001, 1, 'OFICIAL 1ª SOLDADOR', 'OFICIAL 1ª', 'SOLDADOR', 'METAL', 'SOLDADURA' FROM DUAL
 WHERE NOT EXISTS (SELECT 1 FROM excel_empleados_categoria_superior WHERE id_empleado = 96001);

