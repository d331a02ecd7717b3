-- Schema of the `intranet` database used by SeleccionPersonal, loaded by db/start.sh.
-- Every table and column below is named by the SQL in src/ (or built by its generic helpers
-- ConsultasCaptador.insert_tabla / update_tabla / update_insert_select_tabla, which read the
-- column list and types from information_schema). Conventions:
--  * INT AUTO_INCREMENT primary keys where the code names the key column; tables whose key the
--    code never names have none.
--  * Columns are NULL-able; f_crear defaults to the insert time where code inserts without it.
--  * Only types convertir_dato understands (int, bigint, decimal, varchar, text, date, datetime).
--  * Values the code never writes but reads as derived data are generated columns:
--    empleados.nombre_completo / dni_sf, cptcn_nodos.id_tabla / sql.

-- ==========================================================================================
-- employees, contracts, company structure

CREATE TABLE `empleados` (
  `cod_empleado` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_RRHH` VARCHAR(255),
  `apellidos` VARCHAR(255),
  `nombre` VARCHAR(255),
  `nombre_completo` VARCHAR(255) AS (CONCAT_WS(', ', apellidos, nombre)) VIRTUAL,
  `dni` VARCHAR(255),
  `dni_x` VARCHAR(1),
  `dni_num` VARCHAR(12),
  `dni_letra` VARCHAR(1),
  `dni_sf` VARCHAR(20) AS (NULLIF(REPLACE(CONCAT(IFNULL(dni_x, ''), IFNULL(dni_num, ''), IFNULL(dni_letra, '')), ' ', ''), '')) STORED UNIQUE,
  `num_seg_soc` VARCHAR(255),
  `f_nacimiento` DATE,
  `sexo` VARCHAR(255),
  `nacionalidad` VARCHAR(255),
  `permiso_residencia` VARCHAR(255),
  `id_estado_civil` INT,
  `f_caducidad_dni` DATE,
  `email` VARCHAR(255),
  `email_personal` VARCHAR(255),
  `id_email` INT,
  `tlf_personal_1` VARCHAR(255),
  `tlf_personal_2` VARCHAR(255),
  `tlf_personal_3` VARCHAR(255),
  `tlf_largo` VARCHAR(255),
  `tlf_emergencia` VARCHAR(255),
  `avisar_a` VARCHAR(255),
  `relacion_aa` VARCHAR(255),
  `id_tipo_via` INT,
  `dir_calle` VARCHAR(255),
  `dir_num` VARCHAR(255),
  `dir_piso` VARCHAR(255),
  `dir_pta` VARCHAR(255),
  `dir_bloque` VARCHAR(255),
  `dir_pais_residencia` VARCHAR(255),
  `dir_CP` VARCHAR(255),
  `dir_municipio` VARCHAR(255),
  `dir_localidad` VARCHAR(255),
  `dir_provincia` VARCHAR(255),
  `delegacion_domicilio` VARCHAR(255),
  `id_delegacion_domicilio` INT,
  `delegacion_por_defecto` VARCHAR(255),
  `oficio` VARCHAR(255),
  `categoria_tipo` VARCHAR(255),
  `f_rm` DATE,
  `periodicidad_rm` VARCHAR(255),
  `tipo_rm` VARCHAR(255),
  `e_m` VARCHAR(255),
  `recomendado` VARCHAR(255),
  `id_estudio` INT,
  `estudio` VARCHAR(255),
  `observaciones` TEXT,
  `observaciones_laborales` TEXT,
  `observaciones_empresa` TEXT,
  `cc_banco` VARCHAR(255),
  `cc_iban` VARCHAR(255),
  `cc_entidad` VARCHAR(255),
  `cc_oficina` VARCHAR(255),
  `cc_dc` VARCHAR(255),
  `cc_cuenta` VARCHAR(255),
  `id_origen` INT,
  `cod_empleado_creacion` INT,
  `cod_empleado_mod` INT,
  `created_at` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `updated_at` DATETIME DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP
);

CREATE TABLE `historico_contratos` (
  `id_historico_contrato` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_empleado` INT,
  `id_centro_cotizacion` INT,
  `f_alta` DATE,
  `f_baja` DATE,
  `f_alta_contrato` DATE,
  `id_contrato` VARCHAR(10),
  `objeto_contrato` VARCHAR(255),
  `oficio_gestoria` VARCHAR(255),
  `categoria_gestoria` VARCHAR(255)
);

CREATE TABLE `centros_cotizacion` (
  `id_centro_cotizacion` INT AUTO_INCREMENT PRIMARY KEY,
  `centro_cotizacion` VARCHAR(255),
  `cod_empresa` INT,
  `id_cuenta_cotizacion` INT
);

CREATE TABLE `cuentas_cotizacion` (
  `id_cuenta_cotizacion` INT AUTO_INCREMENT PRIMARY KEY,
  `num_cuenta_cotizacion` VARCHAR(255),
  `cuenta_cotizacion` VARCHAR(255),
  `id_delegacion` INT,
  `id_empresa` INT
);

CREATE TABLE `delegaciones` (
  `id_delegacion` INT AUTO_INCREMENT PRIMARY KEY,
  `delegacion` VARCHAR(255),
  `cod_delegacion_asuntos` VARCHAR(255),
  `id_empresa` INT,
  `cod_tipo` VARCHAR(255),
  `is_permitido_crear_asuntos` INT
);

CREATE TABLE `empresas` (
  `id_empresa` INT AUTO_INCREMENT PRIMARY KEY,
  `empresa` VARCHAR(255)
);

CREATE TABLE `empleados_dlg_gestion` (
  `id_empleado_dlg_gestion` INT AUTO_INCREMENT PRIMARY KEY,
  `id_empleado` INT,
  `id_delegacion` INT,
  `f_fin` DATE
);

CREATE TABLE `fr_hist_puestos_empleado` (
  `id_empleado` INT,
  `id_puesto` INT,
  `f_fin` DATE
);

CREATE TABLE `fr_especialidades` (
  `id_especialidad` INT AUTO_INCREMENT PRIMARY KEY,
  `especialidad` VARCHAR(255)
);

CREATE TABLE `fr_puestos` (
  `id_puesto` INT,
  `puesto` VARCHAR(255),
  `id_especialidad` INT,
  `id_empleado` INT,
  `f_inicio` DATE,
  `id_empleado_creacion` INT,
  `fh_creacion` DATETIME,
  `is_activo` INT
);

CREATE TABLE `fr_ramas` (
  `rama` VARCHAR(255)
);

CREATE TABLE `excel_puestos_solvirel` (
  `id_puesto` INT AUTO_INCREMENT PRIMARY KEY,
  `puesto` VARCHAR(255),
  `rama` VARCHAR(255),
  `especialidad` VARCHAR(255),
  `grupo_categoria` VARCHAR(255)
);

CREATE TABLE `excel_empleados_categoria_superior` (
  `id_empleado` INT,
  `id_puesto` INT,
  `puesto_solvirel` VARCHAR(255),
  `categoria_n` VARCHAR(255),
  `oficio_n` VARCHAR(255),
  `profesion_n` VARCHAR(255),
  `especialidad_n` VARCHAR(255)
);

CREATE TABLE `historico_lineas_empleados` (
  `id_empleado` INT,
  `id_linea` INT,
  `f_inicio` DATE,
  `f_fin` DATE
);

CREATE TABLE `lineas_telefonicas` (
  `id_linea` INT AUTO_INCREMENT PRIMARY KEY,
  `num_largo` VARCHAR(255),
  `num_corto` VARCHAR(255)
);

CREATE TABLE `emails_zimbra` (
  `id_email` INT AUTO_INCREMENT PRIMARY KEY,
  `email` VARCHAR(255)
);

CREATE TABLE `origenes_empleados` (
  `id_origen` INT AUTO_INCREMENT PRIMARY KEY,
  `origen` VARCHAR(255)
);

CREATE TABLE `estados_civiles` (
  `id_estado_civil` INT AUTO_INCREMENT PRIMARY KEY,
  `estado_civil` VARCHAR(255)
);

CREATE TABLE `tipo_vias` (
  `id_tipo_via` INT AUTO_INCREMENT PRIMARY KEY,
  `tipo_via` VARCHAR(255)
);

CREATE TABLE `estudios` (
  `id_estudio` INT AUTO_INCREMENT PRIMARY KEY,
  `estudio` VARCHAR(255)
);

CREATE TABLE `empleados_uploads_estudios` (
  `id_empleado` INT,
  `id_estudio` INT
);

CREATE TABLE `empleados_uploads_RM` (
  `id_empleado` INT,
  `f_realizacion` DATE,
  `f_vencimiento` DATE,
  `id_periodo_rev` INT
);

CREATE TABLE `periodos_revision_RM` (
  `id_periodo_revision_RM` INT AUTO_INCREMENT PRIMARY KEY,
  `dias` INT
);

CREATE TABLE `desglose_ficheros_excel` (
  `cod_empleado` INT,
  `f_alta` DATE,
  `f_fin_contrato` DATE
);

CREATE TABLE `clientes` (
  `id_cliente` INT AUTO_INCREMENT PRIMARY KEY,
  `cliente` VARCHAR(255)
);

CREATE TABLE `asuntos` (
  `id_asunto` INT AUTO_INCREMENT PRIMARY KEY,
  `asunto` VARCHAR(255),
  `estado_asunto_libro` VARCHAR(255),
  `id_delegacion_libro_asuntos` INT
);

CREATE TABLE `centros_trabajo` (
  `id_centro_trabajo` INT AUTO_INCREMENT PRIMARY KEY,
  `centro_trabajo` VARCHAR(255),
  `cod_empresa` INT
);

CREATE TABLE `provincias2` (
  `cod_prov` VARCHAR(2) PRIMARY KEY,
  `provincia` VARCHAR(255),
  `cod_com` VARCHAR(2),
  `cod_pais` VARCHAR(3)
);

CREATE TABLE `poblaciones2` (
  `cod_prov` VARCHAR(2),
  `poblacion` VARCHAR(255)
);

CREATE TABLE `comunidades_autonomas2` (
  `cod_com` VARCHAR(2) PRIMARY KEY,
  `comunidad_autonoma` VARCHAR(255)
);

CREATE TABLE `paises2` (
  `cod_pais` VARCHAR(3) PRIMARY KEY,
  `pais` VARCHAR(255)
);

-- ==========================================================================================
-- login / permissions

CREATE TABLE `permissions` (
  `id` INT AUTO_INCREMENT PRIMARY KEY,
  `slug` VARCHAR(255)
);

CREATE TABLE `permission_user` (
  `user_id` INT,
  `permission_id` INT
);

CREATE TABLE `permission_role` (
  `role_id` INT,
  `permission_id` INT
);

CREATE TABLE `role_user` (
  `user_id` INT,
  `role_id` INT
);

CREATE TABLE `gstpr_acceso` (
  `id_acceso` INT AUTO_INCREMENT PRIMARY KEY,
  `usuario` INT,
  `fecha_acceso` DATETIME,
  `fecha_salida` DATETIME
);

CREATE TABLE `cptcn_permisos` (
  `id_permiso` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_permiso` VARCHAR(255),
  `id_padre` INT,
  `visible` INT,
  `orden` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_permisos_empleado` (
  `id_permiso_empleado` INT AUTO_INCREMENT PRIMARY KEY,
  `id_permiso` INT,
  `cod_empleado` INT,
  `acceso` VARCHAR(1),
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_log` (
  `descripcion` TEXT,
  `ex` TEXT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP
);

-- ==========================================================================================
-- main window configuration

CREATE TABLE `cptcn_menu_principal_form` (
  `id_menu` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_menu` VARCHAR(255),
  `ordinal` INT,
  `tag_visibles` VARCHAR(255)
);

CREATE TABLE `cptcn_menu_submenu_form` (
  `id_menu` INT,
  `ordinal` INT,
  `addhandler_MouseClick` VARCHAR(255),
  `cod_submenu` VARCHAR(255),
  `tag` VARCHAR(10),
  `image_button` VARCHAR(255)
);

CREATE TABLE `cptcn_elementos_generales` (
  `id_elemento_general` INT AUTO_INCREMENT PRIMARY KEY,
  `tag_texto` VARCHAR(255),
  `tabla_elemento_general` VARCHAR(255),
  `campo_id` VARCHAR(255),
  `tabla_caracteristicas` VARCHAR(255),
  `addhandler_metodo` VARCHAR(255),
  `addhandler_clase` VARCHAR(255),
  `formato_dtg_metodo` INT,
  `formato_dtg_clase` INT,
  `id_elemento_general_del_secundario` INT
);

CREATE TABLE `cptcn_caracteristicas` (
  `id_caracteristica` INT AUTO_INCREMENT PRIMARY KEY,
  `id_elemento_general` INT,
  `id_tipo_caracteristica` INT,
  `cod_caracteristica` VARCHAR(255),
  `orden` INT,
  `id_cuadro_herramienta` INT,
  `addhandler` VARCHAR(255),
  `tabla_caracteristica` VARCHAR(255),
  `campoid` VARCHAR(255),
  `campo_nombre` VARCHAR(255),
  `filtro_asunto` INT
);

CREATE TABLE `gstpr_wm_caracteristicas` (
  `id_caracteristica` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_caracteristica` VARCHAR(255)
);

CREATE TABLE `cptcn_button` (
  `id_elemento_general` INT,
  `name_button` VARCHAR(255),
  `cod_button` VARCHAR(255),
  `addhandler` VARCHAR(255),
  `fila` INT,
  `columna` INT
);

CREATE TABLE `cptcn_elementos_secundarios` (
  `id_elemento_secundario` INT AUTO_INCREMENT PRIMARY KEY,
  `tabla_elemento_secundario` VARCHAR(255),
  `tabla_caracteristicas` VARCHAR(255),
  `campo_id` VARCHAR(255),
  `campos_caracteristicas_mostrar` TEXT
);

CREATE TABLE `cptcn_caracteristicas_secundarios` (
  `id_caracteristica` INT AUTO_INCREMENT PRIMARY KEY,
  `id_elemento_secundario` INT,
  `id_tipo_caracteristica` INT,
  `cod_caracteristica` VARCHAR(255),
  `orden` INT,
  `id_cuadro_herramienta` INT,
  `addhandler` VARCHAR(255),
  `tabla_caracteristica` VARCHAR(255),
  `campoid` VARCHAR(255),
  `campo_nombre` VARCHAR(255),
  `filtro_asunto` INT
);

CREATE TABLE `cptcn_button_secundarios` (
  `id_elemento_secundario` INT,
  `name_button` VARCHAR(255),
  `cod_button_secundario` VARCHAR(255),
  `addhandler` VARCHAR(255),
  `fila` INT,
  `columna` INT
);

CREATE TABLE `cptcn_elementos_ficha_individual` (
  `id_elemento_ficha_individual` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_elemento_ficha_individual` VARCHAR(255),
  `tipo_ficha_individual` INT,
  `tag_texto` VARCHAR(255),
  `consulta` TEXT,
  `addhandler_button` VARCHAR(255),
  `formato_button` INT,
  `addhandler_dtg` VARCHAR(255),
  `formato_dtg` INT
);

CREATE TABLE `cptcn_caracteristicas_ficha_individual` (
  `id_caracteristica` INT AUTO_INCREMENT PRIMARY KEY,
  `id_elemento_ficha_individual` INT,
  `id_tipo_caracteristica` INT,
  `cod_caracteristica` VARCHAR(255),
  `orden` INT,
  `addhandler` VARCHAR(255),
  `tabla_caracteristica` VARCHAR(255),
  `campoid` VARCHAR(255),
  `campo_nombre` VARCHAR(255),
  `consulta_dt` TEXT,
  `fila` INT,
  `columna` INT
);

CREATE TABLE `cptcn_button_ficha_individual` (
  `id_elemento_ficha_individual` INT,
  `cod_button_ficha_individual` VARCHAR(255),
  `addhandler` VARCHAR(255),
  `fila` INT,
  `columna` INT
);

CREATE TABLE `cptcn_filtros_candidatos` (
  `id_filtro_candidato` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_filtro_candidato` VARCHAR(255),
  `tipo_filtro_candidato` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_filtros_candidatos_botones` (
  `id_filtro_candidato` INT,
  `texto` TEXT,
  `addhandler_editar` VARCHAR(255),
  `tag_defecto` INT,
  `sql_parcial` TEXT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_2_configurar_estructura` (
  `id_configurar_estructura` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_configurar_estructura` VARCHAR(255),
  `tag_texto` VARCHAR(255),
  `tabla_configurar_estructura` VARCHAR(255),
  `campo_id` VARCHAR(255),
  `campo_cod` VARCHAR(255),
  `ancho_groupbox` INT,
  `tipo_secundario` INT,
  `texto_filtro_proceso` TEXT,
  `orden` INT,
  `limitar_nodo` TEXT
);

CREATE TABLE `cptcn_2_elementos_estructura_listado` (
  `id_elemento_estructura_listado` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_elemento_estructura_listado` VARCHAR(255),
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_estados_activos` (
  `id_estado_activo` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_estado_activo` VARCHAR(255)
);

-- ==========================================================================================
-- selection processes

CREATE TABLE `cptcn_proceso_seleccion` (
  `id_proceso_seleccion` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_proceso_seleccion` VARCHAR(255),
  `id_asunto` INT,
  `visible` VARCHAR(1) DEFAULT '1',
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_datos_caracteristicas_proceso_seleccion` (
  `id_datos_caracteristicas_proceso_seleccion` INT AUTO_INCREMENT PRIMARY KEY,
  `id_proceso_seleccion` INT,
  `id_caracteristica` INT,
  `id_valor` INT,
  `valor` TEXT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_datos_estados_proceso_seleccion` (
  `id_estado_proceso_seleccion` INT AUTO_INCREMENT PRIMARY KEY,
  `id_proceso_seleccion` INT,
  `id_estado_activo` INT,
  `f_estado_activo` DATETIME,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_subcapitulos` (
  `id_subcapitulo` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_subcapitulo` VARCHAR(255),
  `id_proceso_seleccion` INT,
  `id_agrupacion` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_categorias` (
  `id_categoria` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_categoria` VARCHAR(255),
  `oficialia` VARCHAR(255),
  `descripcion` TEXT,
  `orden` INT,
  `imprimir_negrita` INT DEFAULT 0,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_turnos` (
  `id_turno` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_turno` VARCHAR(255),
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_capitulo_turno` (
  `id_capitulo_turno` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_capitulo_turno` VARCHAR(255),
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_empleado_vacio` (
  `id_empleado_vacio` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_empleado_vacio` VARCHAR(255),
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_subperiodos` (
  `id_subperiodo` INT,
  `id_proceso_seleccion` INT,
  `f_inicio` DATE,
  `f_fin` DATE,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_nodos` (
  `id_nodo` INT AUTO_INCREMENT PRIMARY KEY,
  `tabla` VARCHAR(255),
  `campo_id` VARCHAR(255),
  `tag` VARCHAR(10),
  `nombre` VARCHAR(255),
  `id_tabla` INT AS (COALESCE(cod_empleado, id_empleado_vacio, id_categoria, id_turno, id_subcapitulo, id_elemento_estructura_listado, id_proceso_seleccion)) VIRTUAL,
  `sql` TEXT AS (CONCAT('SELECT ', campo_id, ', ', CASE campo_id WHEN 'cod_empleado' THEN 'nombre_completo' WHEN 'id_categoria' THEN 'descripcion' ELSE REPLACE(campo_id, 'id_', 'cod_') END, ' FROM ', tabla, ' WHERE ', campo_id, ' = ', COALESCE(cod_empleado, id_empleado_vacio, id_categoria, id_turno, id_subcapitulo, id_elemento_estructura_listado, id_proceso_seleccion))) VIRTUAL,
  `id_proceso_seleccion` INT,
  `id_elemento_estructura_listado` INT,
  `id_subcapitulo` INT,
  `id_categoria` INT,
  `id_turno` INT,
  `cod_empleado` INT,
  `id_empleado_vacio` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_nodo_estructura` (
  `id_estructura` INT AUTO_INCREMENT PRIMARY KEY,
  `id_proceso_seleccion` INT,
  `id_nodo` INT,
  `id_padre` INT,
  `orden` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_listados` (
  `id_listado` INT AUTO_INCREMENT PRIMARY KEY,
  `id_proceso_seleccion` INT,
  `id_estructura` INT,
  `id_elemento_estructura_listado` INT,
  `cod_empleado` INT,
  `id_subperiodo` INT,
  `id_subcapitulo` INT,
  `id_categoria` INT,
  `id_turno` INT,
  `id_puesto` INT,
  `inicio` DATE,
  `fin` DATE,
  `porcentaje_jornada` DECIMAL(10,2),
  `id_vinculacion` INT,
  `tipo_periodo` INT,
  `confirmado` VARCHAR(255),
  `zona` VARCHAR(255),
  `incorporado` INT,
  `reserva` INT DEFAULT 0,
  `baja` INT DEFAULT 0,
  `casero` INT DEFAULT 0,
  `conductor` INT DEFAULT 0,
  `comentario_vehiculo` VARCHAR(255),
  `visible_excel` INT DEFAULT 0,
  `observaciones_listado` TEXT,
  `eliminar_registro` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_autorizacion_coincidir_periodo` (
  `cod_empleado` INT,
  `id_proceso_seleccion` INT,
  `inicio` DATE,
  `fin` DATE,
  `respuesta` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP
);

CREATE TABLE `cptcn_documentacion` (
  `id_documentacion` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_documentacion` VARCHAR(255),
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_datos_caracteristicas_categorias` (
  `id_proceso_seleccion` INT,
  `id_categoria` INT,
  `requerido` INT,
  `reservas` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_datos_caracteristicas_documentacion` (
  `id_proceso_seleccion` INT,
  `id_documentacion` INT,
  `requerido` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_conversacion` (
  `id_conversacion` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_empleado` INT,
  `id_proceso_seleccion` INT,
  `id_asunto` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_datos_caracteristicas_conversacion` (
  `id_conversacion` INT,
  `id_caracteristica` INT,
  `id_valor` INT,
  `valor` TEXT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_causas_bajadefinitiva` (
  `id_causa_bajadefinitiva` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_causa_bajadefinitiva` VARCHAR(255),
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_bajasdefinitivas` (
  `id_bajadefinitiva` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_empleado` INT,
  `id_causa` INT,
  `e_levantar_bajadefinitiva` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_categorias_jr` (
  `id_categoria_jr` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_empleado` INT,
  `id_delegacion` INT,
  `id_puesto` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_alertas` (
  `cod_empleado` INT,
  `id_proceso_seleccion` INT,
  `id_asunto` INT,
  `mensaje` TEXT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP
);

CREATE TABLE `cptcn_temp_excel` (
  `cod_empleado` INT,
  `texto_columna` TEXT,
  `texto` TEXT
);

CREATE TABLE `DodoM_contrato_cliente` (
  `id_proceso_seleccion` INT,
  `id_asunto` INT
);

CREATE TABLE `CalveTix_contrato_cliente` (
  `id_proceso_seleccion` INT,
  `id_asunto` INT
);

-- ==========================================================================================
-- lodging and trips

CREATE TABLE `cptcn_hoteles` (
  `id_hotel` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_hotel` VARCHAR(255),
  `direccion` TEXT,
  `poblacion` VARCHAR(255),
  `codigo_postal` VARCHAR(255),
  `provincia` VARCHAR(255),
  `comunidad_autonoma` VARCHAR(255),
  `pais` VARCHAR(255),
  `destino` VARCHAR(255),
  `e_mail` VARCHAR(255),
  `telefono` VARCHAR(255),
  `contacto` VARCHAR(255),
  `observaciones` TEXT,
  `coordenadas` TEXT,
  `id_cliente` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_tipos_habitacion_pax` (
  `id_tipo_habitacion_pax` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_tipo_habitacion_pax` VARCHAR(255)
);

CREATE TABLE `cptcn_tipos_habitacion` (
  `id_tipo_habitacion` INT AUTO_INCREMENT PRIMARY KEY,
  `id_hotel` INT,
  `id_tipo_habitacion_pax` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_tipos_habitacion_precio` (
  `id_tipo_habitacion_precio` INT AUTO_INCREMENT PRIMARY KEY,
  `id_tipo_habitacion` INT,
  `precio` DECIMAL(10,2),
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_regimenes_alojamiento` (
  `id_regimen_alojamiento` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_regimen_alojamiento` VARCHAR(255),
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_canales_reserva` (
  `id_canal_reserva` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_canal_reserva` VARCHAR(255),
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_causas_check_out` (
  `id_causa` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_causa` VARCHAR(255)
);

CREATE TABLE `cptcn_hotel_reservas` (
  `id_hotel_reserva` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_empleado` INT,
  `id_hotel` INT,
  `id_asunto` INT,
  `id_tipo_habitacion` INT,
  `id_regimen_alojamiento` INT,
  `id_canal_reserva` INT,
  `checkin` DATE,
  `checkout` DATE,
  `solicitante` INT,
  `f_solicitud` DATE,
  `observaciones` TEXT,
  `texto_hotel` TEXT,
  `importe` DECIMAL(10,2),
  `modo_devolucion` VARCHAR(255),
  `destino` VARCHAR(255),
  `id_causa` INT,
  `descuento_empleado` DECIMAL(10,2),
  `compartida` INT,
  `anulado` VARCHAR(20),
  `f_anular` DATETIME,
  `e_anular` INT,
  `locomocion` DECIMAL(10,2),
  `dieta` DECIMAL(10,2),
  `compensacion_por_desplazamiento` DECIMAL(10,2),
  `origen` VARCHAR(255),
  `origen_despl` INT,
  `destino_despl` INT,
  `importe_compensacion` DECIMAL(10,2),
  `salario_local` DECIMAL(10,2),
  `salario_desplazado` DECIMAL(10,2),
  `observaciones_cierre` TEXT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_hotel_requeridos` (
  `id_hotel_requerido` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_empleado` INT,
  `id_proceso_seleccion` INT,
  `id_asunto` INT,
  `id_reserva` INT,
  `inicio` DATE,
  `fin` DATE,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_viajes_medios_transporte` (
  `id_medio_transporte` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_medio_transporte` VARCHAR(255),
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_viajes_agencias` (
  `id_agencia` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_agencia` VARCHAR(255),
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_viajes_reservas` (
  `id_viaje_reserva` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_empleado` INT,
  `id_medio_transporte` INT,
  `id_agencia` INT,
  `id_asunto` INT,
  `ida_vuelta` VARCHAR(20),
  `ida` DATE,
  `vuelta` DATE,
  `origen` VARCHAR(255),
  `destino` VARCHAR(255),
  `destino_obra` VARCHAR(255),
  `solicitante` INT,
  `f_solicitud` DATE,
  `observaciones` TEXT,
  `texto_viaje` TEXT,
  `compartida` INT,
  `f_anular` DATETIME,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_desplazamientos` (
  `origen` VARCHAR(255),
  `destino` VARCHAR(255),
  `estimado_trayecto` DECIMAL(10,2),
  `estimado_ida_vuelta` DECIMAL(10,2),
  `f_eliminar` DATETIME
);

CREATE TABLE `facturas_uploads_alojamientos` (
  `id_upload_alojamiento` INT AUTO_INCREMENT PRIMARY KEY,
  `id_factura` INT,
  `id_hotel_reserva` INT,
  `n_factura` VARCHAR(255),
  `f_factura` DATE,
  `id_upload` INT
);

CREATE TABLE `c_plantillas` (
  `id_plantilla` INT AUTO_INCREMENT PRIMARY KEY,
  `texto_plantilla_prev` TEXT,
  `texto_plantilla_post` TEXT
);

CREATE TABLE `c_variables` (
  `variable` VARCHAR(255),
  `valor_pred` TEXT
);

CREATE TABLE `c_remesas` (
  `id_remesa` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_empleado_envia` INT,
  `fh_creacion` DATETIME,
  `id_plantilla` INT,
  `texto_mensaje_prev` TEXT,
  `texto_mensaje_post` TEXT,
  `notificacion_envio` INT,
  `fh_notificacion_envio` DATETIME,
  `estado` INT
);

CREATE TABLE `c_destinatarios` (
  `id_remesa` INT,
  `cod_empleado_dest` INT,
  `texto_mensaje_prev` TEXT,
  `texto_mensaje_post` TEXT,
  `hash` TEXT,
  `tlf_casado` VARCHAR(255),
  `fh_entrada` DATETIME,
  `texto_link` TEXT
);

-- ==========================================================================================
-- altas y bajas

CREATE TABLE `cptcn_altasbajas_solicitud` (
  `id_solicitud_altabaja` INT AUTO_INCREMENT PRIMARY KEY,
  `id_delegacion` INT,
  `id_centro_cotizacion` INT,
  `tipo` VARCHAR(1),
  `e_tramitar` INT,
  `f_tramitar` DATETIME,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_altasbajas_tiposdeestados` (
  `id_tipodeestado` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_tipodeestado` VARCHAR(255)
);

CREATE TABLE `cptcn_altasbajas_solicitud_estados` (
  `id_estado_solicitud_altabaja` INT AUTO_INCREMENT PRIMARY KEY,
  `id_solicitud_altabaja` INT,
  `id_tipodeestado` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_altasbajas_solicitud_revisiones` (
  `id_revision_solicitud_altabaja` INT AUTO_INCREMENT PRIMARY KEY,
  `id_solicitud_altabaja` INT,
  `revision` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_altasbajas_solicitud_datos` (
  `id_dato_solicitud_altabaja` INT AUTO_INCREMENT PRIMARY KEY,
  `id_solicitud_altabaja` INT,
  `id_revision_solicitud_altabaja` INT,
  `cod_empleado` INT,
  `nombre` VARCHAR(255),
  `nif` VARCHAR(255),
  `naf` VARCHAR(255),
  `f_nacimiento` DATE,
  `subrogado` INT,
  `f_antiguedad` DATE,
  `id_tipodesubrogacion` INT,
  `f_alta_baja` DATE,
  `categoria` VARCHAR(255),
  `id_puesto` INT,
  `grupo_cotizacion` VARCHAR(255),
  `tipo_contrato` VARCHAR(255),
  `duracion` VARCHAR(255),
  `ult_dia` DATE,
  `meses` INT,
  `dias` INT,
  `condiciones` TEXT,
  `observaciones` TEXT,
  `id_causa_baja_contrato` INT,
  `e_anular` INT,
  `f_anular` DATETIME,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_altasbajas_solicitud_autorizacion` (
  `id_autorizacion_solicitud_altabaja` INT AUTO_INCREMENT PRIMARY KEY,
  `id_solicitud_altabaja` INT,
  `id_revision_solicitud_altabaja` INT,
  `administrativa` INT,
  `codigo_vb` VARCHAR(255),
  `ok_vb` INT,
  `f_ok_vb` DATETIME,
  `codigo_direccion` VARCHAR(255),
  `ok_direccion` INT,
  `f_ok_autorizacion` DATETIME,
  `f_modificar` DATETIME,
  `gestor_central` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_altasbajas_tramitar_gestor_central` (
  `id_tramitar` INT AUTO_INCREMENT PRIMARY KEY,
  `e_inicio` INT,
  `f_inicio` DATETIME,
  `e_fin` INT,
  `f_fin` DATETIME
);

CREATE TABLE `cptcn_altasbajas_email_concopia` (
  `id_email_concopia` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_email_concopia` VARCHAR(255),
  `id_solicitud_altabaja` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_altasbajas_causas_baja_contrato` (
  `id_causa_baja_contrato` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_causa_baja_contrato` VARCHAR(255)
);

CREATE TABLE `cptcn_altasbajas_subrogacion_hist_contrato` (
  `id_historico_contrato` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_altasbajas_responsables` (
  `id_tipodeautorizacion` INT,
  `cod_empleado` INT,
  `id_cuenta_cotizacion` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_altasbajas_configurar_email` (
  `id_tipodeautorizacion` INT,
  `texto_envio` TEXT,
  `asunto_envio` VARCHAR(255),
  `destinatarios_copy` TEXT,
  `modo_envio` VARCHAR(255)
);

CREATE TABLE `cptcn_altasbajas_solicitud_documentos_adjuntos` (
  `id_documento_adjunto` INT AUTO_INCREMENT PRIMARY KEY,
  `id_upload_documento_altabaja` INT,
  `id_solicitud_altabaja` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `documentos_altasbajas_uploads` (
  `id_upload_documento_altabaja` INT AUTO_INCREMENT PRIMARY KEY,
  `id_dato_solicitud_altabaja` INT,
  `id_tipo_fichero` INT,
  `id_upload` INT,
  `cod_empleado` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `tipos_ficheros` (
  `id_tipo_fichero` INT AUTO_INCREMENT PRIMARY KEY,
  `tipo_fichero` VARCHAR(255),
  `visible_altas` INT,
  `visible_bajas` INT,
  `id_submodulo` INT,
  `id_ruta` INT
);

CREATE TABLE `rutas` (
  `id_ruta` INT AUTO_INCREMENT PRIMARY KEY,
  `ruta` VARCHAR(255)
);

CREATE TABLE `uploads` (
  `id_upload` INT AUTO_INCREMENT PRIMARY KEY,
  `nombre_fichero` VARCHAR(255),
  `extension` VARCHAR(255),
  `id_estado` INT,
  `id_empleado_upload` INT,
  `fh_upload` DATETIME,
  `tam_bytes` BIGINT,
  `hash` TEXT,
  `id_tipo_fichero` INT
);

CREATE TABLE `ubyquo_uids_email_hash_files` (
  `id_hash_file` INT AUTO_INCREMENT PRIMARY KEY,
  `hash_file` TEXT
);

CREATE TABLE `gestorDocumental_gestion_upload` (
  `id_gestordocumental` INT AUTO_INCREMENT PRIMARY KEY,
  `id_tipo_fichero` INT,
  `documento` VARCHAR(255),
  `tabla_upload` VARCHAR(255),
  `id_ruta` INT,
  `f_eliminar` DATETIME
);

-- ==========================================================================================
-- courses, incidents, scores, notes

CREATE TABLE `cursos` (
  `id_curso` INT AUTO_INCREMENT PRIMARY KEY,
  `curso` VARCHAR(255),
  `descripcion` TEXT,
  `siglas` VARCHAR(255),
  `horas_duracion` INT,
  `nombre_mostrar` VARCHAR(255),
  `observaciones` TEXT,
  `f_ini_vigencia` DATE,
  `f_fin_vigencia` DATE,
  `id_delegacion` INT,
  `id_cliente` INT,
  `id_periodo_validez` INT,
  `id_curso_reemplaza` INT,
  `id_tipo_curso` INT,
  `fh_ult_edicion` DATETIME,
  `cod_empleado_edicion` INT,
  `fh_creacion` DATETIME,
  `cod_empleado_creacion` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `periodos_validez` (
  `id_periodo_validez` INT AUTO_INCREMENT PRIMARY KEY,
  `periodo_validez` VARCHAR(255),
  `int_dias` INT
);

CREATE TABLE `tipos_cursos` (
  `id_tipo_curso` INT AUTO_INCREMENT PRIMARY KEY,
  `tipo_curso` VARCHAR(255)
);

CREATE TABLE `empleados_uploads_cursos` (
  `id_empleado` INT,
  `id_upload` INT,
  `id_curso` INT,
  `f_realizacion` DATE
);

CREATE TABLE `cptcn_formacion_configuracion_generica` (
  `id_formacion_configuracion_generica` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_formacion_configuracion_generica` VARCHAR(255),
  `visible` VARCHAR(1) DEFAULT '1',
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_formacion_configuracion_generica_cursos` (
  `id_formacion_configuracion_generica_curso` INT AUTO_INCREMENT PRIMARY KEY,
  `id_formacion_configuracion_generica` INT,
  `id_curso` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_formacion_cursos_compatibles` (
  `id_curso` INT,
  `concatenar` VARCHAR(255),
  `id_compatible` INT
);

CREATE TABLE `cptcn_formacion_requerida` (
  `id_formacion_requerida` INT AUTO_INCREMENT PRIMARY KEY,
  `id_formacion_configuracion_generica_curso` INT,
  `id_proceso_seleccion` INT,
  `id_tipo_formacion` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_formacion_aplica_a` (
  `id_aplica_a` INT AUTO_INCREMENT PRIMARY KEY,
  `id_formacion_requerida` INT,
  `id_formacion_configuracion_generica` INT,
  `id_categoria` INT,
  `id_formacion_rol` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_formacion_roles` (
  `id_formacion_rol` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_formacion_rol` VARCHAR(255),
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_formacion_rol_asignado` (
  `id_rol_asignado` INT AUTO_INCREMENT PRIMARY KEY,
  `id_proceso_seleccion` INT,
  `cod_empleado` INT,
  `id_formacion_rol` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_tipos_formacion` (
  `id_tipo_formacion` INT AUTO_INCREMENT PRIMARY KEY,
  `orden` INT
);

CREATE TABLE `cptcn_incidencias` (
  `id_incidencia` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_empleado` INT,
  `abierta_por` INT,
  `centro_incidencia` VARCHAR(255),
  `f_incidencia` DATE,
  `titulo` VARCHAR(255),
  `descripcion` TEXT,
  `id_triple_a` INT,
  `id_cliente` INT,
  `id_centro_trabajo` INT,
  `no_contratar` INT,
  `id_incidencia_gravedad` INT,
  `f_levantar` DATETIME,
  `e_levantar` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_incidencias_definicion_triple_AAA` (
  `id_triple_a` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_triple_a` VARCHAR(255)
);

CREATE TABLE `cptcn_incidencias_triple_AAA` (
  `id_incidencia_AAA` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_empleado` INT,
  `id_triple_a` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_puntuaciones_mandos` (
  `id_puntuacion_mando` INT AUTO_INCREMENT PRIMARY KEY,
  `id_asunto` INT,
  `mando` INT,
  `id_tipo_obra` INT,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_puntuaciones` (
  `id_puntuacion` INT AUTO_INCREMENT PRIMARY KEY,
  `id_puntuacion_mando` INT,
  `cod_empleado` INT,
  `valor` DECIMAL(10,2),
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `cptcn_blocknotas` (
  `id_blocknotas` INT AUTO_INCREMENT PRIMARY KEY,
  `cod_empleado` INT,
  `nota` TEXT,
  `f_nota` DATE,
  `e_crear` INT,
  `f_crear` DATETIME DEFAULT CURRENT_TIMESTAMP,
  `e_eliminar` INT,
  `f_eliminar` DATETIME
);

CREATE TABLE `empleados_uploads_cv` (
  `id_empleado` INT,
  `id_upload` INT,
  `tipo_cv` VARCHAR(255),
  `id_empleado_creacion` INT,
  `fh_creacion` DATETIME
);

CREATE TABLE `empleados_uploads_CPD` (
  `id_empleado` INT,
  `id_upload` INT,
  `f_caducidad` DATE,
  `id_firma` INT,
  `fh_firma` DATETIME
);

CREATE VIEW `empleados_dlg_gestion_ult` AS SELECT id_empleado, MAX(id_empleado_dlg_gestion) AS ult_id_empleado_dlg_gestion FROM empleados_dlg_gestion GROUP BY id_empleado;

