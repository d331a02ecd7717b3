-- Filas de semilla de los procesos de selección de la ventana principal.
-- Se carga después de db/seed.sql; idempotente. Ids propios en 92000-92999 salvo los que fija el código.

SET NAMES utf8mb4;

-- ===================================================================== menú PROCESO
-- Pestaña de menú con las acciones sobre la pestaña de un proceso abierto (doble clic en la lista:
-- configurar_proyecto, nombre "id#1", Tag 1). Cada botón se llama como su método
-- (asignar_evento_dinamico_button_name, MouseClick) y su Tag es el elemento secundario, si lo hay.
INSERT IGNORE INTO cptcn_menu_principal_form (id_menu, cod_menu, ordinal, tag_visibles) VALUES (92001, 'PROCESO', 6, '0');
INSERT INTO cptcn_menu_submenu_form (id_menu, ordinal, addhandler_MouseClick, cod_submenu, tag, image_button)
 SELECT m.* FROM (
  SELECT 92001 AS id_menu, 0 AS ordinal, 'refrescar_arbol' AS addhandler_MouseClick, 'Refrescar árbol' AS cod_submenu, '0' AS tag, 'filtro' AS image_button
  UNION ALL SELECT 92001, 1, 'Añadir_subcapitulo', 'Añadir subcapítulo', '0', 'mas1'
  UNION ALL SELECT 92001, 2, 'Actualizar_categorias', 'Actualizar categorías', '0', 'multiple'
  UNION ALL SELECT 92001, 3, 'bt_baja_Click', 'Baja', '0', 'baja_empleado'
  UNION ALL SELECT 92001, 4, 'crear_listado_excel', 'Listado Excel', '0', 'excel'
  UNION ALL SELECT 92001, 5, 'Seleccionar_secundarios_sin_caracteristicas', 'Categorías', '2', 'multiple'
  UNION ALL SELECT 92001, 6, 'Seleccionar_secundarios_sin_caracteristicas', 'Documentación', '5', 'notas') AS m
 WHERE NOT EXISTS (SELECT 1 FROM cptcn_menu_submenu_form WHERE id_menu = 92001);

-- 2 = categorías y 5 = documentación (ids fijos en Seleccionar_secundarios_sin_caracteristicas):
-- tabla del catálogo, tabla de datos por proceso, campo id y columnas que muestra su consulta.
INSERT IGNORE INTO cptcn_elementos_secundarios (id_elemento_secundario, tabla_elemento_secundario, tabla_caracteristicas, campo_id, campos_caracteristicas_mostrar) VALUES
 (2, 'cptcn_categorias', 'cptcn_datos_caracteristicas_categorias', 'id_categoria', 'c.requerido, c.reservas'),
 (5, 'cptcn_documentacion', 'cptcn_datos_caracteristicas_documentacion', 'id_documentacion', 'c.requerido');

-- Botones de los paneles secundarios: el Tag (addhandler) es el método de SeleccionPersonal.
INSERT INTO cptcn_button_secundarios (id_elemento_secundario, name_button, cod_button_secundario, addhandler, fila, columna)
 SELECT 5, 'bt_guardar_documentacion', 'Guardar documentación', 'Añadir_documentacion', 0, 0 FROM DUAL
 WHERE NOT EXISTS (SELECT 1 FROM cptcn_button_secundarios WHERE id_elemento_secundario = 5 AND addhandler = 'Añadir_documentacion');
INSERT INTO cptcn_button_secundarios (id_elemento_secundario, name_button, cod_button_secundario, addhandler, fila, columna)
 SELECT 2, 'bt_guardar_categorias', 'Guardar categorías', 'Añadir_categorias', 0, 0 FROM DUAL
 WHERE NOT EXISTS (SELECT 1 FROM cptcn_button_secundarios WHERE id_elemento_secundario = 2 AND addhandler = 'Añadir_categorias');
INSERT INTO cptcn_button_secundarios (id_elemento_secundario, name_button, cod_button_secundario, addhandler, fila, columna)
 SELECT 5, 'bt_refrescar_documentacion', 'Refrescar', 'refresh_proceso_Seleccion', 0, 1 FROM DUAL
 WHERE NOT EXISTS (SELECT 1 FROM cptcn_button_secundarios WHERE id_elemento_secundario = 5 AND addhandler = 'refresh_proceso_Seleccion');

INSERT IGNORE INTO cptcn_documentacion (id_documentacion, cod_documentacion, e_crear) VALUES
 (92001, 'DNI', 1), (92002, 'CURSO PRL 20 HORAS', 1), (92003, 'RECONOCIMIENTO MEDICO', 1);

-- ===================================================================== subperiodos
-- Panel del elemento 92001 (menú SELECCION, crear_panel_submenu_sin_tabpage) sobre la pestaña de
-- procesos (Tag 1): el combo "Subperiodo" (se escribe su número), las fechas Inicio y Fin y la
-- rejilla de procesos abiertos, que Añadir_subperiodos recorre.
INSERT IGNORE INTO cptcn_elementos_generales (id_elemento_general, tag_texto, tabla_elemento_general, campo_id, tabla_caracteristicas,
  addhandler_metodo, addhandler_clase, formato_dtg_metodo, formato_dtg_clase, id_elemento_general_del_secundario) VALUES
 (92001, 'SUBPERIODOS', 'cptcn_subperiodos', 'id_subperiodo', 'cptcn_subperiodos',
  'wm_caracteristicas_de_proceso_seleccion', 'wm_caracteristicas_de_proceso_seleccion', 1, 1, 1);
INSERT IGNORE INTO cptcn_caracteristicas (id_caracteristica, id_elemento_general, id_tipo_caracteristica, cod_caracteristica, orden,
  id_cuadro_herramienta, addhandler, tabla_caracteristica, campoid, campo_nombre, filtro_asunto) VALUES
 (92001, 92001, 1, 'Subperiodo', 1, 1, NULL, NULL, NULL, NULL, 0),
 (92002, 92001, 1, 'Inicio_subperiodo', 2, 3, NULL, NULL, NULL, NULL, 0),
 (92003, 92001, 1, 'Fin_subperiodo', 3, 3, NULL, NULL, NULL, NULL, 0);
INSERT INTO cptcn_button (id_elemento_general, name_button, cod_button, addhandler, fila, columna)
 SELECT 92001, 'bt_guardar_subperiodo', 'Guardar subperiodo', 'Añadir_subperiodos', 0, 0 FROM DUAL
 WHERE NOT EXISTS (SELECT 1 FROM cptcn_button WHERE id_elemento_general = 92001);
INSERT INTO cptcn_menu_submenu_form (id_menu, ordinal, addhandler_MouseClick, cod_submenu, tag, image_button)
 SELECT 1, 5, 'crear_panel_submenu_sin_tabpage', 'Subperiodos', '92001', 'checkverde' FROM DUAL
 WHERE NOT EXISTS (SELECT 1 FROM cptcn_menu_submenu_form WHERE id_menu = 1 AND tag = '92001');

-- Categorías pedidas y documentación requerida del proceso 1.
INSERT INTO cptcn_datos_caracteristicas_categorias (id_proceso_seleccion, id_categoria, requerido, reservas, e_crear)
 SELECT 1, 1, 4, 1, 1 FROM DUAL
 WHERE NOT EXISTS (SELECT 1 FROM cptcn_datos_caracteristicas_categorias WHERE id_proceso_seleccion = 1 AND id_categoria = 1);
INSERT INTO cptcn_datos_caracteristicas_categorias (id_proceso_seleccion, id_categoria, requerido, reservas, e_crear)
 SELECT 1, 3, 2, 0, 1 FROM DUAL
 WHERE NOT EXISTS (SELECT 1 FROM cptcn_datos_caracteristicas_categorias WHERE id_proceso_seleccion = 1 AND id_categoria = 3);
INSERT INTO cptcn_datos_caracteristicas_documentacion (id_proceso_seleccion, id_documentacion, requerido, e_crear)
 SELECT 1, 92001, 1, 1 FROM DUAL
 WHERE NOT EXISTS (SELECT 1 FROM cptcn_datos_caracteristicas_documentacion WHERE id_proceso_seleccion = 1 AND id_documentacion = 92001);

-- ===================================================================== candidatos de las pruebas
-- Dos candidatos sin contrato para las pruebas de estructura y ficha (la baja definitiva de la
-- ficha se prueba con 92002).
INSERT IGNORE INTO empleados (cod_empleado, cod_RRHH, apellidos, nombre, dni, dni_num, dni_letra, num_seg_soc, f_nacimiento, sexo,
  nacionalidad, tlf_personal_1, delegacion_domicilio, delegacion_por_defecto, oficio, categoria_tipo, id_origen, cod_empleado_creacion) VALUES
 (92001, 'RH92001', 'PROCESOS PRUEBA', 'ALBERTO', '92001001A', '92001001', 'A', '289200100101', '1986-05-10', 'H',
  'ESPAÑOLA', '692001001', 'MADRID', 'MADRID', 'SOLDADOR', 'OBRA', 1, 1),
 (92002, 'RH92002', 'PROCESOS PRUEBA', 'BEATRIZ', '92002002B', '92002002', 'B', '289200200202', '1991-08-21', 'M',
  'ESPAÑOLA', '692002002', 'MADRID', 'MADRID', 'TUBERO', 'OBRA', 1, 1);
