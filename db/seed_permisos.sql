-- Semilla de Permisos, Block de notas y Consultas de llamadas (ids
-- 98000-98999). Idempotente: se carga después de seed.sql y se puede volver a aplicar en vivo en
-- los dos puertos.
--   Empleado 98000, sin contrato (el buscador del Block de notas lista todos los empleados): el de
--   las notas y el CV.
--   Llamada 98000 a ese empleado con disponibilidad (característica 10 de Consultas_llamadas) y
--   "volver a llamar" (14, dd-mm-aaaa) el día de la carga: sale con los filtros Disponible y
--   Volver a llamar y en los correos "volver a llamar" del día y de la semana.

INSERT IGNORE INTO empleados (cod_empleado, cod_RRHH, apellidos, nombre, dni, dni_num, dni_letra, f_nacimiento, sexo,
  nacionalidad, tlf_personal_1, delegacion_domicilio, delegacion_por_defecto, oficio, categoria_tipo, id_origen, cod_empleado_creacion) VALUES
 (98000, 'RH98000', 'NOTAS PRUEBA', 'MARTA', '98000000K', '98000000', 'K', '1987-05-12', 'M',
  'ESPAÑOLA', '698000000', 'MADRID', 'MADRID', 'SOLDADOR', 'OBRA', 1, 1);

INSERT IGNORE INTO cptcn_conversacion (id_conversacion, cod_empleado, id_proceso_seleccion, id_asunto, e_crear, f_crear) VALUES
 (98000, 98000, 1, 1, 1, NOW());
INSERT INTO cptcn_datos_caracteristicas_conversacion (id_conversacion, id_caracteristica, id_valor, valor, e_crear, f_crear)
 SELECT 98000, n.id, n.id, n.valor, 1, NOW() FROM (
   SELECT 8 AS id, 'Disponible para la parada, volver a llamar hoy' AS valor
   UNION ALL SELECT 10, DATE_FORMAT(CURDATE(), '%d-%m-%Y')
   UNION ALL SELECT 14, DATE_FORMAT(CURDATE(), '%d-%m-%Y')) AS n
 WHERE NOT EXISTS (SELECT 1 FROM cptcn_datos_caracteristicas_conversacion AS d WHERE d.id_conversacion = 98000 AND d.id_caracteristica = n.id);
