Partial Public Class ConsultasCaptador

    ''' <summary>
    ''' Builds and returns the SQL text only; nothing is executed here. Both ids are written into
    ''' the text as integer literals. A process with no live root structure node yields an empty
    ''' result.
    ''' </summary>
    Function consulta_listado_excel_completo(ByVal id_proceso_seleccion As Integer, ByVal id_asunto As Integer) As String

        ' Built first because its text is embedded as the cursos CTE inside the main statement.
        Dim sConsultaCursos As String = consulta_cursos(id_proceso_seleccion, id_asunto)

        ' The statement walks the structure tree at most five levels below the root node through
        ' chained LEFT JOINs on id_padre, so deeper nodes never appear. Each output row takes
        ' cod_empleado from the first non-null level, b through f, and attaches the emp subquery
        ' where COD_RRHH equals that value. Nodes tagged '1001' get '-' plus id_estructura on both
        ' sides, so node 42 matches as '-42'. Rows are sorted by orden1 to orden5. @inicio and
        ' @fin set the 5-day overlap margin between processes in ol and the 30-day RM status
        ' margins in rm.
        Dim sConsulta As String
		' The text holds two statements: the SET fills session variables and the WITH query reads
		' them. They must run as one batch on the same connection, or @inicio, @fin and the id
		' variables are NULL in the second statement.
		sConsulta = "SET @id_proceso_seleccion := " & id_proceso_seleccion & ", @id_asunto:= " & id_asunto & ", " &
		"@inicio:=(SELECT DATE_FORMAT(IF(c.id_caracteristica =1, DATE_FORMAT(c.valor, '%Y-%m-%d'), ''), '%Y-%m-%d') as inicio " &
		"FROM cptcn_proceso_seleccion as p " &
		"LEFT JOIN cptcn_datos_caracteristicas_proceso_seleccion as c on c.id_proceso_seleccion=p.id_proceso_seleccion AND c.f_eliminar IS NULL " &
		"WHERE p.id_proceso_seleccion = " & id_proceso_seleccion & " and c.id_caracteristica = 1), " & vbCrLf &
		"@fin:=(SELECT DATE_FORMAT(IF(c.id_caracteristica =2, DATE_FORMAT(c.valor, '%Y-%m-%d'), ''), '%Y-%m-%d') as fin " &
		"FROM cptcn_proceso_seleccion as p " &
		"LEFT JOIN cptcn_datos_caracteristicas_proceso_seleccion as c on c.id_proceso_seleccion=p.id_proceso_seleccion AND c.f_eliminar IS NULL " &
		"WHERE p.id_proceso_seleccion = " & id_proceso_seleccion & " and c.id_caracteristica = 2); " & vbCrLf &
		"WITH estr AS ( WITH v AS ( SELECT id_empleado, id_puesto, puesto_solvirel AS puesto FROM excel_empleados_categoria_superior), " & vbCrLf &
		"											c AS ( SELECT c.cod_empleado, c.id_puesto, p.puesto FROM cptcn_categorias_jr AS c LEFT JOIN fr_puestos AS p ON p.id_puesto = c.id_puesto WHERE c.f_eliminar IS NULL), " & vbCrLf &
		"                                            l AS ( SELECT l.id_listado, l.id_estructura, UCASE(if(l.incorporado=1, 'incorporado', l.inicio)) as FECHA_INCORP FROM cptcn_listados as l WHERE l.f_eliminar IS NULL AND l.id_proceso_seleccion = @id_proceso_seleccion)" & vbCrLf &
		"									SELECT b.id_estructura, b.id_padre, n.tag, b.id_nodo, n.nombre, if(n.tag='1000', IFNULL(c.puesto, IFNULL( v.puesto, '' )), NULL) AS puesto, b.orden, if(n.tag='1000', n.cod_empleado, if(n.tag='1001', CONCAT('-',b.id_estructura), NULL)) AS cod_empleado, l.FECHA_INCORP " & vbCrLf &
		"									FROM cptcn_nodo_estructura AS b " & vbCrLf &
		"									LEFT JOIN cptcn_nodos AS n ON n.id_nodo = b.id_nodo " & vbCrLf &
		"									LEFT JOIN v ON v.id_empleado = n.id_tabla " & vbCrLf &
		"									LEFT JOIN c ON c.cod_empleado = n.id_tabla" & vbCrLf &
		"                                    LEFT JOIN l on l.id_estructura=b.id_estructura" & vbCrLf &
		"									WHERE b.f_eliminar IS NULL AND b.id_proceso_seleccion = @id_proceso_seleccion )" & vbCrLf &
		"	SELECT 		" & vbCrLf &
		"		b.id_estructura as nivel1," & vbCrLf &
		"		UCASE(if(b.tag='1000', CONCAT(b.nombre, ' (', b.puesto, ')'), if(b.tag='1001', SUBSTRING_INDEX(b.nombre, ' ', 1), b.nombre))) as nodo1," & vbCrLf &
		"		b.tag as tag1," & vbCrLf &
		"		b.orden as orden1," & vbCrLf &
		"		c.id_estructura as nivel2," & vbCrLf &
		"		UCASE(if(c.tag='1000', CONCAT(c.nombre, ' (', c.puesto, ')'), if(c.tag='1001', SUBSTRING_INDEX(c.nombre, ' ', 1), c.nombre))) as nodo2," & vbCrLf &
		"		c.tag as tag2," & vbCrLf &
		"		c.orden as orden2," & vbCrLf &
		"		d.id_estructura as nivel3," & vbCrLf &
		"		UCASE(if(d.tag='1000', CONCAT(d.nombre, ' (', d.puesto, ')'), if(d.tag='1001', SUBSTRING_INDEX(d.nombre, ' ', 1), d.nombre))) as nodo3," & vbCrLf &
		"		d.tag as tag3," & vbCrLf &
		"		d.orden as orden3," & vbCrLf &
		"		e.id_estructura as nivel4," & vbCrLf &
		"		UCASE(if(e.tag='1000', CONCAT(e.nombre, ' (', e.puesto, ')'), if(e.tag='1001', SUBSTRING_INDEX(e.nombre, ' ', 1), e.nombre))) as nodo4," & vbCrLf &
		"		e.tag as tag4," & vbCrLf &
		"		e.orden as orden4," & vbCrLf &
		"		f.id_estructura as nivel5," & vbCrLf &
		"		UCASE(if(f.tag='1000', CONCAT(f.nombre, ' (', f.puesto, ')'), if(f.tag='1001', SUBSTRING_INDEX(f.nombre, ' ', 1), f.nombre))) as nodo5," & vbCrLf &
		"		f.tag as tag5," & vbCrLf &
		"		f.orden as orden5," & vbCrLf &
		"		IFNULL(b.cod_empleado, IFNULL(c.cod_empleado, IFNULL(d.cod_empleado, IFNULL(e.cod_empleado,IFNULL(f.cod_empleado,NULL))))) as cod_empleado," & vbCrLf &
		"		a.id_proceso_seleccion," & vbCrLf &
		"		IFNULL(b.FECHA_INCORP, IFNULL(c.FECHA_INCORP, IFNULL(d.FECHA_INCORP, IFNULL(e.FECHA_INCORP,IFNULL(f.FECHA_INCORP,NULL))))) as FECHA_INCORP," & vbCrLf &
		"		emp.*		" & vbCrLf &
		"	FROM (" & vbCrLf &
		"				SELECT" & vbCrLf &
		"					* " & vbCrLf &
		"				FROM " & vbCrLf &
		"					cptcn_nodo_estructura " & vbCrLf &
		"				WHERE " & vbCrLf &
		"					id_proceso_seleccion = @id_proceso_seleccion AND id_padre IS NULL AND f_eliminar IS NULL" & vbCrLf &
		"				) a " & vbCrLf &
		"	LEFT JOIN " & vbCrLf &
		"		estr as b ON a.id_estructura = b.id_padre" & vbCrLf &
		"	LEFT JOIN " & vbCrLf &
		"		estr as c ON b.id_estructura = c.id_padre " & vbCrLf &
		"	LEFT JOIN " & vbCrLf &
		"		estr as d ON c.id_estructura = d.id_padre" & vbCrLf &
		"	LEFT JOIN " & vbCrLf &
		"		estr as e ON d.id_estructura = e.id_padre" & vbCrLf &
		"	LEFT JOIN " & vbCrLf &
		"		estr as f ON e.id_estructura = f.id_padre " & vbCrLf &
		"	LEFT JOIN " & vbCrLf &
		"		cptcn_nodos as n on n.id_nodo = a.id_nodo" & vbCrLf &
		"	LEFT JOIN (" & vbCrLf &
		"	WITH v AS (WITH v AS ( SELECT DISTINCT e.id_empleado, e.id_puesto, e.puesto_solvirel AS puesto, es.id_proceso_seleccion FROM excel_empleados_categoria_superior as e LEFT JOIN cptcn_nodos as n on n.cod_empleado=e.id_empleado LEFT JOIN cptcn_nodo_estructura as es on es.id_nodo=n.id_nodo WHERE es.id_proceso_seleccion = @id_proceso_seleccion), c AS ( SELECT c.cod_empleado, c.id_puesto, p.puesto " & vbCrLf &
		"	FROM cptcn_categorias_jr AS c LEFT JOIN fr_puestos AS p ON p.id_puesto = c.id_puesto LEFT JOIN cptcn_nodos as n on n.cod_empleado=c.cod_empleado LEFT JOIN cptcn_nodo_estructura as es on es.id_nodo=n.id_nodo WHERE es.id_proceso_seleccion = @id_proceso_seleccion AND c.f_eliminar IS NULL) SELECT e.cod_empleado,  IFNULL(c.puesto, IFNULL( v.puesto, '' )) " & vbCrLf &
		"	AS puesto FROM empleados as e LEFT JOIN c ON c.cod_empleado = e.cod_empleado LEFT JOIN v ON v.id_empleado = e.cod_empleado WHERE v.id_proceso_seleccion = @id_proceso_seleccion), 	" & vbCrLf &
		"	pt as (SELECT DISTINCT p.cod_empleado, avg(p.valor) over w as punt_media FROM cptcn_puntuaciones as p LEFT JOIN cptcn_nodos as n on n.cod_empleado=p.cod_empleado LEFT JOIN cptcn_nodo_estructura as es on es.id_nodo=n.id_nodo WHERE es.id_proceso_seleccion = @id_proceso_seleccion window w as (PARTITION BY p.cod_empleado)), 	" & vbCrLf &
		"	-- hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 LEFT JOIN cptcn_nodos as n on n.cod_empleado=hc.cod_empleado LEFT JOIN cptcn_nodo_estructura as es on es.id_nodo=n.id_nodo WHERE es.id_proceso_seleccion = @id_proceso_seleccion AND ((hc.f_baja > ADDDATE(NOW(),-365*3)	or hc.f_baja IS NULL))), 	" & vbCrLf &
		"	-- hc as (SELECT hc.*,  IF(ISNULL(sb.id_historico_contrato), NULL, 'SBG') as subrogado FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 LEFT JOIN cptcn_nodos as n on n.cod_empleado=hc.cod_empleado LEFT JOIN cptcn_nodo_estructura as es on es.id_nodo=n.id_nodo LEFT JOIN cptcn_altasbajas_subrogacion_hist_contrato as sb on sb.id_historico_contrato=hc.id_historico_contrato WHERE es.id_proceso_seleccion = @id_proceso_seleccion AND sb.f_eliminar IS NULL), 	" & vbCrLf &
		"	htl as (SELECT GROUP_CONCAT(DISTINCT z.reserva_hotel, ' - ') as reserva_hotel, z.id_asunto, z.cod_empleado FROM( SELECT hr.id_asunto, hr.cod_empleado, CONCAT( h.cod_hotel, '_', hr.checkin, '_', hr.checkout ) AS reserva_hotel FROM cptcn_hotel_reservas AS hr LEFT JOIN cptcn_proceso_seleccion AS p ON p.id_asunto = hr.id_asunto LEFT JOIN cptcn_hoteles AS h ON h.id_hotel = hr.id_hotel AND h.f_eliminar IS NULL LEFT JOIN cptcn_nodos AS n ON n.cod_empleado = hr.cod_empleado LEFT JOIN cptcn_nodo_estructura AS es ON es.id_nodo = n.id_nodo WHERE es.id_proceso_seleccion = @id_proceso_seleccion AND hr.f_eliminar IS NULL AND hr.id_asunto = @id_asunto AND hr.anulado IS NULL GROUP BY	hr.cod_empleado, hr.checkin, hr.checkout) as z GROUP BY z.cod_empleado), " & vbCrLf &
		"	cs as (WITH c AS (SELECT DISTINCT l.id_proceso_seleccion, e.nombre_completo AS casero, ROW_NUMBER() over w as orden FROM cptcn_listados AS l LEFT JOIN empleados AS e ON e.cod_empleado = LEFT ( l.casero, INSTR( l.casero, '#' )- 1 ) WHERE l.id_proceso_seleccion = @id_proceso_seleccion AND l.f_eliminar IS NULL AND NOT l.casero IS NULL AND RIGHT(l.casero,1)='s' window w AS (PARTITION BY l.id_proceso_seleccion)) SELECT l.cod_empleado, CONCAT('CASA ', c.orden, IF(count(e.nombre_completo) over w1=1, '(solo)', '')) as casa, e.nombre_completo AS casero, e.cod_empleado as cod_casero, count(e.nombre_completo) over w1 as cuenta FROM cptcn_listados AS l LEFT JOIN empleados AS e ON e.cod_empleado = LEFT ( l.casero, INSTR( l.casero, '#' )- 1 ) LEFT JOIN c on c.casero=e.nombre_completo WHERE l.id_proceso_seleccion = @id_proceso_seleccion AND l.f_eliminar IS NULL AND NOT l.casero IS NULL window w1 AS (PARTITION BY e.nombre_completo) ORDER BY casa)," & vbCrLf &
		"	cd as (WITH c AS (SELECT DISTINCT l.id_proceso_seleccion, e.nombre_completo AS conductor, ROW_NUMBER() over w as orden FROM cptcn_listados AS l LEFT JOIN empleados AS e ON e.cod_empleado = LEFT ( l.conductor, INSTR( l.conductor, '#' )- 1 ) WHERE l.id_proceso_seleccion = @id_proceso_seleccion AND l.f_eliminar IS NULL AND NOT l.conductor IS NULL AND RIGHT(l.conductor,1)='s' window w AS (PARTITION BY l.id_proceso_seleccion)) SELECT l.cod_empleado, CONCAT('VH ', c.orden, IF(count( e.nombre_completo ) over w1 = 1, '(solo)', IF( l.cod_empleado = e.cod_empleado, ' (c)', '' ))) AS vehiculo, e.nombre_completo AS conductor, e.cod_empleado as cod_conductor, count(e.nombre_completo) over w1 as cuenta FROM cptcn_listados AS l LEFT JOIN empleados AS e ON e.cod_empleado = LEFT ( l.conductor, INSTR( l.conductor, '#' )- 1 ) LEFT JOIN c on c.conductor=e.nombre_completo WHERE l.id_proceso_seleccion = @id_proceso_seleccion AND l.f_eliminar IS NULL AND NOT l.conductor IS NULL window w1 AS (PARTITION BY e.nombre_completo) ORDER BY vehiculo)," & vbCrLf &
		"	jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), " & vbCrLf &
		"			cc as (SELECT hc.cod_empleado, ccc.id_delegacion FROM historico_contratos as hc LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion " & vbCrLf &
		"						LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 " & vbCrLf &
		"						WHERE hc2.cod_empleado = hc.cod_empleado))," & vbCrLf &
		"			hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 " & vbCrLf &
		"						WHERE ((hc.f_baja > ADDDATE(NOW(),-365*3) or hc.f_baja IS NULL)))" & vbCrLf &
		"	SELECT DISTINCT e.cod_empleado, " & vbCrLf &
		"	IFNULL(d_jr.delegacion, IFNULL(d_dom.delegacion, IFNULL(d_g.delegacion, d_cc.delegacion))) as delegacion, " & vbCrLf &
		"	IFNULL(pm_jr.puesto, IFNULL(pm_fr.puesto, IFNULL(CONCAT(hc.oficio_gestoria,' ', hc.categoria_gestoria), e.oficio))) as puesto," & vbCrLf &
		"	IFNULL(pm_jr.id_puesto, pm_fr.id_puesto) as id_puesto," & vbCrLf &
		"	IFNULL(ep.especialidad, '') as especialidad	" & vbCrLf &
		"	FROM  empleados as e " & vbCrLf &
		"	LEFT JOIN cptcn_categorias_jr AS jr on jr.cod_empleado=e.cod_empleado AND jr.f_eliminar IS NULL " & vbCrLf &
		"	LEFT JOIN empleados_dlg_gestion AS g ON g.id_empleado=e.cod_empleado AND g.f_fin IS NULL " & vbCrLf &
		"	LEFT JOIN cc ON cc.cod_empleado=e.cod_empleado " & vbCrLf &
		"	LEFT JOIN d as d_jr on d_jr.id_delegacion=jr.id_delegacion " & vbCrLf &
		"	LEFT JOIN d as d_dom on d_dom.delegacion=e.delegacion_domicilio " & vbCrLf &
		"	LEFT JOIN d as d_g on d_g.id_delegacion=g.id_delegacion " & vbCrLf &
		"	LEFT JOIN d as d_cc on d_cc.id_delegacion=cc.id_delegacion " & vbCrLf &
		"	LEFT JOIN fr_hist_puestos_empleado as fr on fr.id_empleado=e.cod_empleado AND fr.f_fin IS NULL" & vbCrLf &
		"	LEFT JOIN hc on hc.cod_empleado = e.cod_empleado and hc.f_alta = (select max(h.f_alta) FROM historico_contratos as h where h.cod_empleado=e.cod_empleado)" & vbCrLf &
		"	LEFT JOIN excel_puestos_solvirel as pm_jr ON pm_jr.id_puesto=jr.id_puesto" & vbCrLf &
		"	LEFT JOIN excel_puestos_solvirel as pm_fr ON pm_fr.id_puesto=fr.id_puesto" & vbCrLf &
        "    LEFT JOIN (SELECT p.id_puesto, e.id_especialidad, e.especialidad FROM fr_especialidades as e " & vbCrLf &
        "        LEFT JOIN fr_puestos as p on p.id_especialidad=e.id_especialidad) as ep on ep.id_puesto=jr.id_puesto" & vbCrLf &
		"	LEFT JOIN cptcn_nodos as n on n.cod_empleado=e.cod_empleado LEFT JOIN cptcn_nodo_estructura as es on es.id_nodo=n.id_nodo WHERE es.id_proceso_seleccion = @id_proceso_seleccion " & vbCrLf &
		"	GROUP BY e.cod_empleado " & vbCrLf &
		"	ORDER BY e.cod_empleado), " & vbCrLf &
        "    tlf as (SELECT DISTINCT e.cod_empleado, IFNULL(l.num_largo, IFNULL(e.tlf_personal_1, e.tlf_personal_2)) as telefono FROM empleados AS e LEFT JOIN historico_lineas_empleados AS hl ON e.cod_empleado = hl.id_empleado AND (hl.f_fin IS NULL OR hl.f_fin > NOW() or hl.f_fin=0) AND hl.f_inicio <= NOW() LEFT JOIN lineas_telefonicas AS l ON hl.id_linea = l.id_linea )," & vbCrLf &
		"    e as (SELECT e.cod_empleado, e.cod_RRHH, REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(UCASE(e.apellidos), 'Á', 'A'), 'É','E'), 'Í', 'I'), 'Ó', 'O'), 'Ú','U') as apellidos, " & vbCrLf &
		"	REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(UCASE(e.nombre), 'Á', 'A'), 'É','E'), 'Í', 'I'), 'Ó', 'O'), 'Ú','U') as nombre, e.nacionalidad,	e.permiso_residencia, e.sexo, e.id_estado_civil, " & vbCrLf &
		"	e_c.estado_civil, e.num_seg_soc, e.dni, e.dni_num, e.dni_sf, DATE_FORMAT(e.f_caducidad_dni, '%d/%m/%Y') as f_caducidad_dni, DATE_FORMAT(e.f_nacimiento, '%d/%m/%Y') as f_nacimiento, " & vbCrLf &
		"	e.email_personal, e.tlf_personal_1, e.tlf_personal_2, e.tlf_emergencia, e.avisar_a, e.relacion_aa, e.id_tipo_via, t_v.tipo_via, e.dir_calle, e.dir_num, e.dir_piso, e.dir_pta, e.dir_bloque, " & vbCrLf &
		"	e.dir_pais_residencia, e.dir_CP, REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(e.dir_municipio, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') as dir_municipio, " & vbCrLf &
		"	REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(e.dir_localidad, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') as dir_localidad, " & vbCrLf &
		"	REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(e.dir_provincia, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') as dir_provincia, e.observaciones, e.cc_banco, e.cc_iban, e.cc_entidad, " & vbCrLf &
		"	e.cc_oficina, e.cc_dc, e.cc_cuenta, REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(e.delegacion_domicilio, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') as delegacion_domicilio, " & vbCrLf &
		"	REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(dlg_cc.delegacion, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') As delegacion_cc, " & vbCrLf &
		"	REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(dlg_g.delegacion, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') As delegacion_gestion, DATE_FORMAT(e.f_rm, '%d/%m/%Y') as f_rm, " & vbCrLf &
		"	e.periodicidad_rm, e.tipo_rm, e.e_m, e.recomendado," & vbCrLf &
		"	est.id_estudio, e.estudio, " & vbCrLf &
		"	e.observaciones_laborales, l.num_largo, l.num_corto," & vbCrLf &
		"	e.id_email, e_z.email, e.observaciones_empresa, If(hc.f_baja IS NULL, if(hc.f_alta > NOW(), 'Prevision de entrada', if(hc.f_alta <= NOW(),'Alta', 'Sin Histórico')),if(hc.f_baja < NOW(),'En Cartera', 'Alta (con Baja planificada)')) as estado_empleado, emp_cc.empresa, DATE_FORMAT(hc.f_alta,'%d/%m/%Y') as f_alta, DATE_FORMAT(hc.f_baja,'%d/%m/%Y') as f_baja, oe.origen, GROUP_CONCAT(DISTINCT estu.estudio) AS estudios_todos, puestos.categoria_n, puestos.oficio_n, puestos.profesion_n, puestos.especialidad_n, puestos.puesto_solvirel, DATE_FORMAT(e.updated_at, '%Y/%m/%d %T') as updated_at, DATE_FORMAT(e.created_at, '%Y/%m/%d %T') as created_at, emp_mod.nombre_completo AS cod_empleado_mod, emp_cre.nombre_completo AS cod_empleado_creacion, hc.f_alta AS f_contrato, hc.id_contrato, 1 AS tengo_permiso, IF(ISNULL(sb.id_historico_contrato), NULL, 'SBG') as subrogado FROM empleados AS e " & vbCrLf &
		"LEFT JOIN historico_lineas_empleados AS hl ON e.cod_empleado = hl.id_empleado AND (hl.f_fin IS NULL OR hl.f_fin > NOW()) AND hl.f_inicio <= NOW() " & vbCrLf &
		"LEFT JOIN lineas_telefonicas AS l ON hl.id_linea = l.id_linea " & vbCrLf &
		"LEFT JOIN historico_contratos AS hc ON hc.cod_empleado = e.cod_empleado AND hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 WHERE hc2.cod_empleado = e.cod_empleado) " & vbCrLf &
		"LEFT JOIN empleados AS emp_mod ON e.cod_empleado_mod = emp_mod.cod_empleado " & vbCrLf &
		"LEFT JOIN empleados AS emp_cre ON e.cod_empleado_creacion = emp_cre.cod_empleado " & vbCrLf &
		"LEFT JOIN origenes_empleados AS oe ON oe.id_origen = e.id_origen " & vbCrLf &
		"LEFT JOIN tipo_vias AS t_v ON e.id_tipo_via = t_v.id_tipo_via " & vbCrLf &
		"LEFT JOIN estados_civiles AS e_c ON e.id_estado_civil = e_c.id_estado_civil " & vbCrLf &
		"LEFT JOIN emails_zimbra AS e_z ON e.id_email = e_z.id_email " & vbCrLf &
		"LEFT JOIN estudios AS est ON est.id_estudio = e.id_estudio " & vbCrLf &
		"LEFT JOIN empleados_uploads_estudios AS rel_e_e ON rel_e_e.id_empleado = e.cod_empleado " & vbCrLf &
		"LEFT JOIN estudios AS estu ON estu.id_estudio = rel_e_e.id_estudio " & vbCrLf &
		"LEFT JOIN centros_cotizacion AS cc On cc.id_centro_cotizacion = hc.id_centro_cotizacion " & vbCrLf &
		"LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cc.id_cuenta_cotizacion " & vbCrLf &
		"LEFT JOIN empresas AS emp_cc ON emp_cc.id_empresa = ccc.id_empresa " & vbCrLf &
		"LEFT JOIN delegaciones AS dlg_cc ON dlg_cc.id_delegacion = ccc.id_delegacion " & vbCrLf &
		"LEFT JOIN cptcn_altasbajas_subrogacion_hist_contrato as sb on sb.id_historico_contrato=hc.id_historico_contrato" & vbCrLf &
		"LEFT JOIN empleados_dlg_gestion_ult AS edlg_u ON edlg_u.id_empleado = e.cod_empleado " & vbCrLf &
		"LEFT JOIN empleados_dlg_gestion AS edlg ON edlg.id_empleado_dlg_gestion = edlg_u.ult_id_empleado_dlg_gestion " & vbCrLf &
		"LEFT JOIN delegaciones AS dlg_g ON dlg_g.id_delegacion = edlg.id_delegacion LEFT JOIN excel_empleados_categoria_superior AS puestos ON e.cod_empleado = puestos.id_empleado" & vbCrLf &
		"	LEFT JOIN cptcn_nodos as n on n.cod_empleado=e.cod_empleado LEFT JOIN cptcn_nodo_estructura as es on es.id_nodo=n.id_nodo WHERE es.id_proceso_seleccion = @id_proceso_seleccion	GROUP BY e.cod_empleado" & vbCrLf &
		"	ORDER BY e.updated_at DESC)," & vbCrLf &
		"	ol as (WITH p as (" & vbCrLf &
		"				SELECT l.cod_empleado, l.id_proceso_seleccion, p.cod_proceso_seleccion, l.confirmado " & vbCrLf &
		"				FROM cptcn_listados as l " & vbCrLf &
		"				LEFT JOIN cptcn_proceso_seleccion as p on p.id_proceso_seleccion=l.id_proceso_seleccion " & vbCrLf &
		"				WHERE l.f_eliminar IS NULL AND l.id_proceso_seleccion IN " & vbCrLf &
		"										(SELECT z.id_proceso_seleccion " & vbCrLf &
		"														FROM ( SELECT p.id_proceso_seleccion, c.valor as fin, h.inicio as inicio " & vbCrLf &
		"																			FROM cptcn_proceso_seleccion AS p " & vbCrLf &
		"																			LEFT JOIN cptcn_datos_caracteristicas_proceso_seleccion AS c ON c.id_proceso_seleccion = p.id_proceso_seleccion " & vbCrLf &
		"																			LEFT JOIN (SELECT p.id_proceso_seleccion, c.valor as inicio " & vbCrLf &
		"																									FROM cptcn_proceso_seleccion AS p " & vbCrLf &
		"																									LEFT JOIN cptcn_datos_caracteristicas_proceso_seleccion AS c ON c.id_proceso_seleccion = p.id_proceso_seleccion " & vbCrLf &
		"																									WHERE p.visible = '1' AND c.id_proceso_seleccion <> @id_proceso_seleccion " & vbCrLf &
		"																									AND c.f_eliminar IS NULL AND c .id_caracteristica = 1" & vbCrLf &
		"																								) as h on h.id_proceso_seleccion= p.id_proceso_seleccion " & vbCrLf &
		"																			WHERE p.visible = '1' AND c.id_proceso_seleccion <> @id_proceso_seleccion " & vbCrLf &
		"																			AND c.f_eliminar IS NULL AND c.id_caracteristica = 2" & vbCrLf &
		"																) AS z " & vbCrLf &
		"										WHERE (ADDDATE(z.fin, 5) >= @inicio AND ADDDATE(z.inicio, 0) <= @fin) OR (ADDDATE(z.inicio,-5) <= @fin " & vbCrLf &
		"										and ADDDATE(z.fin, 0) >= @inicio)" & vbCrLf &
		"										) " & vbCrLf &
		"										AND ( l.confirmado='Confirmado' or l.confirmado='Pendiente') " & vbCrLf &
		"				GROUP BY l.cod_empleado, l.id_proceso_seleccion ORDER BY l.cod_empleado" & vbCrLf &
		"						)		" & vbCrLf &
		"		SELECT DISTINCT " & vbCrLf &
		"		l.cod_empleado, " & vbCrLf &
		"		GROUP_CONCAT( DISTINCT p.cod_proceso_seleccion, ' - ' ) AS listados" & vbCrLf &
		"		FROM cptcn_listados AS l " & vbCrLf &
		"		LEFT JOIN p ON p.cod_empleado = l.cod_empleado " & vbCrLf &
		"		WHERE	 l.f_eliminar IS NULL AND l.id_proceso_seleccion = @id_proceso_seleccion " & vbCrLf &
		"		GROUP BY l.cod_empleado" & vbCrLf &
		"		HAVING NOT listados IS NULL)," & vbCrLf &
        "rm as (SELECT" & vbCrLf &
        "	r.cod_empleado," & vbCrLf &
        "	DATE_FORMAT(r.fecha_ult_rm, '%d-%m-%Y') as fecha_ult_RM," & vbCrLf &
        "	DATE_FORMAT(r.validez_RM, '%d-%m-%Y') as validez_RM," & vbCrLf &
        "	IFNULL(IF(DATEDIFF(IFNULL(r.validez_RM, ADDDATE( @inicio, -30 )), ADDDATE( @fin, 30 ))> 0, CONCAT('OK ',DATE_FORMAT( r.validez_RM, '%d-%m-%Y' )), IF(DATEDIFF( IFNULL( r.validez_RM, ADDDATE( @inicio, -30 )), @inicio )< 0,CONCAT('PENDIENTE ',DATE_FORMAT( r.validez_RM, '%d-%m-%Y' )), CONCAT('RENOVAR ',DATE_FORMAT( r.validez_RM, '%d-%m-%Y' )))),'PENDIENTE') as ESTADO_RM" & vbCrLf &
        "FROM (" & vbCrLf &
        "			SELECT" & vbCrLf &
        "			e.id_empleado as cod_empleado," & vbCrLf &
        "			e.fecha_ult_rm," & vbCrLf &
        "			e.validez_RM" & vbCrLf &
        "			FROM(" & vbCrLf &
        "						SELECT" & vbCrLf &
        "							r.id_empleado," & vbCrLf &
        "							r.f_realizacion AS fecha_rm," & vbCrLf &
        "							r.id_periodo_rev," & vbCrLf &
        "							pr.dias," & vbCrLf &
        "							ADDDATE( r.f_realizacion, pr.dias ) AS validez_RM," & vbCrLf &
        "							MAX( r.f_realizacion ) over w AS fecha_ult_rm " & vbCrLf &
        "						FROM" & vbCrLf &
        "							empleados_uploads_RM AS r" & vbCrLf &
        "							LEFT JOIN periodos_revision_RM AS pr ON pr.id_periodo_revision_RM = r.id_periodo_rev " & vbCrLf &
        "						WHERE" & vbCrLf &
        "							r.id_empleado IN ( SELECT l.cod_empleado FROM cptcn_listados AS l WHERE l.id_proceso_seleccion = @id_proceso_seleccion AND l.f_eliminar IS NULL )" & vbCrLf &
        "						window w AS (PARTITION BY r.id_empleado ORDER BY r.f_realizacion DESC)" & vbCrLf &
        "						) as e WHERE e.fecha_rm = e.fecha_ult_rm OR e.fecha_ult_rm IS NULL GROUP BY e.id_empleado" & vbCrLf &
        "			) as r)," & vbCrLf &
        "cursos as (" & sConsultaCursos & ")," & vbCrLf &
        "alq as (SELECT cod_empleado, 'OK' as EXPERIENCIA_ALQUILACION FROM cptcn_temp_excel WHERE texto_columna ='EXPERIENCIA ALQUILACION' AND (texto = 'A' or texto = 'OK') GROUP BY cod_empleado)" & vbCrLf &
		"	SELECT " & vbCrLf &
		"	UCASE(if(n.tag='1001', CONCAT('-', l.id_estructura), l.cod_empleado)) as COD_RRHH," & vbCrLf &
		"	UCASE(l.id_estructura) as id_estructura," & vbCrLf &
        "    UCASE(e.dni_sf) as DNI," & vbCrLf &
		"	UCASE(e.num_seg_soc) as SS," & vbCrLf &
		"	UCASE(c.descripcion) as CATEGORIA," & vbCrLf &
		"	UCASE(e.apellidos) as APELLIDO," & vbCrLf &
		"	UCASE(e.nombre) as NOMBRE1," & vbCrLf &
		"	UCASE(CONCAT(e.apellidos, ', ', e.nombre)) as NOMBRE," & vbCrLf &
		"	UCASE(IFNULL(l.zona, IFNULL(sc.cod_subcapitulo, eel.cod_elemento_estructura_listado))) as ZONA," & vbCrLf &
		"	UCASE(t.cod_turno) as TURNO," & vbCrLf &
		"	UCASE(jr.puesto) as PUESTO," & vbCrLf &
        "    UCASE(jr.especialidad) as ESPECIALIDAD," & vbCrLf &
		"	UCASE(jr.delegacion) as DELEGACION," & vbCrLf &
		"	UCASE(tlf.telefono) as TELEFONO," & vbCrLf &
		"	UCASE(e.id_contrato) as CONTRATO, " & vbCrLf &
        "    UCASE(e.subrogado) as SUBROGADO, " & vbCrLf &
		"	UCASE(e.estado_empleado) as ESTADO, " & vbCrLf &
		"	UCASE(if(NOT ISNULL(l.confirmado),l.confirmado, '')) as CONFIRMADO, " & vbCrLf &
		"	-- UCASE(if(l.incorporado=1, 'incorporado', l.inicio)) as FECHA_INCORP," & vbCrLf &
		"	UCASE(l.observaciones_listado) as OBSERVACIONES, " & vbCrLf &
		"	UCASE(l.fin) as ULTIMO_DIA_PROYECTO," & vbCrLf &
		"	UCASE(l.baja) as BAJA," & vbCrLf &
		"	UCASE(l.reserva) as RESERVA," & vbCrLf &
		"	UCASE(ol.listados) as LISTADO_COINCIDENTE," & vbCrLf &
		"	UCASE(c.imprimir_negrita) as IMPRIMIR_NEGRITA," & vbCrLf &
		"	UCASE(pt.punt_media) as PUNT_MEDIA," & vbCrLf &
		"	UCASE(CONCAT_WS(', ', cd.vehiculo, l.comentario_vehiculo)) as VEHICULOS," & vbCrLf &
		"	UCASE(cs.casero) as ALOJAMIENTO," & vbCrLf &
		"	UCASE(htl.reserva_hotel) as RESERVA_HOTEL, " & vbCrLf &
		"	UCASE(l.visible_excel) as VISIBLE_EXCEL," & vbCrLf &
        "    cursos.*," & vbCrLf &
        "    rm.ESTADO_RM," & vbCrLf &
        "    alq.EXPERIENCIA_ALQUILACION" & vbCrLf &
		"	FROM cptcn_listados as l " & vbCrLf &
		"	LEFT JOIN e on e.cod_empleado=l.cod_empleado" & vbCrLf &
		"	LEFT JOIN jr on jr.cod_empleado=e.cod_empleado" & vbCrLf &
		"	LEFT JOIN pt on pt.cod_empleado=e.cod_empleado" & vbCrLf &
		"	LEFT JOIN cptcn_subcapitulos as sc on sc.id_subcapitulo=l.id_subcapitulo" & vbCrLf &
		"	LEFT JOIN cptcn_categorias as c on c.id_categoria=l.id_categoria" & vbCrLf &
		"	LEFT JOIN cptcn_turnos as t on t.id_turno=l.id_turno" & vbCrLf &
		"	LEFT JOIN cptcn_2_elementos_estructura_listado as eel on eel.id_elemento_estructura_listado=l.id_elemento_estructura_listado" & vbCrLf &
		"	-- LEFT JOIN v ON v.cod_empleado=l.cod_empleado" & vbCrLf &
		"	LEFT JOIN ol ON ol.cod_empleado=l.cod_empleado" & vbCrLf &
		"	LEFT JOIN cs ON cs.cod_empleado=l.cod_empleado" & vbCrLf &
		"	LEFT JOIN cd ON cd.cod_empleado=l.cod_empleado" & vbCrLf &
		"	LEFT JOIN htl ON htl.cod_empleado=l.cod_empleado" & vbCrLf &
		"	-- LEFT JOIN hc ON hc.cod_empleado=l.cod_empleado" & vbCrLf &
        "    LEFT JOIN rm ON rm.cod_empleado=l.cod_empleado" & vbCrLf &
        "    LEFT JOIN alq ON alq.cod_empleado=l.cod_empleado" & vbCrLf &
        "    LEFT JOIN tlf on tlf.cod_empleado=e.cod_empleado" & vbCrLf &
		"	LEFT JOIN cursos ON cursos.trabajador=l.cod_empleado" & vbCrLf &
        "    LEFT JOIN cptcn_nodo_estructura as es on es.id_estructura=l.id_estructura" & vbCrLf &
		"	LEFT JOIN cptcn_nodos as n on n.id_nodo=es.id_nodo" & vbCrLf &
        "    WHERE l.id_proceso_seleccion = @id_proceso_seleccion AND l.f_eliminar IS NULL GROUP BY l.id_estructura" & vbCrLf &
		"	) as emp on emp.COD_RRHH=IFNULL(b.cod_empleado, IFNULL(c.cod_empleado, IFNULL(d.cod_empleado, IFNULL(e.cod_empleado,IFNULL(f.cod_empleado,NULL)))))" & vbCrLf &
		"	ORDER BY " & vbCrLf &
		"		orden1, orden2, orden3, orden4, orden5 ASC"

		' Assigning to the function name sets the return value.
		consulta_listado_excel_completo = sConsulta

    End Function

End Class
