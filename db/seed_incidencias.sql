-- Filas de semilla de Incidencias y Puntuaciones (ids 95000-95999).
-- db/start.sh lo carga después de seed.sql. Idempotente (INSERT IGNORE).
--   95001: empleada a la que se abren incidencias y "No contratar" (baja definitiva).
--   95002, 95003: trabajadores del proceso 95001 (asunto 95001) que se puntúan.
--   95004, 95005: mandos con contrato en vigor (salen en los desplegables de mando).
--   Asunto 95001 'Abierto' con su proceso 95001 (no visible en la lista de procesos) y el mando
--   95004 ya dado de alta para ese asunto (cptcn_puntuaciones_mandos 95001).

SET NAMES utf8mb4;

INSERT IGNORE INTO empleados (cod_empleado, cod_RRHH, apellidos, nombre, dni_num, dni_letra, f_nacimiento, sexo, nacionalidad,
  delegacion_domicilio, delegacion_por_defecto, oficio, categoria_tipo, id_origen, cod_empleado_creacion) VALUES
 (95001, 'RH95001', 'PRUEBAS INCIDENCIAS', 'EVA', '95001001', 'A', '1986-02-11', 'M', 'ESPAÑOLA', 'MADRID', 'MADRID', 'SOLDADOR', 'OBRA', 1, 1),
 (95002, 'RH95002', 'PUNTUADO PRIMERO', 'RAUL', '95002002', 'B', '1984-05-03', 'H', 'ESPAÑOLA', 'MADRID', 'MADRID', 'SOLDADOR', 'OBRA', 1, 1),
 (95003, 'RH95003', 'PUNTUADO SEGUNDO', 'LUCIA', '95003003', 'C', '1991-09-21', 'M', 'ESPAÑOLA', 'MADRID', 'MADRID', 'AYUDANTE', 'OBRA', 1, 1),
 (95004, 'RH95004', 'MANDO PUNTUACIONES', 'TOMAS', '95004004', 'D', '1970-12-01', 'H', 'ESPAÑOLA', 'MADRID', 'MADRID', 'ENCARGADO', 'OBRA', 1, 1),
 (95005, 'RH95005', 'MANDO NUEVO', 'SARA', '95005005', 'E', '1979-03-30', 'M', 'ESPAÑOLA', 'MADRID', 'MADRID', 'ENCARGADO', 'OBRA', 1, 1);

INSERT IGNORE INTO historico_contratos (id_historico_contrato, cod_empleado, id_centro_cotizacion, f_alta, f_baja, f_alta_contrato, id_contrato, objeto_contrato, oficio_gestoria, categoria_gestoria) VALUES
 (95001, 95001, 1, DATE_SUB(CURDATE(), INTERVAL 90 DAY), NULL, DATE_SUB(CURDATE(), INTERVAL 90 DAY), '401', 'Obra pruebas', 'OFICIAL 1ª', 'SOLDADOR'),
 (95002, 95002, 1, DATE_SUB(CURDATE(), INTERVAL 60 DAY), NULL, DATE_SUB(CURDATE(), INTERVAL 60 DAY), '401', 'Obra pruebas', 'OFICIAL 1ª', 'SOLDADOR'),
 (95003, 95003, 1, DATE_SUB(CURDATE(), INTERVAL 60 DAY), NULL, DATE_SUB(CURDATE(), INTERVAL 60 DAY), '401', 'Obra pruebas', 'AYUDANTE', 'GENERAL'),
 (95004, 95004, 1, '2016-04-01', NULL, '2016-04-01', '100', 'Indefinido', 'ENCARGADO', 'OBRA'),
 (95005, 95005, 1, '2017-09-01', NULL, '2017-09-01', '100', 'Indefinido', 'ENCARGADO', 'OBRA');

INSERT IGNORE INTO asuntos (id_asunto, asunto, estado_asunto_libro, id_delegacion_libro_asuntos) VALUES
 (95001, 'OBRA PRUEBAS PUNTUACIONES', 'Abierto', 1);

INSERT IGNORE INTO cptcn_proceso_seleccion (id_proceso_seleccion, cod_proceso_seleccion, id_asunto, visible, e_crear, f_crear) VALUES
 (95001, 'PRUEBAS PUNTUACIONES', 95001, '0', 1, NOW());

INSERT IGNORE INTO cptcn_listados (id_listado, id_proceso_seleccion, cod_empleado, id_categoria, inicio, fin, e_crear, f_crear) VALUES
 (95001, 95001, 95002, 1, DATE_SUB(CURDATE(), INTERVAL 30 DAY), DATE_ADD(CURDATE(), INTERVAL 30 DAY), 1, NOW()),
 (95002, 95001, 95003, 4, DATE_SUB(CURDATE(), INTERVAL 30 DAY), DATE_ADD(CURDATE(), INTERVAL 30 DAY), 1, NOW());

INSERT IGNORE INTO cptcn_puntuaciones_mandos (id_puntuacion_mando, id_asunto, mando, id_tipo_obra, e_crear, f_crear) VALUES
 (95001, 95001, 95004, 2, 1, NOW());
