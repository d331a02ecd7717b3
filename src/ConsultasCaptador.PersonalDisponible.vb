' Provides queries for ConsultasCaptador over selection-process node trees, employees and hotel
' bookings. consulta_arbol only returns SQL text, while the other two methods open a Conexion,
' clear and fill a class-level DataTable through MySqlDataAdapter, close the connection in a
' Finally block and return that same table. Both tree queries flatten parent links by joining a
' node CTE to itself five times, starting from the rows with no parent. Both employee queries pick
' each person's delegation and post through chained IFNULL fallbacks. A caller that keeps a
' returned table sees its rows replaced when the same method runs again.
Imports MySqlConnector
Partial Public Class ConsultasCaptador

    ''' <summary>
    ''' Returns SQL text and runs nothing, so the caller executes it. Each row is one path below a
    ''' root of the given process. Level 1 is a child of the root, and the root itself is not
    ''' output. Shorter branches leave the deeper nivel, nodo, tag and orden columns NULL, and nodes
    ''' deeper than five levels below the root do not appear. A tag '1000' node is labelled "nombre
    ''' (puesto)". The post comes first from cptcn_categorias_jr, then from
    ''' excel_empleados_categoria_superior, then ''. For example, name X with no post becomes 'X
    ''' ()'.
    ''' </summary>
    Public Function consulta_arbol(id_proceso_seleccion As Integer) As String
        ' The process id is spliced into both estr and the root filter, so every level is limited
        ' to that process. Because estr drops nodes with f_eliminar set, a deleted node yields
        ' NULL for its id in the join chain, and its whole subtree disappears from the result.
        Return "WITH estr AS ( WITH v AS ( SELECT id_empleado, id_puesto, puesto_solvirel AS puesto FROM excel_empleados_categoria_superior), 
										c AS ( SELECT c.cod_empleado, c.id_puesto, p.puesto FROM cptcn_categorias_jr AS c LEFT JOIN fr_puestos AS p ON p.id_puesto = c.id_puesto WHERE c.f_eliminar IS NULL)
								SELECT b.id_estructura, b.id_padre, n.tag, b.id_nodo, n.nombre, if(n.tag='1000', IFNULL(c.puesto, IFNULL( v.puesto, '' )), NULL) AS puesto, b.orden 
								FROM cptcn_nodo_estructura AS b 
								LEFT JOIN cptcn_nodos AS n ON n.id_nodo = b.id_nodo 
								LEFT JOIN v ON v.id_empleado = n.id_tabla 
								LEFT JOIN c ON c.cod_empleado = n.id_tabla 
								WHERE b.f_eliminar IS NULL AND b.id_proceso_seleccion = " & id_proceso_seleccion & " )
SELECT 
	b.id_estructura as nivel1,
	if(b.tag='1000', CONCAT(b.nombre, ' (', b.puesto, ')'), b.nombre) as nodo1,
	b.tag as tag1,
	b.orden as orden1,
	c.id_estructura as nivel2,
	if(c.tag='1000', CONCAT(c.nombre, ' (', c.puesto, ')'), c.nombre) as nodo2,
	c.tag as tag2,
	c.orden as orden2,
	d.id_estructura as nivel3,
	if(d.tag='1000', CONCAT(d.nombre, ' (', d.puesto, ')'), d.nombre) as nodo3,
	d.tag as tag3,
	d.orden as orden3,
	e.id_estructura as nivel4,
	if(e.tag='1000', CONCAT(e.nombre, ' (', e.puesto, ')'), e.nombre) as nodo4,
	e.tag as tag4,
	e.orden as orden4,
	f.id_estructura as nivel5,
	if(f.tag='1000', CONCAT(f.nombre, ' (', f.puesto, ')'), f.nombre) as nodo5,
	f.tag as tag5,
	f.orden as orden5
	FROM (
			SELECT
				* 
			FROM 
				cptcn_nodo_estructura 
			WHERE 
				id_proceso_seleccion = " & id_proceso_seleccion & " AND id_padre IS NULL AND f_eliminar IS NULL
			) a 
LEFT JOIN 
	estr as b ON a.id_estructura = b.id_padre
LEFT JOIN 
	estr as c ON b.id_estructura = c.id_padre 
LEFT JOIN 
	estr as d ON c.id_estructura = d.id_padre
LEFT JOIN 
	estr as e ON d.id_estructura = e.id_padre
LEFT JOIN 
	estr as f ON e.id_estructura = f.id_padre 
LEFT JOIN 
	cptcn_nodos as n on n.id_nodo = a.id_nodo
ORDER BY 
	orden1 ASC, orden2 ASC, orden3 ASC, orden4 ASC, orden5 ASC;"
    End Function

    ''' <summary>
    ''' Lists every undeleted hotel booking whose stay overlaps the month given by mes and ano. Each
    ''' booking row carries the employee's DNI and full name, latest contract, delegation, flags
    ''' shown as SI/NO and the stay clipped to the month. All output values are upper-cased strings,
    ''' and rows are sorted by employee and then check-in. A mes outside 1 to 12 makes the Date
    ''' constructor throw before any query runs.
    ''' </summary>
    Public Function GetEmpleados_Cierre_Mensual_Desplazamientos(mes As Integer, ano As Integer) As DataTable
        Dim bajas = bajas_definitivas()
        ' The connection is opened only when Conexion reports it closed, and it is closed again
        ' after the fill whatever the outcome.
        Dim conn As New Conexion
        If conn.isOpen = False Then
            conn.abrirConexion()
        End If

        ' f_base is the first day of the month, and the string "1" is converted implicitly to the
        ' day number. It is the only value sent as a real parameter.
        Dim f_base As Date = New Date(ano, mes, "1")
        ' Day 0 of the next month is the last day of this month, so for mes 4 the date is the
        ' 30th. dia_ultimo is the text before the first "/" in that date's string form, which is
        ' the day number only when the current culture writes the day first with slashes. It caps
        ' Fin_periodo. A checkout after the month's last day shows as that day, and a check-in
        ' before the month shows as '01' with the zero-padded month. For mes 4, a stay from the
        ' 28th of month 3 to the 5th of month 5 gives '01-04-ano' to '30-04-ano'.
        Dim dia_ultimo As Integer = DateSerial(Year(f_base), Month(f_base) + 1, 0).ToString.Split("/")(0)
        ' This is an interval-overlap test. A booking qualifies when it starts on or before the
        ' month's last day and ends on or after its first day, so stays that span the month's
        ' borders are included.
        Dim check = "AND l.checkin <= LAST_DAY(@f_base) and l.checkout >= @f_base"
        ' jr resolves each employee's delegation, trying the cptcn_categorias_jr assignment, then
        ' the home delegation, then the open management delegation, then the contribution account
        ' of the latest contract. The post follows the same pattern from jr, then fr, then the
        ' contract's trade and category, then empleados.oficio. The outer hc keeps contracts of
        ' company code 100 that are open or ended within the last 365*3 days, and is matched to
        ' the employee's latest f_alta. th turns price rows into date windows. The first price per
        ' room type reaches 5000 days back, and an undeleted price runs 50000 days ahead. DISTINCT
        ' collapses rows duplicated by the one-to-many joins.
        Dim mySql As String = "WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
		cc as (SELECT hc.cod_empleado, ccc.id_delegacion FROM historico_contratos as hc LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion 
					LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 
					WHERE hc2.cod_empleado = hc.cod_empleado)),
		hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 
INNER JOIN (SELECT max(f_alta) as ult_alta, cod_empleado FROM historico_contratos GROUP BY cod_empleado) as a on a.cod_empleado=hc.cod_empleado and a.ult_alta=hc.f_alta)
SELECT DISTINCT e.cod_empleado, 
IFNULL(d_jr.delegacion, IFNULL(d_dom.delegacion, IFNULL(d_g.delegacion, d_cc.delegacion))) as delegacion, 
IFNULL(pm_jr.puesto, IFNULL(pm_fr.puesto, IFNULL(CONCAT(hc.oficio_gestoria,' ', hc.categoria_gestoria), e.oficio))) as puesto	
FROM  empleados as e 
LEFT JOIN cptcn_categorias_jr AS jr on jr.cod_empleado=e.cod_empleado AND jr.f_eliminar IS NULL 
LEFT JOIN empleados_dlg_gestion AS g ON g.id_empleado=e.cod_empleado AND g.f_fin IS NULL 
LEFT JOIN cc ON cc.cod_empleado=e.cod_empleado 
LEFT JOIN d as d_jr on d_jr.id_delegacion=jr.id_delegacion 
LEFT JOIN d as d_dom on d_dom.delegacion=e.delegacion_domicilio 
LEFT JOIN d as d_g on d_g.id_delegacion=g.id_delegacion 
LEFT JOIN d as d_cc on d_cc.id_delegacion=cc.id_delegacion 
LEFT JOIN fr_hist_puestos_empleado as fr on fr.id_empleado=e.cod_empleado AND fr.f_fin IS NULL
LEFT JOIN hc on hc.cod_empleado = e.cod_empleado and hc.f_alta = (select max(h.f_alta) FROM historico_contratos as h where h.cod_empleado=e.cod_empleado)
LEFT JOIN excel_puestos_solvirel as pm_jr ON pm_jr.id_puesto=jr.id_puesto
LEFT JOIN excel_puestos_solvirel as pm_fr ON pm_fr.id_puesto=fr.id_puesto
GROUP BY e.cod_empleado 
ORDER BY e.cod_empleado), 
hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100  WHERE ((hc.f_baja > ADDDATE(NOW(),-365*3) or hc.f_baja IS NULL))), 
rm as (SELECT rm.id_empleado, max(rm.f_realizacion), p.dias, ADDDATE(max(rm.f_realizacion), p.dias) AS f_vencimiento FROM empleados_uploads_RM AS rm LEFT JOIN periodos_revision_RM AS p ON p.id_periodo_revision_RM = rm.id_periodo_rev GROUP BY rm.id_empleado),
e as (SELECT e.cod_empleado, e.dni_sf as DNI, e.num_seg_soc as SS, e.apellidos, e.nombre AS nombre_pila, concat(e.apellidos, ', ', e.nombre) AS nombre, e.categoria_tipo, e.delegacion_domicilio, e.delegacion_por_defecto, e.tlf_personal_1 FROM empleados as e),
a as (SELECT h.*, p.cod_proceso_seleccion FROM cptcn_hotel_requeridos as h LEFT JOIN cptcn_proceso_seleccion as p on p.id_proceso_seleccion=h.id_proceso_seleccion WHERE h.f_eliminar IS NULL), 
th as (SELECT th.cod_tipo_habitacion_pax AS cod_tipo_habitacion, t.id_tipo_habitacion, thp.precio, if(thp.f_crear=MIN( thp.f_crear ) OVER X, DATE_FORMAT(ADDDATE(MIN( thp.f_crear ) OVER X, -5000),'%Y-%m-%d'), DATE_FORMAT(thp.f_crear,'%Y-%m-%d')) AS inicio, if(ISNULL(thp.f_eliminar),  DATE_FORMAT(ADDDATE(thp.f_crear,50000),'%Y-%m-%d'), DATE_FORMAT(ADDDATE(thp.f_eliminar,-1),'%Y-%m-%d')) AS fin FROM cptcn_tipos_habitacion AS t LEFT JOIN cptcn_tipos_habitacion_pax AS th ON th.id_tipo_habitacion_pax = t.id_tipo_habitacion_pax INNER JOIN cptcn_tipos_habitacion_precio AS thp ON thp.id_tipo_habitacion = t.id_tipo_habitacion WINDOW X AS (PARTITION BY t.id_tipo_habitacion))
SELECT DISTINCT
	UCASE(l.id_hotel_reserva) as Numero, 
    UCASE(l.cod_empleado) as cod_empleado, 
	UCASE(e.DNI) as DNI,
	UCASE(e.nombre) as nombre,
    UCASE(hc.id_contrato) as id_contrato, 
    UCASE(h.cod_hotel) as cod_hotel, 
    UCASE(jr.delegacion) as delegacion, 
    UCASE(DATE_FORMAT(l.checkin,'%d-%m-%Y')) as Inicio,
    UCASE(DATE_FORMAT(l.checkout,'%d-%m-%Y')) as Fin,
    UCASE(l.destino) as destino,
    UCASE(IF(DATEDIFF(l.checkin, CONCAT('" & ano & "','-','" & mes & "','-','01'))<0, CONCAT('01','-','" & IIf(mes.ToString.Length = 1, "0" & mes, mes) & "','-','" & ano & "'), DATE_FORMAT(l.checkin,'%d-%m-%Y'))) as Inicio_periodo,
    UCASE(IF(DATEDIFF(l.checkout, CONCAT('" & ano & "','-','" & mes & "','-','" & dia_ultimo & "'))>0, CONCAT('" & dia_ultimo & "','-','" & IIf(mes.ToString.Length = 1, "0" & mes, mes) & "','-','" & ano & "'), DATE_FORMAT(l.checkout,'%d-%m-%Y'))) as Fin_periodo,
    UCASE(if(l.locomocion='1','SI','NO')) as locomocion,
    UCASE(if(l.dieta='1','SI','NO')) as dieta,
    UCASE(if(l.compensacion_por_desplazamiento='1','SI','NO')) as compensacion_por_desplazamiento,
    UCASE(d_or.delegacion) as origen_comp,
    UCASE(d_de.delegacion) as destino_comp,
    UCASE(l.importe_compensacion) as importe_compensacion, 
    UCASE(l.observaciones_cierre) as observaciones_cierre,
    UCASE(l.observaciones) as observaciones_alojamiento
FROM
	cptcn_hotel_reservas as l
    LEFT JOIN e ON e.cod_empleado = l.cod_empleado
    LEFT JOIN e as e1 ON e1.cod_empleado = l.e_crear
    LEFT JOIN e as e2 ON e2.cod_empleado = l.solicitante
    LEFT JOIN cptcn_hoteles AS h ON h.id_hotel = l.id_hotel
    LEFT JOIN cptcn_canales_reserva AS c ON c.id_canal_reserva = l.id_canal_reserva
    LEFT JOIN th ON th.id_tipo_habitacion = l.id_tipo_habitacion AND l.checkin > th.inicio AND l.checkin < th.fin
    LEFT JOIN cptcn_regimenes_alojamiento AS r ON r.id_regimen_alojamiento = l.id_regimen_alojamiento
    LEFT JOIN jr on jr.cod_empleado=e.cod_empleado
	LEFT JOIN hc ON hc.cod_empleado = e.cod_empleado and hc.f_alta = (select max(h.f_alta) FROM historico_contratos as h where h.cod_empleado=e.cod_empleado)
	LEFT JOIN rm ON rm.id_empleado = e.cod_empleado and rm.f_vencimiento=(SELECT max(f_vencimiento) FROM empleados_uploads_RM WHERE id_empleado = e.cod_empleado)
	LEFT JOIN a ON a.cod_empleado = e.cod_empleado 
	LEFT JOIN delegaciones as d_or ON d_or.id_delegacion = l.origen_despl 
	LEFT JOIN delegaciones as d_de ON d_de.id_delegacion = l.destino_despl 
	LEFT JOIN asuntos AS s ON s.id_asunto = l.id_asunto 
WHERE l.f_eliminar IS NULL " & check & " ORDER BY l.cod_empleado ASC, l.checkin ASC"
        ' Only @f_base is bound. mes, ano and dia_ultimo are already embedded in the text as
        ' literals.
        Dim da As New MySqlDataAdapter(mySql, conn.conexion)
        da.SelectCommand.Parameters.AddWithValue("@f_base", f_base)
        ' Fill adds rows to whatever the table already holds, so it is cleared first. The same
        ' shared table object is returned on every call, so an earlier result changes when the
        ' method runs again.
        todosEmpleadosListado.Clear()
        Try
            da.Fill(todosEmpleadosListado)
        Finally
            ' This runs even when Fill throws, so a failed query does not leave the connection
            ' open.
            conn.cerrarConexion()
        End Try
        ' This is the class-level table, not a copy.
        Return todosEmpleadosListado
    End Function

    ''' <summary>
    ''' Returns one row per process code and per employee or vacant slot across all processes. Each
    ''' row holds shift, category, whether a person fills the slot (personal_disponible) or only its
    ''' category (personal_pendiente), the process start and end, and the name from empleados. It
    ''' also holds the post and delegation from the deepest level that has them. jr here starts from
    ''' limite, which holds one structure id per employee and process taken with FIRST_VALUE, plus
    ''' every node without an employee code. It then requires a matching current fr post.
    ''' </summary>
    Public Function Consulta_personal_pendiente_disponible_por_proceso_seleccion(filtro_mes_curso As String) As DataTable
        Dim bajas = bajas_definitivas()
        ' This follows the same pattern as the monthly booking query. The connection opens only if
        ' closed and is closed in Finally.
        Dim conn As New Conexion
        If conn.isOpen = False Then
            conn.abrirConexion()
        End If
        ' base lays out every process, not one, as paths of up to five levels. It keeps only paths
        ' where some level has a tag above 999. Nodes with tag 1 and id_tabla 6, 7 or 9, and nodes
        ' named 'R', are dropped. A tag 1001 node shows its parent's label. Only employees with a
        ' current fr post found in excel_puestos_solvirel reach jr, because that join is INNER.
        ' turno comes from the tag 4 level and categoria from the tag 3 level. personal_pendiente
        ' is the deepest tag 3 label, and only when no level is a person (tag 1000). cod_empleado
        ' falls back to the deepest structure id when no employee code exists. inicio and fin take
        ' the first 10 characters of the concatenated active dates of characteristic 1 and 2;
        ' GROUP_CONCAT skips the NULLs of other characteristics. The final GROUP BY keeps
        ' one row per process and employee or slot, which needs ONLY_FULL_GROUP_BY off.
        Dim mySql = "select x.* FROM (
WITH base as(
WITH estr AS ( WITH jr as (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
			cc as (SELECT hc.cod_empleado, ccc.id_delegacion FROM historico_contratos as hc LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion 
						LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 
						WHERE hc2.cod_empleado = hc.cod_empleado)),
			hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 
						WHERE ((hc.f_baja > ADDDATE(NOW(),-365*3) or hc.f_baja IS NULL))),
			limite as (SELECT a.* FROM (SELECT DISTINCT FIRST_VALUE(id_estructura) over w as id_estructura, n.cod_empleado, e.id_proceso_seleccion, n.id_nodo 
FROM cptcn_nodos as n LEFT JOIN cptcn_nodo_estructura as e on e.id_nodo=n.id_nodo WHERE e.f_eliminar IS NULL and n.cod_empleado IS NOT NULL window w as (PARTITION BY n.cod_empleado, e.id_proceso_seleccion) UNION SELECT e.id_estructura, n.cod_empleado, e.id_proceso_seleccion, n.id_nodo FROM cptcn_nodos as n LEFT JOIN cptcn_nodo_estructura as e on e.id_nodo=n.id_nodo WHERE e.f_eliminar IS NULL and n.cod_empleado IS NULL) as a GROUP BY id_estructura ORDER BY cod_empleado)
	SELECT DISTINCT e.cod_empleado, 
	IFNULL(d_jr.delegacion, IFNULL(d_dom.delegacion, IFNULL(d_g.delegacion, d_cc.delegacion))) as delegacion, 
	IFNULL(pm_jr.id_puesto, IFNULL(pm_fr.id_puesto, NULL)) as id_puesto,	
	IFNULL(pm_jr.puesto, IFNULL(pm_fr.puesto, IFNULL(CONCAT(hc.oficio_gestoria,' ', hc.categoria_gestoria), e.oficio))) as puesto	
	FROM  limite as lmt
	LEFT JOIN empleados as e on e.cod_empleado=lmt.cod_empleado
	LEFT JOIN cptcn_categorias_jr AS jr on jr.cod_empleado=e.cod_empleado AND jr.f_eliminar IS NULL 
	LEFT JOIN empleados_dlg_gestion AS g ON g.id_empleado=e.cod_empleado AND g.f_fin IS NULL 
	LEFT JOIN cc ON cc.cod_empleado=e.cod_empleado 
	LEFT JOIN d as d_jr on d_jr.id_delegacion=jr.id_delegacion 
	LEFT JOIN d as d_dom on d_dom.delegacion=e.delegacion_domicilio 
	LEFT JOIN d as d_g on d_g.id_delegacion=g.id_delegacion 
	LEFT JOIN d as d_cc on d_cc.id_delegacion=cc.id_delegacion 
	LEFT JOIN fr_hist_puestos_empleado as fr on fr.id_empleado=e.cod_empleado AND fr.f_fin IS NULL
	LEFT JOIN hc on hc.cod_empleado = e.cod_empleado and hc.f_alta = (select max(h.f_alta) FROM historico_contratos as h where h.cod_empleado=e.cod_empleado)
	LEFT JOIN excel_puestos_solvirel as pm_jr ON pm_jr.id_puesto=jr.id_puesto
	INNER JOIN excel_puestos_solvirel as pm_fr ON pm_fr.id_puesto=fr.id_puesto
	LEFT JOIN cptcn_nodos as n on n.cod_empleado=e.cod_empleado 
	LEFT JOIN cptcn_nodo_estructura as es on es.id_nodo=n.id_nodo 
	-- WHERE es.id_proceso_seleccion=@id_proceso_seleccion 
	GROUP BY e.cod_empleado
	ORDER BY e.cod_empleado)
								SELECT b.id_proceso_seleccion, b.id_estructura, b.id_padre, n.tag, b.id_nodo, n.nombre, if(n.tag='1000', jr.puesto, NULL) AS puesto, b.orden, if(n.tag = 1 and n.id_tabla IN (6,7,9), 0, 1) as visible, jr.cod_empleado, jr.delegacion
								FROM cptcn_nodo_estructura AS b 
								LEFT JOIN cptcn_nodos AS n ON n.id_nodo = b.id_nodo
								LEFT JOIN jr ON jr.cod_empleado = n.id_tabla 
								WHERE b.f_eliminar IS NULL 
								HAVING visible = 1 AND nombre <> 'R')
SELECT 
	b.id_proceso_seleccion,
	b.id_estructura as nivel1,
	if(b.tag='1000', CONCAT(b.nombre, ' (', b.puesto, ')'), IF(b.tag='1001', '', b.nombre)) as nodo1,
	if(b.tag='1000', b.cod_empleado, NULL) as cod_empleado1,
	if(b.tag='1000', b.nombre, NULL) as nombre1,
	b.tag as tag1,
	b.orden as orden1,
	c.id_estructura as nivel2,
	if(c.tag='1000', CONCAT(c.nombre, ' (', c.puesto, ')'), IF(c.tag='1001', if(b.tag='1000', CONCAT(b.nombre, ' (', b.puesto, ')'), b.nombre), c.nombre)) as nodo2,
	if(c.tag='1000', c.cod_empleado, NULL) as cod_empleado2,
	if(c.tag='1000', c.nombre, NULL) as nombre2,
	c.tag as tag2,
	c.orden as orden2,
	d.id_estructura as nivel3,
	if(d.tag='1000', CONCAT(d.nombre, ' (', d.puesto, ')'), IF(d.tag='1001', if(c.tag='1000', CONCAT(c.nombre, ' (', c.puesto, ')'), c.nombre), d.nombre)) as nodo3,
	if(d.tag='1000', d.cod_empleado, NULL) as cod_empleado3,
	if(d.tag='1000', d.nombre, NULL) as nombre3,
	d.tag as tag3,
	d.orden as orden3,
	e.id_estructura as nivel4,
	if(e.tag='1000', CONCAT(e.nombre, ' (', e.puesto, ')'), IF(e.tag='1001', if(d.tag='1000', CONCAT(d.nombre, ' (', d.puesto, ')'), d.nombre), e.nombre)) as nodo4,
	if(e.tag='1000', e.cod_empleado, NULL) as cod_empleado4,
	if(e.tag='1000', e.nombre, NULL) as nombre4,
	e.tag as tag4,
	e.orden as orden4,
	f.id_estructura as nivel5,
	if(f.tag='1000', CONCAT(f.nombre, ' (', f.puesto, ')'), IF(f.tag='1001', if(e.tag='1000', CONCAT(e.nombre, ' (', e.puesto, ')'), e.nombre), f.nombre)) as nodo5,
	if(f.tag='1000', f.cod_empleado, NULL) as cod_empleado5,
	if(f.tag='1000', f.nombre, NULL) as nombre5,
	f.tag as tag5,
	f.orden as orden5, 
	IFNULL(f.puesto, IFNULL(e.puesto, IFNULL(d.puesto, IFNULL(c.puesto, IFNULL(b.puesto, ''))))) as puesto,
	IFNULL(f.delegacion, IFNULL(e.delegacion, IFNULL(d.delegacion, IFNULL(c.delegacion, IFNULL(b.delegacion, ''))))) as delegacion
	FROM (
			SELECT
				* 
			FROM 
				cptcn_nodo_estructura 
			WHERE 
				id_padre IS NULL AND f_eliminar IS NULL
			) a 
LEFT JOIN 
	estr as b ON a.id_estructura = b.id_padre
LEFT JOIN 
	estr as c ON b.id_estructura = c.id_padre 
LEFT JOIN 
	estr as d ON c.id_estructura = d.id_padre
LEFT JOIN 
	estr as e ON d.id_estructura = e.id_padre
LEFT JOIN 
	estr as f ON e.id_estructura = f.id_padre 
LEFT JOIN 
	cptcn_nodos as n on n.id_nodo = a.id_nodo 
HAVING CAST(tag1 AS UNSIGNED) > 999 OR CAST(tag2 AS UNSIGNED) > 999 OR CAST(tag3 AS UNSIGNED) > 999 OR CAST(tag4 AS UNSIGNED) > 999 OR CAST(tag5 AS UNSIGNED) > 999 
ORDER BY 
	id_proceso_seleccion, orden1, orden2, orden3, orden4, orden5 ASC)
SELECT 
	p.cod_proceso_seleccion,
	UCASE(if(base.tag1=4, nodo1, if(base.tag2=4, nodo2, if(base.tag3=4, nodo3, if(base.tag4=4, nodo4, if(base.tag5=4, nodo5, NULL)))))) as turno,
	UCASE(if(base.tag1=3, nodo1, if(base.tag2=3, nodo2, if(base.tag3=3, nodo3, if(base.tag4=3, nodo4, if(base.tag5=3, nodo5, NULL)))))) as categoria,
	UCASE(if(base.id_proceso_seleccion > 0, 1, 0)) as personal_necesario,
	UCASE(if(base.tag1=1000, nodo1, if(base.tag2=1000, nodo2, if(base.tag3=1000, nodo3, if(base.tag4=1000, nodo4, if(base.tag5=1000, nodo5, NULL)))))) as personal_disponible,
	UCASE(if(ISNULL(if(base.tag1=1000, nodo1, if(base.tag2=1000, nodo2, if(base.tag3=1000, nodo3, if(base.tag4=1000, nodo4, if(base.tag5=1000, nodo5, NULL)))))),if(base.tag5=3, nodo5, if(base.tag4=3, nodo4, if(base.tag3=3, nodo3, if(base.tag2=3, nodo2, if(base.tag1=3, nodo1, NULL))))),NULL)) as personal_pendiente,
	p.inicio,
	p.fin,
	UCASE(IFNULL(cod_empleado5, IFNULL(cod_empleado4, IFNULL(cod_empleado3, IFNULL(cod_empleado2, IFNULL(cod_empleado1, IFNULL(nivel5, IFNULL(nivel4, IFNULL(nivel3, IFNULL(nivel2, IFNULL(nivel1, ''))))) )))))) as cod_empleado,
	UCASE(CONCAT(e.apellidos, ', ', e.nombre)) as nombre, 
	UCASE(base.puesto) as puesto, 
	UCASE(base.delegacion) as delegacion
FROM base
LEFT JOIN (SELECT p.id_proceso_seleccion, p.cod_proceso_seleccion, SUBSTRING(GROUP_CONCAT(if(c.id_caracteristica=1, DATE(c.valor), NULL)),1,10) as inicio, 
SUBSTRING(GROUP_CONCAT(if(c.id_caracteristica=2, DATE(c.valor), NULL)),1,10) as fin FROM cptcn_proceso_seleccion as p LEFT JOIN cptcn_datos_caracteristicas_proceso_seleccion as c 
on c.id_proceso_seleccion=p.id_proceso_seleccion AND c.f_eliminar IS NULL GROUP BY p.id_proceso_seleccion ) as p on p.id_proceso_seleccion=base.id_proceso_seleccion 
LEFT JOIN empleados as e on e.cod_empleado=IFNULL(cod_empleado5, IFNULL(cod_empleado4, IFNULL(cod_empleado3, IFNULL(cod_empleado2, IFNULL(cod_empleado1, ''))))) ORDER BY inicio ASC) as x GROUP BY cod_proceso_seleccion, cod_empleado;"
        ' The query takes no parameters, so nothing is bound on the select command.
        Dim da As New MySqlDataAdapter(mySql, conn.conexion)
        ' Fill would otherwise append to the rows of the previous call. The table is class state
        ' and is shared with earlier callers of this method.
        todos_personal_disponible.Clear()
        Try
            da.Fill(todos_personal_disponible)
        Finally
            ' This closes the connection whether or not the fill succeeds.
            conn.cerrarConexion()
        End Try
        ' The returned object is the same shared table that the next call clears and refills.
        Return todos_personal_disponible
    End Function

End Class
