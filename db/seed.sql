-- Demo data for SeleccionPersonal (database `intranet`), loaded after db/schema.sql by db/start.sh.
-- Users: cod_empleado 1 demo@empresa.example holds every permission code; cod_empleado 2
-- sinacceso@empresa.example lacks "Acceso"; cod_empleado 3 administrativo@empresa.example is an
-- administrative user of the MADRID delegation ("Acceso" and "Altas y Bajas", no "Gestor Central").
-- Dates are relative to the load date.

SET NAMES utf8mb4;

-- ===================================================================== company structure
INSERT INTO empresas (id_empresa, empresa) VALUES
 (1, 'EMPRESA DEMO S.L.'), (3, 'EMPRESA DEMO PORTUGAL LDA');

INSERT INTO delegaciones (id_delegacion, delegacion, cod_delegacion_asuntos, id_empresa, cod_tipo, is_permitido_crear_asuntos) VALUES
 (1, 'MADRID', 'MAD', 1, 'Delegacion', 1),
 (2, 'BARCELONA', 'BCN', 1, 'Delegacion', 1),
 (3, 'SEVILLA', 'SEV', 1, 'Delegacion', 1),
 (4, 'LISBOA', 'LIS', 3, 'Delegacion', 1),
 (5, 'ANTIGUA VALENCIA', 'VAL', 1, 'Eliminada', 0);

INSERT INTO cuentas_cotizacion (id_cuenta_cotizacion, num_cuenta_cotizacion, cuenta_cotizacion, id_delegacion, id_empresa) VALUES
 (1, '28/1234567/01', 'MADRID 28/1234567/01', 1, 1),
 (2, '08/2345678/02', 'BARCELONA 08/2345678/02', 2, 1),
 (3, '41/3456789/03', 'SEVILLA 41/3456789/03', 3, 1),
 (4, 'PT/4567890/04', 'LISBOA PT/4567890/04', 4, 3);

-- cod_empresa 100 = Spain, 110 = Portugal
INSERT INTO centros_cotizacion (id_centro_cotizacion, centro_cotizacion, cod_empresa, id_cuenta_cotizacion) VALUES
 (1, 'MADRID CENTRO', 100, 1),
 (2, 'BARCELONA PUERTO', 100, 2),
 (3, 'SEVILLA CARTUJA', 100, 3),
 (4, 'LISBOA', 110, 4);

INSERT INTO centros_trabajo (id_centro_trabajo, centro_trabajo, cod_empresa) VALUES
 (1, 'REFINERIA NORTE', 100), (2, 'PUERTO BARCELONA', 100), (3, 'CENTRAL LISBOA', 110);

INSERT INTO clientes (id_cliente, cliente) VALUES
 (1, 'REFINERIAS DEL NORTE S.A.'), (2, 'AUTORIDAD PORTUARIA BCN'), (3, 'ENERGIAS DO TEJO');

-- Matters: GetAsuntos lists the 'Abierto' / 'Gastos Delegación' / 'Gastos Generales' ones.
INSERT INTO asuntos (id_asunto, asunto, estado_asunto_libro, id_delegacion_libro_asuntos) VALUES
 (1, 'PARADA REFINERIA NORTE', 'Abierto', 1),
 (2, 'MANTENIMIENTO PUERTO BCN', 'Abierto', 2),
 (3, 'GASTOS DELEGACION MADRID', 'Gastos Delegación', 1),
 (4, 'GASTOS GENERALES', 'Gastos Generales', 1),
 (5, 'OBRA CERRADA SEVILLA', 'Cerrado', 3);

INSERT INTO provincias2 (cod_prov, provincia, cod_com, cod_pais) VALUES
 ('28', 'Madrid', '13', 'ES'), ('08', 'Barcelona', '09', 'ES'), ('41', 'Sevilla', '01', 'ES');
INSERT INTO comunidades_autonomas2 (cod_com, comunidad_autonoma) VALUES
 ('13', 'Comunidad de Madrid'), ('09', 'Cataluña'), ('01', 'Andalucía');
INSERT INTO paises2 (cod_pais, pais) VALUES ('ES', 'España'), ('PT', 'Portugal');
INSERT INTO poblaciones2 (cod_prov, poblacion) VALUES
 ('28', 'Madrid'), ('28', 'Alcalá de Henares'), ('08', 'Barcelona'), ('08', 'El Prat de Llobregat'), ('41', 'Sevilla');

-- ===================================================================== lookups for employees
INSERT INTO emails_zimbra (id_email, email) VALUES
 (1, 'demo@empresa.example'), (2, 'sinacceso@empresa.example'), (3, 'administrativo@empresa.example');
INSERT INTO origenes_empleados (id_origen, origen) VALUES
 (1, 'Portal de empleo'), (2, 'Recomendación'), (6, 'Alta desde SeleccionPersonal');
INSERT INTO estados_civiles (id_estado_civil, estado_civil) VALUES (1, 'Soltero/a'), (2, 'Casado/a');
INSERT INTO tipo_vias (id_tipo_via, tipo_via) VALUES (1, 'Calle'), (2, 'Avenida');
INSERT INTO estudios (id_estudio, estudio) VALUES (1, 'ESO'), (2, 'Formación Profesional'), (3, 'Grado universitario');
INSERT INTO periodos_revision_RM (id_periodo_revision_RM, dias) VALUES (1, 365), (2, 730);
INSERT INTO lineas_telefonicas (id_linea, num_largo, num_corto) VALUES (1, '600100100', '1100'), (2, '600200200', '1200');

INSERT INTO excel_puestos_solvirel (id_puesto, puesto, rama, especialidad, grupo_categoria) VALUES
 (1, 'OFICIAL 1ª SOLDADOR', 'MECANICA', 'SOLDADURA', 'GRUPO 2'),
 (2, 'OFICIAL 1ª TUBERO', 'MECANICA', 'TUBERIA', 'GRUPO 2'),
 (3, 'AYUDANTE', 'MECANICA', 'GENERAL', 'GRUPO 4'),
 (4, 'ENCARGADO', 'MECANICA', 'SUPERVISION', 'GRUPO 1'),
 (5, 'TECNICO RRHH', 'ESTRUCTURA', 'RECURSOS HUMANOS', 'GRUPO 1');
INSERT INTO fr_ramas (rama) VALUES ('MECANICA'), ('ESTRUCTURA');
INSERT INTO fr_puestos (id_puesto, puesto, id_empleado, f_inicio, id_empleado_creacion, fh_creacion, is_activo) VALUES
 (1, 'OFICIAL 1ª SOLDADOR', NULL, NULL, NULL, NULL, 1),
 (2, 'OFICIAL 1ª TUBERO', NULL, NULL, NULL, NULL, 1),
 (3, 'AYUDANTE', NULL, NULL, NULL, NULL, 1),
 (4, 'ENCARGADO', NULL, NULL, NULL, NULL, 1),
 (5, 'TECNICO RRHH', NULL, NULL, NULL, NULL, 1);

-- ===================================================================== employees
-- 1 = demo user (all permissions), 2 = user without "Acceso", 3 = administrative user,
-- 1001.. = workers and candidates.
INSERT INTO empleados (cod_empleado, cod_RRHH, apellidos, nombre, dni, dni_x, dni_num, dni_letra, num_seg_soc, f_nacimiento, sexo,
  nacionalidad, email, email_personal, id_email, tlf_personal_1, tlf_personal_2, tlf_emergencia, delegacion_domicilio,
  delegacion_por_defecto, oficio, categoria_tipo, id_origen, observaciones, cod_empleado_creacion) VALUES
 (1, 'RH0001', 'DEMO USUARIO', 'ANA', '12345678Z', NULL, '12345678', 'Z', '281234567801', '1985-03-14', 'M', 'ESPAÑOLA',
  'demo@empresa.example', 'ana.demo@correo.example', 1, '600000001', NULL, NULL, 'MADRID', 'MADRID', 'TECNICO RRHH', 'ESTRUCTURA', 1, NULL, 1),
 (2, 'RH0002', 'SIN ACCESO PRUEBA', 'LUIS', '23456789D', NULL, '23456789', 'D', '281234567802', '1990-07-02', 'H', 'ESPAÑOLA',
  'sinacceso@empresa.example', NULL, 2, '600000002', NULL, NULL, 'MADRID', 'MADRID', 'ADMINISTRATIVO', 'ESTRUCTURA', 1, NULL, 1),
 (3, 'RH0003', 'ADMINISTRATIVO DELEGACION', 'EVA', '24681357B', NULL, '24681357', 'B', '281234567803', '1987-10-09', 'M', 'ESPAÑOLA',
  'administrativo@empresa.example', NULL, 3, '600000003', NULL, NULL, 'MADRID', 'MADRID', 'ADMINISTRATIVO', 'ESTRUCTURA', 1, NULL, 1),
 (1001, 'RH1001', 'GARCIA LOPEZ', 'JUAN', '34567890V', NULL, '34567890', 'V', '281111111101', '1980-01-20', 'H', 'ESPAÑOLA',
  NULL, 'juan.garcia@correo.example', NULL, '611000001', '911000001', '622000001', 'MADRID', 'MADRID', 'SOLDADOR', 'OBRA', 1, 'Disponible todo el año', 1),
 (1002, 'RH1002', 'MARTINEZ RUIZ', 'PEDRO', '45678901G', NULL, '45678901', 'G', '281111111102', '1978-11-05', 'H', 'ESPAÑOLA',
  NULL, 'pedro.martinez@correo.example', NULL, '611000002', NULL, NULL, 'BARCELONA', 'BARCELONA', 'TUBERO', 'OBRA', 2, NULL, 1),
 (1003, 'RH1003', 'SANCHEZ PEREZ', 'MARIA', '56789012B', NULL, '56789012', 'B', '281111111103', '1992-04-30', 'M', 'ESPAÑOLA',
  NULL, 'maria.sanchez@correo.example', NULL, '611000003', NULL, NULL, 'SEVILLA', 'SEVILLA', 'AYUDANTE', 'OBRA', 1, NULL, 1),
 (1004, 'RH1004', 'FERNANDEZ GIL', 'CARLOS', '67890123B', NULL, '67890123', 'B', '281111111104', '1975-09-12', 'H', 'ESPAÑOLA',
  NULL, 'carlos.fernandez@correo.example', NULL, '611000004', NULL, NULL, 'MADRID', 'MADRID', 'ENCARGADO', 'OBRA', 1, NULL, 1),
 (1005, 'RH1005', 'POPESCU', 'ION', 'X1234567L', 'X', '1234567', 'L', '281111111105', '1988-06-18', 'H', 'RUMANA',
  NULL, 'ion.popescu@correo.example', NULL, '611000005', NULL, NULL, 'BARCELONA', 'BARCELONA', 'SOLDADOR', 'OBRA', 2, 'Candidato sin contrato', 1),
 (1006, 'RH1006', 'SILVA COSTA', 'JOAO', '78901234X', NULL, '78901234', 'X', '281111111106', '1983-02-25', 'H', 'PORTUGUESA',
  NULL, 'joao.silva@correo.example', NULL, '611000006', NULL, NULL, 'LISBOA', 'LISBOA', 'TUBERO', 'OBRA', 1, NULL, 1);

-- Contracts: 1004 left (En Cartera), 1005 has none (Sin Histórico), 1006 is on the Portuguese company.
INSERT INTO historico_contratos (id_historico_contrato, cod_empleado, id_centro_cotizacion, f_alta, f_baja, f_alta_contrato, id_contrato, objeto_contrato, oficio_gestoria, categoria_gestoria) VALUES
 (1, 1, 1, '2015-01-07', NULL, '2015-01-07', '100', 'Indefinido estructura', 'TECNICO', 'RRHH'),
 (2, 2, 1, '2018-03-01', NULL, '2018-03-01', '100', 'Indefinido estructura', 'ADMINISTRATIVO', 'OFICINA'),
 (8, 3, 1, '2019-09-02', NULL, '2019-09-02', '100', 'Indefinido estructura', 'ADMINISTRATIVO', 'OFICINA'),
 (3, 1001, 1, DATE_SUB(CURDATE(), INTERVAL 400 DAY), NULL, DATE_SUB(CURDATE(), INTERVAL 400 DAY), '401', 'Obra parada refineria', 'OFICIAL 1ª', 'SOLDADOR'),
 (4, 1002, 2, DATE_SUB(CURDATE(), INTERVAL 200 DAY), NULL, DATE_SUB(CURDATE(), INTERVAL 200 DAY), '401', 'Mantenimiento puerto', 'OFICIAL 1ª', 'TUBERO'),
 (5, 1003, 3, DATE_SUB(CURDATE(), INTERVAL 100 DAY), DATE_ADD(CURDATE(), INTERVAL 60 DAY), DATE_SUB(CURDATE(), INTERVAL 100 DAY), '402', 'Obra Sevilla', 'AYUDANTE', 'GENERAL'),
 (6, 1004, 1, '2019-05-01', '2023-12-31', '2019-05-01', '401', 'Obra finalizada', 'ENCARGADO', 'OBRA'),
 (7, 1006, 4, DATE_SUB(CURDATE(), INTERVAL 300 DAY), NULL, DATE_SUB(CURDATE(), INTERVAL 300 DAY), '401', 'Obra Lisboa', 'OFICIAL 1ª', 'TUBERO');

INSERT INTO desglose_ficheros_excel (cod_empleado, f_alta, f_fin_contrato) VALUES
 (1003, DATE_SUB(CURDATE(), INTERVAL 100 DAY), DATE_ADD(CURDATE(), INTERVAL 60 DAY));

INSERT INTO empleados_dlg_gestion (id_empleado_dlg_gestion, id_empleado, id_delegacion, f_fin) VALUES
 (1, 1, 1, NULL), (2, 2, 1, NULL), (3, 1001, 1, NULL), (4, 1002, 2, NULL), (5, 3, 1, NULL);

INSERT INTO fr_hist_puestos_empleado (id_empleado, id_puesto, f_fin) VALUES
 (1, 5, NULL), (1001, 1, NULL), (1002, 2, NULL), (1003, 3, NULL), (1004, 4, NULL);

INSERT INTO excel_empleados_categoria_superior (id_empleado, id_puesto, puesto_solvirel, categoria_n, oficio_n, profesion_n, especialidad_n) VALUES
 (1001, 1, 'OFICIAL 1ª SOLDADOR', 'OFICIAL 1ª', 'SOLDADOR', 'METAL', 'SOLDADURA'),
 (1002, 2, 'OFICIAL 1ª TUBERO', 'OFICIAL 1ª', 'TUBERO', 'METAL', 'TUBERIA'),
 (1003, 3, 'AYUDANTE', 'AYUDANTE', 'AYUDANTE', 'METAL', 'GENERAL');

INSERT INTO historico_lineas_empleados (id_empleado, id_linea, f_inicio, f_fin) VALUES
 (1, 1, '2015-01-07', NULL), (1004, 2, '2019-05-01', NULL);

INSERT INTO empleados_uploads_RM (id_empleado, f_realizacion, f_vencimiento, id_periodo_rev) VALUES
 (1001, DATE_SUB(CURDATE(), INTERVAL 90 DAY), DATE_ADD(CURDATE(), INTERVAL 275 DAY), 1),
 (1002, DATE_SUB(CURDATE(), INTERVAL 500 DAY), DATE_SUB(CURDATE(), INTERVAL 135 DAY), 1);

-- ===================================================================== login and permissions
-- Laravel-style tables read by Panel_Inicio.recuperar_permisos (the old gestion permissions).
INSERT INTO permissions (id, slug) VALUES (1, 'seleccion-personal.ver');
INSERT INTO permission_user (user_id, permission_id) VALUES (1, 1);
INSERT INTO role_user (user_id, role_id) VALUES (1, 1);
INSERT INTO permission_role (role_id, permission_id) VALUES (1, 1);

-- Every code the program checks (cod_permiso must match exactly). Roots have id_padre NULL;
-- Permisos shows children with visible = 1 under their root.
INSERT INTO cptcn_permisos (id_permiso, cod_permiso, id_padre, visible, orden) VALUES
 (1, 'Acceso', NULL, 1, 1),
 (2, 'Procesos', NULL, 1, 2),
 (3, 'Generar estructura', 2, 1, 1),
 (4, 'Eliminar nodo', 2, 1, 2),
 (5, 'Ficha Individual', 2, 1, 3),
 (6, 'Ficha listado', 2, 1, 4),
 (7, 'Listado', 2, 1, 5),
 (8, 'Altas y Bajas', NULL, 1, 3),
 (9, 'Gestor Central', 8, 1, 1),
 (10, 'Alojamientos', NULL, 1, 4),
 (11, 'Consultar Personal Disponible', 10, 1, 1),
 (12, 'Vehiculos', NULL, 1, 5),
 (13, 'Cierre_mensual', NULL, 1, 6),
 (14, 'Configurador_cursos', NULL, 1, 7),
 (15, 'Crear_Modificar_Cursos', 14, 1, 1),
 (16, 'Excel', 14, 1, 2),
 (17, 'Solo_Vigentes', 14, 1, 3),
 (18, 'Buscar_Curso', 14, 1, 4),
 (19, 'Empleados_Curso', 14, 1, 5),
 (20, 'Configuracion_Generica', 14, 1, 6),
 (21, 'Formacion', NULL, 1, 8),
 (22, 'Ver procesos de seleccion', 21, 1, 1),
 (23, 'Eliminar curso formacion requerida', 21, 1, 2),
 (24, 'Desglose configuracion generica', 21, 1, 3),
 (25, 'Gestionar configuraciones genericas', 21, 1, 4),
 (26, 'Gestionar aplica a', 21, 1, 5),
 (27, 'Asignar_rol', 21, 1, 6),
 (28, 'Incidencias', NULL, 1, 9),
 (29, 'Tabla_incidencias', 28, 1, 1),
 (30, 'Generar_incidencias', 28, 1, 2),
 (31, 'Puntuaciones', NULL, 1, 10),
 (32, 'Ver puntuaciones', 31, 1, 1),
 (33, 'Generar puntuaciones', 31, 1, 2),
 (34, 'Generar Excel Punt', 31, 1, 3),
 (35, 'Importar Excel Punt', 31, 1, 4),
 (36, 'Generar Asunto y mando', 31, 1, 5),
 (37, 'Añadir Empleado Manualmente', 31, 1, 6),
 (38, 'Modificar Puntuaciones', 31, 1, 7),
 (39, 'Permisos', NULL, 1, 11),
 (40, 'BlockNotas', NULL, 1, 12),
 (41, 'Consultar Llamadas', NULL, 1, 13);

-- The demo user holds every code; the second user holds only "Procesos" (no "Acceso"); the
-- administrative user holds "Acceso" and "Altas y Bajas" but not "Gestor Central".
INSERT INTO cptcn_permisos_empleado (id_permiso, cod_empleado, acceso, e_crear)
 SELECT id_permiso, 1, '1', 1 FROM cptcn_permisos ORDER BY id_permiso;
INSERT INTO cptcn_permisos_empleado (id_permiso, cod_empleado, acceso, e_crear) VALUES (2, 2, '1', 1), (1, 3, '1', 1), (8, 3, '1', 1);

-- ===================================================================== main window menus
-- cargar_menu: one tab per cptcn_menu_principal_form row (ordinal order); each button of
-- cptcn_menu_submenu_form is named after addhandler_MouseClick, which SeleccionPersonal calls
-- through CallByName(Me, name, CallType.Get, sender, e). ordinal = column of the button, so it
-- runs 0, 1, 2... within a tab. tag_visibles '0' keeps the buttons enabled on every tab.
INSERT INTO cptcn_menu_principal_form (id_menu, cod_menu, ordinal, tag_visibles) VALUES
 (1, 'SELECCION', 1, '0'),
 (2, 'PERSONAL', 2, '0'),
 (3, 'ALOJAMIENTOS', 3, '0'),
 (4, 'FORMACION', 4, '0'),
 (5, 'ADMINISTRACION', 5, '0');

INSERT INTO cptcn_menu_submenu_form (id_menu, ordinal, addhandler_MouseClick, cod_submenu, tag, image_button) VALUES
 (1, 0, 'filtro_inicio', 'Procesos', '1', 'filtro'),
 (1, 1, 'crear_panel_submenu_sin_tabpage', 'Nuevo proceso', '1', 'mas1'),
 (1, 2, 'crear_panel_submenu_con_tabpage', 'Procesos por asunto', '1', 'multiple'),
 (1, 3, 'submenu_candidato', 'Candidatos', '2', 'lupa'),
 (1, 4, 'submenu_listado', 'Listado', '3', 'excel'),
 (2, 0, 'abrir_altas', 'Altas', '0', 'nuevo_empleado'),
 (2, 1, 'abrir_bajas', 'Bajas', '0', 'baja_empleado'),
 (2, 2, 'abrir_incidencias', 'Incidencias', '0', 'tarjeta_roja'),
 (2, 3, 'abrir_puntuaciones', 'Puntuaciones', '0', 'pulgarok'),
 (2, 4, 'abrir_blockk_notas', 'Bloc de notas', '0', 'notas'),
 (2, 5, 'abrir_consulta_llamadas', 'Llamadas', '0', 'play'),
 (3, 0, 'abrir_alojamientos', 'Alojamientos', '0', 'hotel'),
 (3, 1, 'abrir_consulta_reservas', 'Personal disponible', '0', 'ojo'),
 (3, 2, 'abrir_Vehiculos', 'Vehículos', '0', 'locomotora'),
 (3, 3, 'abrir_cierre_mensual', 'Cierre mensual', '0', 'dietas'),
 (4, 0, 'abrir_configurador_cursos', 'Configurador cursos', '0', 'cursos'),
 (4, 1, 'abrir_formacion', 'Formación', '0', 'supervisor'),
 (5, 0, 'abrir_permisos', 'Permisos', '0', 'checkverde');

-- ===================================================================== generic elements
-- Element 1 = selection processes (start tab, "Nuevo proceso" panel), 2 = candidates
-- (submenu_candidato), 3 = process employee list (submenu_listado). addhandler_clase /
-- addhandler_metodo name the ConsultasCaptador method whose returned SQL fills the grid.
INSERT INTO cptcn_elementos_generales (id_elemento_general, tag_texto, tabla_elemento_general, campo_id, tabla_caracteristicas,
  addhandler_metodo, addhandler_clase, formato_dtg_metodo, formato_dtg_clase, id_elemento_general_del_secundario) VALUES
 (1, 'PROCESOS', 'cptcn_proceso_seleccion', 'id_proceso_seleccion', 'cptcn_datos_caracteristicas_proceso_seleccion',
  'wm_caracteristicas_de_proceso_seleccion', 'wm_caracteristicas_de_proceso_seleccion', 1, 1, 1),
 (2, 'CANDIDATOS', 'empleados', 'cod_empleado', NULL, NULL, NULL, 4, 4, 2),
 (3, 'LISTADO', 'cptcn_listados', 'id_listado', NULL, NULL, NULL, 3, 3, 3);

-- Characteristics of element 1. cod_caracteristica becomes a column of the process list, so it
-- stays a plain identifier. Nuevo_proceso requires the Inicio, fin, Tipo_turnos and Asunto
-- buttons switched on and a combo whose name contains "Asunto". Ids 1 and 2 are the dates
-- wm_anadir_estado reads; id 4 is the matter (Modificar_proceso updates id_asunto from it).
-- id_cuadro_herramienta: 1 ComboBox, 2 TextBox, 3 DateTimePicker.
INSERT INTO cptcn_caracteristicas (id_caracteristica, id_elemento_general, id_tipo_caracteristica, cod_caracteristica, orden,
  id_cuadro_herramienta, addhandler, tabla_caracteristica, campoid, campo_nombre, filtro_asunto) VALUES
 (1, 1, 1, 'Inicio', 1, 3, NULL, NULL, NULL, NULL, 0),
 (2, 1, 1, 'fin', 2, 3, NULL, NULL, NULL, NULL, 0),
 (3, 1, 1, 'Tipo_turnos', 3, 1, NULL, 'cptcn_turnos', 'id_turno', 'cod_turno', 0),
 (4, 1, 1, 'Asunto', 4, 1, NULL, 'asuntos', 'id_asunto', 'asunto', 0);

INSERT INTO gstpr_wm_caracteristicas (id_caracteristica, cod_caracteristica) VALUES
 (1, 'Inicio'), (2, 'fin'), (3, 'Tipo_turnos'), (4, 'Asunto');

-- Buttons of the element-1 panel: the Tag (addhandler) is the SeleccionPersonal method called.
INSERT INTO cptcn_button (id_elemento_general, name_button, cod_button, addhandler, fila, columna) VALUES
 (1, 'bt_nuevo_proceso', 'Nuevo proceso', 'Nuevo_proceso', 0, 0),
 (1, 'bt_modificar_proceso', 'Modificar proceso', 'Modificar_proceso', 0, 1),
 (1, 'bt_cambiar_nombre', 'Cambiar nombre', 'bt_cambiar_nombre', 1, 0),
 (1, 'bt_limpiar', 'Limpiar', 'limpiar_parametros_crear_panel', 1, 1);

INSERT INTO cptcn_estados_activos (id_estado_activo, cod_estado_activo) VALUES
 (1, 'PENDIENTE INICIO'), (2, 'EN CURSO'), (3, 'FINALIZANDO');

-- Candidate filters (submenu_candidato). The button text is the token consulta_filtro_candidatos
-- reads; id_filtro_candidato is its filter code (1 CAND/EMPL, 2 estado, 3 RM, 5 punt. media,
-- 7 incidencias). addhandler_editar is the method the button calls.
INSERT INTO cptcn_filtros_candidatos (id_filtro_candidato, cod_filtro_candidato, tipo_filtro_candidato) VALUES
 (1, 'tlp_tipo', 1), (2, 'tlp_estado', 1), (3, 'tlp_rm', 1), (5, 'tlp_puntuacion', 2), (7, 'tlp_incidencias', 2);
INSERT INTO cptcn_filtros_candidatos_botones (id_filtro_candidato, texto, addhandler_editar, tag_defecto, sql_parcial) VALUES
 (1, 'CAND', 'botones_activos_consulta_candidatos', 0, 'FROM (SELECT jr.* FROM jr WHERE jr.estado_empleado = ''Sin Histórico'''),
 (1, 'EMPL', 'botones_activos_consulta_candidatos', 0, 'FROM (SELECT jr.* FROM jr WHERE jr.estado_empleado <> ''Sin Histórico'''),
 (2, 'ALTA', 'botones_activos_consulta_candidatos', 0, NULL),
 (2, 'EN_CARTERA', 'botones_activos_consulta_candidatos', 0, NULL),
 (2, 'SIN_HISTORICO', 'botones_activos_consulta_candidatos', 0, NULL),
 (3, 'RM_OK', 'botones_activos_consulta_candidatos', 0, NULL),
 (3, 'RM_PTE', 'botones_activos_consulta_candidatos', 0, NULL),
 (5, '3', 'botones_activos_consulta_candidatos', 0, NULL),
 (5, '4', 'botones_activos_consulta_candidatos', 0, NULL),
 (7, 'SIN_INC', 'botones_activos_consulta_candidatos', 0, NULL),
 (7, 'LEVES', 'botones_activos_consulta_candidatos', 0, NULL),
 (7, 'GRAVES', 'botones_activos_consulta_candidatos', 0, NULL);

-- Structure configuration (configurar_proyecto): one group box of buttons per row. The id is
-- the node tag (1 element, 2 subcapítulo, 3 categoría, 4 turno, 1001 empty slot) and
-- limitar_nodo lists the tags blocked under a node of that tag (bloqueo_nodo: True = blocked).
-- cod_configurar_estructura names the group box; Añadir_subcapitulo and Actualizar_categorias look
-- for 'subcapitulo' and 'categoria'.
INSERT INTO cptcn_2_configurar_estructura (id_configurar_estructura, cod_configurar_estructura, tag_texto, tabla_configurar_estructura,
  campo_id, campo_cod, ancho_groupbox, tipo_secundario, texto_filtro_proceso, orden, limitar_nodo) VALUES
 (1, 'gb_elementos', 'ELEMENTOS', 'cptcn_2_elementos_estructura_listado', 'id_elemento_estructura_listado', 'cod_elemento_estructura_listado', 15, 1, NULL, 1, '0,1'),
 (2, 'subcapitulo', 'SUBCAPITULOS', 'cptcn_subcapitulos', 'id_subcapitulo', 'cod_subcapitulo', 25, 2, ' AND id_proceso_seleccion = ', 2, '0,1,2,1000,1001'),
 (3, 'categoria', 'CATEGORIA', 'cptcn_categorias', 'id_categoria', 'cod_categoria', 25, 1, NULL, 3, '0,1,2,3'),
 (4, 'gb_turnos', 'TURNOS', 'cptcn_turnos', 'id_turno', 'cod_turno', 15, 1, NULL, 4, '0,1,2,4'),
 (1001, 'gb_empleado_vacio', 'EMPLEADO_VACIO', 'cptcn_empleado_vacio', 'id_empleado_vacio', 'cod_empleado_vacio', 20, 1, NULL, 5, '0,1,2,3,4,1000,1001');

-- Ids 6 (reserva), 7 (bajas) and 9 (no disponible) are fixed in Listado.
INSERT INTO cptcn_2_elementos_estructura_listado (id_elemento_estructura_listado, cod_elemento_estructura_listado) VALUES
 (1, 'CAPITULO PRINCIPAL'), (2, 'CAPITULO SECUNDARIO'), (6, 'RESERVA'), (7, 'BAJAS'), (9, 'NO DISPONIBLE');

INSERT INTO cptcn_categorias (id_categoria, cod_categoria, oficialia, descripcion, orden, imprimir_negrita) VALUES
 (1, 'SOLDADOR', '1ª', 'SOLDADOR 1ª', 1, 1),
 (2, 'SOLDADOR', '2ª', 'SOLDADOR 2ª', 2, 0),
 (3, 'TUBERO', '1ª', 'TUBERO 1ª', 3, 0),
 (4, 'AYUDANTE', NULL, 'AYUDANTE', 4, 0),
 (5, 'ENCARGADO', NULL, 'ENCARGADO', 5, 1);

INSERT INTO cptcn_turnos (id_turno, cod_turno) VALUES (1, 'MAÑANA'), (2, 'TARDE'), (3, 'NOCHE'), (4, 'CORRIDO');
INSERT INTO cptcn_capitulo_turno (id_capitulo_turno, cod_capitulo_turno) VALUES (1, 'DIURNO'), (2, 'NOCTURNO');
INSERT INTO cptcn_empleado_vacio (id_empleado_vacio, cod_empleado_vacio) VALUES (1, 'PENDIENTE DEFINIR');

-- Candidate file (ficha_individual): the tipo 1 rows become tabs; "replace" in consulta is
-- swapped for the employee code. Element 8 is the call history refreshed after each call,
-- 12 the listing row refreshed by Listado. 9 and 10 are the assignment and call panels.
INSERT INTO cptcn_elementos_ficha_individual (id_elemento_ficha_individual, cod_elemento_ficha_individual, tipo_ficha_individual, tag_texto,
  consulta, addhandler_button, formato_button, addhandler_dtg, formato_dtg) VALUES
 (8, 'conversaciones', 1, 'Llamadas',
  'SELECT c.id_conversacion, c.f_crear AS fecha, p.cod_proceso_seleccion, GROUP_CONCAT(d.valor SEPARATOR '' | '') AS detalle FROM cptcn_conversacion AS c LEFT JOIN cptcn_proceso_seleccion AS p ON p.id_proceso_seleccion = c.id_proceso_seleccion LEFT JOIN cptcn_datos_caracteristicas_conversacion AS d ON d.id_conversacion = c.id_conversacion AND d.f_eliminar IS NULL WHERE c.f_eliminar IS NULL AND c.cod_empleado = replace GROUP BY c.id_conversacion ORDER BY c.f_crear DESC',
  'evento_vacio_button', 0, 'evento_vacio_button', 5),
 (11, 'procesos', 1, 'Procesos',
  'SELECT p.id_proceso_seleccion, p.cod_proceso_seleccion, l.inicio, l.fin, c.descripcion AS categoria FROM cptcn_listados AS l LEFT JOIN cptcn_proceso_seleccion AS p ON p.id_proceso_seleccion = l.id_proceso_seleccion LEFT JOIN cptcn_categorias AS c ON c.id_categoria = l.id_categoria WHERE l.f_eliminar IS NULL AND l.cod_empleado = replace ORDER BY l.inicio DESC',
  'evento_vacio_button', 0, 'evento_vacio_button', 5),
 (12, 'listados', 1, 'Listados',
  'SELECT l.id_listado, l.id_proceso_seleccion, l.inicio, l.fin, l.confirmado, l.reserva, l.baja, l.zona, l.observaciones_listado FROM cptcn_listados AS l WHERE l.f_eliminar IS NULL AND l.cod_empleado = replace',
  'evento_vacio_button', 0, 'evento_vacio_button', 5),
 (13, 'incidencias', 1, 'Incidencias',
  'SELECT i.id_incidencia, i.f_incidencia, i.titulo, i.descripcion FROM cptcn_incidencias AS i WHERE i.f_eliminar IS NULL AND i.cod_empleado = replace',
  'evento_vacio_button', 0, 'evento_vacio_button', 5),
 (9, 'asignacion', 2, 'Asignación', NULL, 'evento_vacio_button', 0, 'evento_vacio_button', 5),
 (10, 'conversacion', 2, 'Conversación', NULL, 'evento_vacio_button', 0, 'evento_vacio_button', 5);

-- Call panel (pintar_conversacion, element 10). Buttons call their addhandler by Tag; type 2
-- characteristics become one button per row of tabla_caracteristica, type 3 a button plus a
-- date picker named after the code, type 4 a single button. 8 = free text, 13 = baja
-- definitiva, 14 = volver a llamar (dd-MM-yyyy).
INSERT INTO cptcn_button_ficha_individual (id_elemento_ficha_individual, cod_button_ficha_individual, addhandler, fila, columna) VALUES
 (10, 'Nueva conversación', 'crear_conversacion', 0, 0);
INSERT INTO cptcn_caracteristicas_ficha_individual (id_caracteristica, id_elemento_ficha_individual, id_tipo_caracteristica, cod_caracteristica,
  orden, addhandler, tabla_caracteristica, campoid, campo_nombre, consulta_dt, fila, columna) VALUES
 (8, 10, 1, 'detalle_llamada', 1, NULL, NULL, NULL, NULL, NULL, 1, 0),
 (11, 10, 4, 'no_contesta', 2, 'guardar_caracteristica_conversacion', NULL, NULL, NULL, NULL, 0, 1),
 (12, 10, 4, 'devuelve_llamada', 3, 'guardar_caracteristica_conversacion', NULL, NULL, NULL, NULL, 0, 2),
 (10, 10, 3, 'disponibilidad', 4, 'guardar_caracteristica_conversacion', NULL, NULL, NULL, NULL, 1, 1),
 (13, 10, 2, 'baja_definitiva', 5, 'guardar_caracteristica_conversacion', 'cptcn_causas_bajadefinitiva', 'id_causa_bajadefinitiva', 'cod_causa_bajadefinitiva', NULL, 3, 1),
 (14, 10, 3, 'volver_a_llamar', 6, 'guardar_caracteristica_conversacion', NULL, NULL, NULL, NULL, 2, 1);

INSERT INTO cptcn_causas_bajadefinitiva (id_causa_bajadefinitiva, cod_causa_bajadefinitiva) VALUES
 (1, 'NO_INTERESADO'), (2, 'JUBILADO'), (4, 'INCIDENCIA_GRAVE'), (6, 'DIRECTIVO');

-- ===================================================================== selection processes
-- As "Nuevo proceso" writes them: the process row, its characteristic values (1 Inicio,
-- 2 fin, 3 Tipo_turnos, 4 Asunto), a "generico" subcapítulo, the state and the root node.
-- Process 12 is the general candidate pool that submenu_candidato names.
INSERT INTO cptcn_proceso_seleccion (id_proceso_seleccion, cod_proceso_seleccion, id_asunto, visible, e_crear, f_crear) VALUES
 (1, 'PARADA REFINERIA NORTE 2025', 1, '1', 1, NOW()),
 (2, 'MANTENIMIENTO PUERTO BCN', 2, '1', 1, NOW()),
 (3, 'OBRA SEVILLA CERRADA', 3, '0', 1, NOW()),
 (12, 'CAPTACION GRAL RECURSOS', 4, '1', 1, NOW());

INSERT INTO cptcn_datos_caracteristicas_proceso_seleccion (id_proceso_seleccion, id_caracteristica, id_valor, valor, e_crear, f_crear) VALUES
 (1, 1, 0, DATE_FORMAT(DATE_SUB(CURDATE(), INTERVAL 10 DAY), '%Y-%m-%d'), 1, NOW()),
 (1, 2, 0, DATE_FORMAT(DATE_ADD(CURDATE(), INTERVAL 60 DAY), '%Y-%m-%d'), 1, NOW()),
 (1, 3, 1, 'MAÑANA', 1, NOW()),
 (1, 4, 1, 'PARADA REFINERIA NORTE', 1, NOW()),
 (2, 1, 0, DATE_FORMAT(DATE_ADD(CURDATE(), INTERVAL 20 DAY), '%Y-%m-%d'), 1, NOW()),
 (2, 2, 0, DATE_FORMAT(DATE_ADD(CURDATE(), INTERVAL 120 DAY), '%Y-%m-%d'), 1, NOW()),
 (2, 3, 4, 'CORRIDO', 1, NOW()),
 (2, 4, 2, 'MANTENIMIENTO PUERTO BCN', 1, NOW()),
 (3, 1, 0, '2023-01-10', 1, NOW()),
 (3, 2, 0, '2023-06-30', 1, NOW()),
 (3, 4, 3, 'GASTOS DELEGACION MADRID', 1, NOW()),
 (12, 1, 0, DATE_FORMAT(DATE_SUB(CURDATE(), INTERVAL 365 DAY), '%Y-%m-%d'), 1, NOW()),
 (12, 2, 0, DATE_FORMAT(DATE_ADD(CURDATE(), INTERVAL 365 DAY), '%Y-%m-%d'), 1, NOW()),
 (12, 4, 4, 'GASTOS GENERALES', 1, NOW());

INSERT INTO cptcn_subcapitulos (id_subcapitulo, cod_subcapitulo, id_proceso_seleccion, e_crear, f_crear) VALUES
 (1, 'generico PARADA REFINERIA NORTE 2025', 1, 1, NOW()),
 (2, 'generico MANTENIMIENTO PUERTO BCN', 2, 1, NOW()),
 (3, 'generico OBRA SEVILLA CERRADA', 3, 1, NOW()),
 (4, 'generico CAPTACION GRAL RECURSOS', 12, 1, NOW()),
 (5, 'UNIDAD DE CRUDO', 1, 1, NOW());

INSERT INTO cptcn_datos_estados_proceso_seleccion (id_proceso_seleccion, id_estado_activo, f_estado_activo, e_crear, f_crear) VALUES
 (1, 2, NOW(), 1, NOW()), (2, 1, NOW(), 1, NOW()), (3, 3, NOW(), 1, NOW()), (12, 2, NOW(), 1, NOW());

-- Tree of process 1: root > subcapítulo UNIDAD DE CRUDO > SOLDADOR 1ª > two employees, and the
-- roots of the other processes.
INSERT INTO cptcn_nodos (id_nodo, tabla, campo_id, tag, nombre, id_proceso_seleccion, id_subcapitulo, id_categoria, cod_empleado, e_crear, f_crear) VALUES
 (1, 'cptcn_proceso_seleccion', 'id_proceso_seleccion', '0', 'PARADA REFINERIA NORTE 2025', 1, NULL, NULL, NULL, 1, NOW()),
 (2, 'cptcn_proceso_seleccion', 'id_proceso_seleccion', '0', 'MANTENIMIENTO PUERTO BCN', 2, NULL, NULL, NULL, 1, NOW()),
 (3, 'cptcn_proceso_seleccion', 'id_proceso_seleccion', '0', 'OBRA SEVILLA CERRADA', 3, NULL, NULL, NULL, 1, NOW()),
 (4, 'cptcn_proceso_seleccion', 'id_proceso_seleccion', '0', 'CAPTACION GRAL RECURSOS', 12, NULL, NULL, NULL, 1, NOW()),
 (5, 'cptcn_subcapitulos', 'id_subcapitulo', '2', 'UNIDAD DE CRUDO', NULL, 5, NULL, NULL, 1, NOW()),
 (6, 'cptcn_categorias', 'id_categoria', '3', 'SOLDADOR 1ª', NULL, NULL, 1, NULL, 1, NOW()),
 (7, 'empleados', 'cod_empleado', '1000', 'GARCIA LOPEZ, JUAN', NULL, NULL, NULL, 1001, 1, NOW()),
 (8, 'empleados', 'cod_empleado', '1000', 'POPESCU, ION', NULL, NULL, NULL, 1005, 1, NOW());

INSERT INTO cptcn_nodo_estructura (id_estructura, id_proceso_seleccion, id_nodo, id_padre, orden, e_crear, f_crear) VALUES
 (1, 1, 1, NULL, 0, 1, NOW()),
 (2, 2, 2, NULL, 0, 1, NOW()),
 (3, 3, 3, NULL, 0, 1, NOW()),
 (4, 12, 4, NULL, 0, 1, NOW()),
 (5, 1, 5, 1, 1, 1, NOW()),
 (6, 1, 6, 5, 1, 1, NOW()),
 (7, 1, 7, 6, 1, 1, NOW()),
 (8, 1, 8, 6, 2, 1, NOW());

INSERT INTO cptcn_listados (id_listado, id_proceso_seleccion, id_estructura, cod_empleado, id_subcapitulo, id_categoria, id_turno,
  inicio, fin, confirmado, zona, incorporado, reserva, baja, casero, conductor, visible_excel, e_crear, f_crear) VALUES
 (1, 1, 7, 1001, 5, 1, 1, DATE_SUB(CURDATE(), INTERVAL 10 DAY), DATE_ADD(CURDATE(), INTERVAL 60 DAY), 'Confirmado', 'ZONA A', 1, 0, 0, 0, 1, 0, 1, NOW()),
 (2, 1, 8, 1005, 5, 1, 1, CURDATE(), DATE_ADD(CURDATE(), INTERVAL 60 DAY), 'Pendiente', 'ZONA A', NULL, 0, 0, 0, 0, 0, 1, NOW());

INSERT INTO cptcn_categorias_jr (cod_empleado, id_delegacion, id_puesto, e_crear, f_crear) VALUES (1001, 1, 1, 1, NOW());

INSERT INTO cptcn_conversacion (id_conversacion, cod_empleado, id_proceso_seleccion, id_asunto, e_crear, f_crear) VALUES
 (1, 1005, 1, 1, 1, DATE_SUB(NOW(), INTERVAL 2 DAY));
INSERT INTO cptcn_datos_caracteristicas_conversacion (id_conversacion, id_caracteristica, id_valor, valor, e_crear, f_crear) VALUES
 (1, 8, 1, 'Interesado en la parada, disponible desde el lunes', 1, DATE_SUB(NOW(), INTERVAL 2 DAY)),
 (1, 14, 14, DATE_FORMAT(DATE_ADD(CURDATE(), INTERVAL 3 DAY), '%d-%m-%Y'), 1, DATE_SUB(NOW(), INTERVAL 2 DAY));

-- ===================================================================== lodging and trips
INSERT INTO cptcn_tipos_habitacion_pax (id_tipo_habitacion_pax, cod_tipo_habitacion_pax) VALUES
 (1, 'DUI'), (2, 'DOBLE'), (3, 'TRIPLE'), (4, 'APARTAMENTO');
INSERT INTO cptcn_hoteles (id_hotel, cod_hotel, direccion, poblacion, codigo_postal, provincia, comunidad_autonoma, pais, destino,
  e_mail, telefono, contacto, observaciones, coordenadas, id_cliente, e_crear, f_crear) VALUES
 (1, 'HOTEL NORTE', 'Calle Mayor 1', 'Madrid', '28001', 'Madrid', 'Comunidad de Madrid', 'España', 'MADRID',
  'reservas@hotelnorte.example', '910000001', 'Recepción', NULL, '40.4168,-3.7038', 1, 1, NOW()),
 (2, 'HOSTAL PUERTO', 'Moll de la Fusta 2', 'Barcelona', '08002', 'Barcelona', 'Cataluña', 'España', 'BARCELONA',
  'info@hostalpuerto.example', '930000002', 'Marta', NULL, '41.3784,2.1797', 2, 1, NOW());
INSERT INTO cptcn_tipos_habitacion (id_tipo_habitacion, id_hotel, id_tipo_habitacion_pax, e_crear, f_crear) VALUES
 (1, 1, 1, 1, DATE_SUB(NOW(), INTERVAL 30 DAY)), (2, 1, 2, 1, DATE_SUB(NOW(), INTERVAL 30 DAY)), (3, 2, 2, 1, DATE_SUB(NOW(), INTERVAL 30 DAY));
INSERT INTO cptcn_tipos_habitacion_precio (id_tipo_habitacion_precio, id_tipo_habitacion, precio, e_crear, f_crear) VALUES
 (1, 1, 55.00, 1, DATE_SUB(NOW(), INTERVAL 30 DAY)), (2, 2, 70.00, 1, DATE_SUB(NOW(), INTERVAL 30 DAY)), (3, 3, 65.00, 1, DATE_SUB(NOW(), INTERVAL 30 DAY));
INSERT INTO cptcn_regimenes_alojamiento (id_regimen_alojamiento, cod_regimen_alojamiento) VALUES
 (1, 'SOLO ALOJAMIENTO'), (2, 'ALOJAMIENTO Y DESAYUNO'), (3, 'MEDIA PENSION');
INSERT INTO cptcn_canales_reserva (id_canal_reserva, cod_canal_reserva) VALUES (1, 'TELEFONO'), (2, 'EMAIL'), (3, 'AGENCIA');
INSERT INTO cptcn_causas_check_out (id_causa, cod_causa) VALUES (1, 'FIN DE OBRA'), (2, 'BAJA DEL EMPLEADO'), (3, 'CAMBIO DE HOTEL');
INSERT INTO cptcn_viajes_medios_transporte (id_medio_transporte, cod_medio_transporte, e_crear, f_crear) VALUES
 (1, 'AVION', 1, NOW()), (2, 'TREN', 1, NOW()), (3, 'AUTOBUS', 1, NOW());
INSERT INTO cptcn_viajes_agencias (id_agencia, cod_agencia, e_crear, f_crear) VALUES (1, 'VIAJES DEMO', 1, NOW());
-- origen/destino hold id_delegacion: Opciones_cierre_desplazamientos looks them up by the ids of its combos.
INSERT INTO cptcn_desplazamientos (origen, destino, estimado_trayecto, estimado_ida_vuelta) VALUES
 ('2', '1', 120.00, 240.00), ('3', '1', 100.00, 200.00);

INSERT INTO cptcn_hotel_reservas (id_hotel_reserva, cod_empleado, id_hotel, id_asunto, id_tipo_habitacion, id_regimen_alojamiento, id_canal_reserva,
  checkin, checkout, solicitante, f_solicitud, observaciones, importe, destino, descuento_empleado, compartida, e_crear, f_crear) VALUES
 (1, 1001, 1, 1, 1, 2, 1, DATE_SUB(CURDATE(), INTERVAL 5 DAY), DATE_ADD(CURDATE(), INTERVAL 25 DAY), 1, DATE_SUB(CURDATE(), INTERVAL 7 DAY),
  'Reserva de la parada', 1650.00, 'MADRID', 0, 0, 1, NOW());
INSERT INTO cptcn_hotel_requeridos (cod_empleado, id_proceso_seleccion, id_asunto, id_reserva, inicio, fin, e_crear, f_crear) VALUES
 (1001, 1, 1, 1, DATE_SUB(CURDATE(), INTERVAL 5 DAY), DATE_ADD(CURDATE(), INTERVAL 25 DAY), 1, NOW());

-- SMS templates (Alojamientos / Enviar_email); valor_pred is itself SQL returning "resultado".
INSERT INTO c_plantillas (id_plantilla, texto_plantilla_prev, texto_plantilla_post) VALUES
 (28, '@saludo, tiene reservado alojamiento en ', '. Un saludo.'),
 (31, '@saludo, le recordamos que ', '. Un saludo.');
INSERT INTO c_variables (variable, valor_pred) VALUES
 ('@saludo', 'SELECT IF(HOUR(NOW()) < 14, ''Buenos días'', ''Buenas tardes'') AS resultado');

-- ===================================================================== altas y bajas
INSERT INTO cptcn_altasbajas_tiposdeestados (id_tipodeestado, cod_tipodeestado) VALUES
 (1, 'En tramitación'), (2, 'VB tramitada'), (3, 'Autorización tramitada'), (4, 'En Autorización'),
 (5, 'Solicitud tramitada'), (6, 'Tramitada'), (7, 'Anulada'), (8, 'ERES'), (9, 'Solicitud Anulada');
INSERT INTO cptcn_altasbajas_causas_baja_contrato (id_causa_baja_contrato, cod_causa_baja_contrato) VALUES
 (51, 'DIMISION DEL TRABAJADOR'), (54, 'DESPIDO DISCIPLINARIO'), (69, 'FIN DE CONTRATO TEMPORAL'),
 (93, 'FIN DE OBRA O SERVICIO'), (94, 'NO SUPERACION PERIODO DE PRUEBA');

INSERT INTO rutas (id_ruta, ruta) VALUES (1, 'documentos_altasbajas'), (2, 'documentos_empleados');
INSERT INTO tipos_ficheros (id_tipo_fichero, tipo_fichero, visible_altas, visible_bajas, id_submodulo, id_ruta) VALUES
 (8, 'CV', 0, 0, 12, 2),
 (47, 'Proteccion de datos', 0, 0, 12, 2),
 (68, 'Documento', 0, 0, 12, 2),
 (90, 'DNI', 1, 0, 33, 1),
 (91, 'Contrato', 1, 1, 33, 1),
 (92, 'Finiquito', 0, 1, 33, 1),
 (97, 'Permiso de trabajo', 1, 0, 33, 1);
INSERT INTO gestorDocumental_gestion_upload (id_gestordocumental, id_tipo_fichero, documento, tabla_upload, id_ruta) VALUES
 (1, 8, 'CV', 'empleados_uploads_cv', 2),
 (2, 47, 'Proteccion de datos', 'empleados_uploads_CPD', 2);

-- Responsables per authorisation type and contribution account: the demo user (its address is
-- emails_zimbra 1). Type 3 goes to the fixed external address in Enviar_email.
INSERT INTO cptcn_altasbajas_responsables (id_tipodeautorizacion, cod_empleado, id_cuenta_cotizacion)
 SELECT t.id, 1, c.id_cuenta_cotizacion FROM (SELECT 1 AS id UNION SELECT 2 UNION SELECT 3 UNION SELECT 4) AS t CROSS JOIN cuentas_cotizacion AS c;
INSERT INTO cptcn_altasbajas_configurar_email (id_tipodeautorizacion, texto_envio, asunto_envio, destinatarios_copy, modo_envio) VALUES
 (1, '<p>@saludo @nombre,</p><p>Hay una solicitud pendiente de VB. Código: @codigo</p>', 'Solicitud @cc pendiente de VB', '', 'Email'),
 (2, '<p>@saludo @nombre,</p><p>Hay una solicitud pendiente de autorización. Código: @codigo</p>', 'Solicitud @cc pendiente de autorización', '', 'Email'),
 (3, '<p>@saludo,</p><p>Se adjunta la solicitud @codigo para su tramitación.</p>', 'Solicitud @cc', '', 'Email'),
 (4, '<p>@saludo @nombre,</p><p>La solicitud @codigo ha sido tramitada.</p>', 'Solicitud @cc tramitada', '', 'Email');

-- ===================================================================== courses, incidents, scores
INSERT INTO periodos_validez (id_periodo_validez, periodo_validez, int_dias) VALUES (1, '1 AÑO', 365), (2, '3 AÑOS', 1095), (3, 'SIN CADUCIDAD', 50000);
INSERT INTO tipos_cursos (id_tipo_curso, tipo_curso) VALUES (1, 'PRL'), (2, 'TECNICO');
INSERT INTO cursos (id_curso, curso, descripcion, siglas, horas_duracion, nombre_mostrar, observaciones, f_ini_vigencia, f_fin_vigencia,
  id_delegacion, id_cliente, id_periodo_validez, id_curso_reemplaza, id_tipo_curso, fh_creacion, cod_empleado_creacion) VALUES
 (1, 'PRL 20 HORAS METAL', 'Prevención de riesgos laborales, oficios del metal', 'PRL20', 20, 'PRL20', NULL, '2020-01-01', NULL, NULL, NULL, 2, NULL, 1, NOW(), 1),
 (2, 'TRABAJOS EN ALTURA', 'Trabajos en altura', 'ALT', 8, 'ALTURA', NULL, '2020-01-01', NULL, NULL, NULL, 1, NULL, 1, NOW(), 1),
 (3, 'ESPACIOS CONFINADOS', 'Espacios confinados', 'ECON', 6, 'CONFINADOS', NULL, '2020-01-01', NULL, 1, 1, 1, NULL, 2, NOW(), 1);
INSERT INTO cptcn_formacion_cursos_compatibles (id_curso, concatenar, id_compatible) VALUES (1, '1', 1), (2, '2', 2), (3, '3', 3);
INSERT INTO uploads (id_upload, nombre_fichero, extension, id_estado, id_empleado_upload, fh_upload, tam_bytes, hash, id_tipo_fichero) VALUES
 (1, 'prl20_garcia', 'pdf', 3, 1, NOW(), 1024, 'd41d8cd98f00b204e9800998ecf8427e', 68);
INSERT INTO empleados_uploads_cursos (id_empleado, id_upload, id_curso, f_realizacion) VALUES (1001, 1, 1, DATE_SUB(CURDATE(), INTERVAL 200 DAY));

INSERT INTO cptcn_formacion_configuracion_generica (id_formacion_configuracion_generica, cod_formacion_configuracion_generica, visible, e_crear, f_crear) VALUES
 (1, 'BASICA METAL', '1', 1, NOW()), (4, 'REFINERIA', '1', 1, NOW());
INSERT INTO cptcn_formacion_configuracion_generica_cursos (id_formacion_configuracion_generica, id_curso, e_crear, f_crear) VALUES
 (1, 1, 1, NOW()), (4, 1, 1, NOW()), (4, 3, 1, NOW());
INSERT INTO cptcn_formacion_roles (id_formacion_rol, cod_formacion_rol) VALUES (1, 'RECURSO PREVENTIVO'), (2, 'JEFE DE EQUIPO');
INSERT INTO cptcn_tipos_formacion (id_tipo_formacion, orden) VALUES (1, 1), (2, 2);

INSERT INTO cptcn_incidencias_definicion_triple_AAA (id_triple_a, cod_triple_a) VALUES (1, 'A'), (2, 'AA'), (3, 'AAA');
INSERT INTO cptcn_incidencias (cod_empleado, abierta_por, centro_incidencia, f_incidencia, titulo, descripcion, id_triple_a, id_cliente,
  id_centro_trabajo, no_contratar, id_incidencia_gravedad, e_crear, f_crear) VALUES
 (1004, 1, '1', '2023-11-15', 'Retraso reiterado', 'Llega tarde tres días seguidos', 1, 1, 1, 0, 1, 1, NOW());

INSERT INTO cptcn_puntuaciones_mandos (id_puntuacion_mando, id_asunto, mando, id_tipo_obra, e_crear, f_crear) VALUES
 (1, 1, 1004, 1, 1, NOW()), (2, 2, 1, 1, 1, NOW());
INSERT INTO cptcn_puntuaciones (id_puntuacion_mando, cod_empleado, valor, e_crear, f_crear) VALUES
 (1, 1001, 4, 1, NOW()), (1, 1003, 3, 1, NOW()), (2, 1002, 5, 1, NOW());

INSERT INTO cptcn_blocknotas (cod_empleado, nota, f_nota, e_crear, f_crear) VALUES
 (1005, 'Llamar para la parada de noviembre', CURDATE(), 1, NOW());

-- Training required by process 1 (course 1 of the REFINERIA configuration).
INSERT INTO cptcn_formacion_requerida (id_formacion_requerida, id_formacion_configuracion_generica_curso, id_proceso_seleccion, id_tipo_formacion, e_crear, f_crear) VALUES
 (1, 2, 1, 1, 1, NOW());
INSERT INTO cptcn_formacion_aplica_a (id_formacion_requerida, id_categoria, e_crear, f_crear) VALUES (1, 1, 1, NOW());
INSERT INTO cptcn_formacion_rol_asignado (id_proceso_seleccion, cod_empleado, id_formacion_rol, e_crear, f_crear) VALUES (1, 1001, 1, 1, NOW());
