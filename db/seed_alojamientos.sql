-- Semilla de Alojamientos (ids 93000-93999), cargada por db/start.sh después de
-- seed.sql. Idempotente: INSERT IGNORE.
SET NAMES utf8mb4;

-- Hotel con los cuatro tipos de habitación que pinta el panel (DUI, DOBLE, TRIPLE, APARTAMENTO),
-- cada uno con su precio en vigor.
INSERT IGNORE INTO cptcn_hoteles (id_hotel, cod_hotel, direccion, poblacion, codigo_postal, provincia, comunidad_autonoma, pais, destino,
  e_mail, telefono, contacto, observaciones, coordenadas, id_cliente, e_crear, f_crear) VALUES
 (93001, 'HOTEL PRUEBAS ALOJ', 'Avenida de Sevilla 3', 'Sevilla', '41001', 'Sevilla', 'Andalucía', 'España', 'SEVILLA',
  'reservas@hotelpruebas.example', '950000003', 'Lucía', NULL, '37.3886,-5.9823', 1, 1, NOW());
INSERT IGNORE INTO cptcn_tipos_habitacion (id_tipo_habitacion, id_hotel, id_tipo_habitacion_pax, e_crear, f_crear) VALUES
 (93001, 93001, 1, 1, DATE_SUB(NOW(), INTERVAL 30 DAY)), (93002, 93001, 2, 1, DATE_SUB(NOW(), INTERVAL 30 DAY)),
 (93003, 93001, 3, 1, DATE_SUB(NOW(), INTERVAL 30 DAY)), (93004, 93001, 4, 1, DATE_SUB(NOW(), INTERVAL 30 DAY));
INSERT IGNORE INTO cptcn_tipos_habitacion_precio (id_tipo_habitacion_precio, id_tipo_habitacion, precio, e_crear, f_crear) VALUES
 (93001, 93001, 50.00, 1, DATE_SUB(NOW(), INTERVAL 30 DAY)), (93002, 93002, 68.00, 1, DATE_SUB(NOW(), INTERVAL 30 DAY)),
 (93003, 93003, 90.00, 1, DATE_SUB(NOW(), INTERVAL 30 DAY)), (93004, 93004, 110.00, 1, DATE_SUB(NOW(), INTERVAL 30 DAY));

-- Alojamiento requerido de un empleado del proceso 1, pendiente de reserva (id_reserva NULL): la
-- reserva que lo cubre lo enlaza.
INSERT IGNORE INTO cptcn_hotel_requeridos (id_hotel_requerido, cod_empleado, id_proceso_seleccion, id_asunto, id_reserva, inicio, fin, e_crear, f_crear) VALUES
 (93001, 1001, 1, 1, NULL, '2031-03-02', '2031-03-09', 1, NOW());

-- Dos empleados de alta (empresa 100) para las pruebas de alojamientos y cierre mensual; 93002 es
-- además directivo (baja definitiva de causa 6), para la lista "Directivos".
INSERT IGNORE INTO empleados (cod_empleado, cod_RRHH, apellidos, nombre, dni, dni_num, dni_letra, num_seg_soc, f_nacimiento, sexo,
  nacionalidad, tlf_personal_1, delegacion_domicilio, delegacion_por_defecto, oficio, categoria_tipo, id_origen, cod_empleado_creacion) VALUES
 (93001, 'RH93001', 'ALOJ PRUEBA UNO', 'EVA', '93001001A', '93001001', 'A', '289300100101', '1987-05-10', 'M',
  'ESPAÑOLA', '693001001', 'SEVILLA', 'SEVILLA', 'SOLDADOR', 'OBRA', 1, 1),
 (93002, 'RH93002', 'ALOJ PRUEBA DOS', 'LUIS', '93002002B', '93002002', 'B', '289300200202', '1970-02-20', 'H',
  'ESPAÑOLA', '693002002', 'MADRID', 'MADRID', 'JEFE DE OBRA', 'ESTRUCTURA', 1, 1);
INSERT IGNORE INTO historico_contratos (id_historico_contrato, cod_empleado, id_centro_cotizacion, f_alta, f_baja, f_alta_contrato, id_contrato, objeto_contrato, oficio_gestoria, categoria_gestoria) VALUES
 (93001, 93001, 3, '2025-01-07', NULL, '2025-01-07', '401', 'Obra pruebas alojamiento', 'OFICIAL 1ª', 'SOLDADOR'),
 (93002, 93002, 1, '2020-03-02', NULL, '2020-03-02', '100', 'Indefinido estructura', 'JEFE', 'OBRA');
INSERT IGNORE INTO cptcn_bajasdefinitivas (id_bajadefinitiva, cod_empleado, id_causa, e_crear, f_crear) VALUES
 (93002, 93002, 6, 1, NOW());
