Imports DataGridViewAutoFilter
Imports MySqlConnector
Imports System.IO, System.Text
Partial Public Class ConsultasCaptador

    Public Function GetEmpleados_Listado_alojamiento(ByVal id_proceso_seleccion As Integer) As DataTable
        ' The returned text is pasted unchanged into a NOT IN list below.
        Dim bajas As String = bajas_definitivas()
        ' In Visual Basic, comparing a String with Nothing using = is also true for "", so both a
        ' null and an empty result skip the exclusion clause.
        If bajas = Nothing Then
            bajas = ""
        Else
            ' The leading space matters, because this text is concatenated right after "GROUP BY
            ' codigo" and before ORDER BY.
            bajas = " HAVING l.cod_empleado NOT IN (" & bajas & ")"
        End If
        Dim conn As New Conexion
        ' The connection is opened only when it is not already open. It is closed in the Finally
        ' block after Fill.
        If conn.isOpen = False Then
            conn.abrirConexion()
        End If
        ' In jr, delegation falls back from the JR category, to the home delegation, to the
        ' management delegation, to the latest contract. Post falls back from the JR post, to the
        ' fr post, to the contract trade plus category, to the employee's trade. The hc CTE keeps
        ' only cod_empresa 100 contracts that are open or ended within the last 365*3 days. rm
        ' sets the expiry as the latest f_realizacion plus the period's dias. In tlf, a line
        ' counts as current when f_fin is NULL, 0 or in the future, and f_inicio is not in the
        ' future. The INNER JOIN on a drops employees without a required hotel. GROUP BY codigo
        ' collapses several a rows to one.
        Dim SQL As String = "WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
		cc as (SELECT hc.cod_empleado, ccc.id_delegacion FROM historico_contratos as hc LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion 
					LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 
					WHERE hc2.cod_empleado = hc.cod_empleado)),
		hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 
					WHERE ((hc.f_baja > ADDDATE(NOW(),-365*3) or hc.f_baja IS NULL)))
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
tlf as (SELECT DISTINCT e.cod_empleado, IFNULL(l.num_largo, IFNULL(e.tlf_personal_1, e.tlf_personal_2)) as telefono FROM empleados AS e LEFT JOIN historico_lineas_empleados AS hl ON e.cod_empleado = hl.id_empleado AND (hl.f_fin IS NULL OR hl.f_fin > NOW() or hl.f_fin=0) AND hl.f_inicio <= NOW() LEFT JOIN lineas_telefonicas AS l ON hl.id_linea = l.id_linea ),
a as (SELECT h.* FROM cptcn_hotel_requeridos as h WHERE h.f_eliminar IS NULL) 
SELECT DISTINCT
	UCASE(l.id_listado) as Numero,
    UCASE(l.cod_empleado) as codigo, 
	UCASE(e.DNI) as DNI,
	UCASE(e.SS) as SS,
    UCASE(ct.descripcion) as cod_categoria,
    UCASE(e.nombre) as nombre,
    UCASE(a.inicio) as inicio_aloj,
    UCASE(a.fin) as fin_aloj,
    UCASE(a.id_reserva) as Aloj_confirmado,
    UCASE(s.cod_subcapitulo) as cod_subcapitulo,
    UCASE(t.cod_turno) as cod_turno,
    UCASE(jr.puesto) as categoria_tipo,
    UCASE(jr.delegacion) as delegacion,
    UCASE(tlf.telefono),
	UCASE(hc.id_contrato) as id_contrato,
    UCASE(l.inicio) as Fecha_incorporacion,
    UCASE(l.fin) as ultimo_dia,
	UCASE(rm.f_vencimiento) as RM_vencimiento,
    UCASE(l.reserva) as reserva
FROM
	cptcn_listados as l
    LEFT JOIN e ON e.cod_empleado = l.cod_empleado
    LEFT JOIN cptcn_categorias AS ct ON ct.id_categoria = l.id_categoria
    LEFT JOIN cptcn_turnos AS t ON t.id_turno = l.id_turno
    LEFT JOIN cptcn_subcapitulos AS s ON s.id_subcapitulo = l.id_subcapitulo
    LEFT JOIN jr on jr.cod_empleado=e.cod_empleado
	LEFT JOIN hc ON hc.cod_empleado = e.cod_empleado and hc.f_alta = (select max(h.f_alta) FROM historico_contratos as h where h.cod_empleado=e.cod_empleado)
	LEFT JOIN rm ON rm.id_empleado = e.cod_empleado and rm.f_vencimiento=(SELECT max(f_vencimiento) FROM empleados_uploads_RM WHERE id_empleado = e.cod_empleado)
	INNER JOIN a ON a.cod_empleado = e.cod_empleado 
    LEFT JOIN tlf on tlf.cod_empleado=e.cod_empleado
	WHERE l.f_eliminar IS NULL AND l.id_proceso_seleccion = " & id_proceso_seleccion & " GROUP BY codigo" & bajas & " ORDER BY codigo DESC"
        ' This query takes no parameters. id_proceso_seleccion is an Integer, so only its digits
        ' are concatenated.
        Dim adapter = New MySqlDataAdapter(SQL, conn.conexion)
        ' GetEmpleados_Reservas_alojamiento also fills and returns this same instance, so a call
        ' to either method replaces the rows a caller got from the other.
        Me.todosEmpleadosListado.Clear()
        Try
            adapter.Fill(Me.todosEmpleadosListado)
        Finally
            ' The connection is closed whether or not Fill throws, and any exception still reaches
            ' the caller.
            conn.cerrarConexion()
        End Try
        ' This returns the field itself, so the caller holds a reference that later calls will
        ' refill.
        Return todosEmpleadosListado
    End Function
    ''' <summary>
    ''' Builds and returns SQL text without running it. The text selects name, code, employee
    ''' status, category and delegation, upper-cased, from a derived table named a.
    ''' </summary>
    Public Function GetEmpleados_Listado_alojamiento_completo() As String
        Dim strSQL As String = ""
        ' Unlike GetEmpleados_Listado_alojamiento, there is no check for an empty result here. The
        ' NOT IN clause is always written with whatever this returns.
        Dim bajas As String = bajas_definitivas()
        ' estado_empleado is taken from the contract with the latest f_alta. With f_baja NULL, a
        ' future f_alta gives 'Prevision de entrada', an f_alta up to today gives 'Alta', and a
        ' NULL f_alta gives 'Sin Histórico'. With f_baja set, a past f_baja gives 'En Cartera',
        ' otherwise 'Alta (con Baja planificada)'. z starts from every distinct employee. Those
        ' with no matching hc row get a NULL f_baja and so pass the final three-year condition.
        ' Here the jr contract fallback uses the latest contract without the three-year window.
        strSQL = "SELECT
UCASE(a.nombre) as nombre,
UCASE(a.codigo) as codigo,
UCASE(a.estado_empleado) as estado_empleado,
UCASE(a.categoria) as categoria, 
UCASE(a.delegacion) as delegacion
FROM
(
WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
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
hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100  WHERE ((hc.f_baja > ADDDATE(NOW(),-365*3) or hc.f_baja IS NULL)))
SELECT DISTINCT
concat(e.apellidos, ', ', e.nombre) AS nombre, 
z.cod_empleado as codigo, e.delegacion_domicilio, e.delegacion_por_defecto, 
If(hc.f_baja IS NULL, if(hc.f_alta > date(Now()), 'Prevision de entrada', If(hc.f_alta <= date(Now()),'Alta', 'Sin Histórico')), if(hc.f_baja < date(Now()), 'En Cartera', 'Alta (con Baja planificada)')) as estado_empleado ,
hc.f_alta as f_alta, 
hc.f_baja as f_baja,
UCASE(jr.puesto) as categoria, 
UCASE(jr.delegacion) as delegacion
FROM (SELECT b.* FROM (SELECT DISTINCT e.cod_empleado FROM empleados as e) as b
 ) as z 
 LEFT JOIN empleados AS e ON e.cod_empleado = z.cod_empleado 
LEFT JOIN jr on jr.cod_empleado=e.cod_empleado
LEFT JOIN hc ON hc.cod_empleado = z.cod_empleado and hc.f_alta = (select max(f_alta) FROM historico_contratos where cod_empleado=z.cod_empleado)
GROUP BY codigo HAVING cod_empleado NOT IN (" & bajas & ") AND ((hc.f_baja > ADDDATE(NOW(),-365*3) or hc.f_baja IS NULL))
) as a"
        Return strSQL
    End Function

    ''' <summary>
    ''' Returns reservation rows, newest check-in first. limite is appended right after ORDER BY
    ''' l.checkin DESC, so it must be "" or a complete trailing clause that starts with a space.
    ''' </summary>
    Public Function GetEmpleados_Reservas_alojamiento(mes_curso As String, ano_curso As String, limite As String) As DataTable
        Dim bajas As String = bajas_definitivas()
        Dim SQL_fechas As String = ""
        Dim SQL_noches As String = ""
        ' Both month and year must be non-empty to restrict by month and add the noches column. If
        ' either is empty, every non-deleted reservation is listed and noches is absent.
        If mes_curso <> "" And ano_curso <> "" Then
            ' This keeps reservations that overlap the month: check-in on or before its last day,
            ' and check-out on or after its first day. For example, check-in on day 25 of the
            ' previous month and check-out on day 5 of the month is kept.
            SQL_fechas = "AND l.checkin <= LAST_DAY(CONCAT_WS('-', @ano_curso, @mes_curso, '01')) and l.checkout >= DATE(CONCAT_WS('-', @ano_curso, @mes_curso, '01'))"
            ' Counts only the nights inside the month. The end is the checkout if it falls within
            ' the month, otherwise the first day of the next month. The start is the first of the
            ' month if check-in is earlier, otherwise the check-in. In a 30-day month, check-in on
            ' day 28 with checkout on day 3 of the next month gives 3 nights. The trailing comma
            ' lets the fragment sit before the next column.
            SQL_noches = " DATEDIFF(IF(DATEDIFF(LAST_DAY(CONCAT_WS('-', @ano_curso, @mes_curso, '01')), l.checkout)>=0, l.checkout, ADDDATE(LAST_DAY(CONCAT_WS('-', @ano_curso, @mes_curso, '01')), 1)), 
IF(DATEDIFF(CONCAT_WS('-', @ano_curso, @mes_curso, '01'), l.checkin)>0, CONCAT_WS('-', @ano_curso, @mes_curso, '01'), l.checkin)) as noches, "
        End If
        Dim conn As New Conexion
        ' As in GetEmpleados_Listado_alojamiento, the connection is opened only if closed and is
        ' closed in Finally.
        If conn.isOpen = False Then
            conn.abrirConexion()
        End If
        ' In th, each room price applies from its f_crear to the day before its f_eliminar, or to
        ' 50000 days later if not deleted. The earliest price per room type is pushed back 5000
        ' days so it also covers older check-ins. The price whose window contains the check-in is
        ' used, and importe multiplies it by all nights of the stay, not only those in the month.
        ' Estado gives ANULADO for a non-empty f_anular, otherwise CHECKOUT or CHECKIN by the
        ' current time. A NULL f_anular falls through to the date checks. GROUP BY Numero merges
        ' rows multiplied by joins such as several invoices.
        Dim SQL As String = "WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
		cc as (SELECT hc.cod_empleado, ccc.id_delegacion FROM historico_contratos as hc LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion 
					LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 
					WHERE hc2.cod_empleado = hc.cod_empleado)),
		hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 
					WHERE ((hc.f_baja > ADDDATE(NOW(),-365*3) or hc.f_baja IS NULL))),
		tlf as (SELECT DISTINCT e.cod_empleado, IFNULL(l.num_largo, IFNULL(e.tlf_personal_1, e.tlf_personal_2)) as telefono FROM empleados AS e LEFT JOIN historico_lineas_empleados AS hl ON e.cod_empleado = hl.id_empleado AND (hl.f_fin IS NULL OR hl.f_fin > NOW() or hl.f_fin=0) AND hl.f_inicio <= NOW() LEFT JOIN lineas_telefonicas AS l ON hl.id_linea = l.id_linea )
SELECT DISTINCT e.cod_empleado, 
IFNULL(d_jr.delegacion, IFNULL(d_dom.delegacion, IFNULL(d_g.delegacion, d_cc.delegacion))) as delegacion, 
IFNULL(pm_jr.puesto, IFNULL(pm_fr.puesto, IFNULL(CONCAT(hc.oficio_gestoria,' ', hc.categoria_gestoria), e.oficio))) as puesto, tlf.telefono	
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
LEFT JOIN tlf on tlf.cod_empleado=e.cod_empleado
LEFT JOIN excel_puestos_solvirel as pm_jr ON pm_jr.id_puesto=jr.id_puesto
LEFT JOIN excel_puestos_solvirel as pm_fr ON pm_fr.id_puesto=fr.id_puesto
GROUP BY e.cod_empleado 
ORDER BY e.cod_empleado), 
hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100  WHERE ((hc.f_baja > ADDDATE(NOW(),-365*3) or hc.f_baja IS NULL))), 
rm as (SELECT rm.id_empleado, max(rm.f_realizacion), p.dias, ADDDATE(max(rm.f_realizacion), p.dias) AS f_vencimiento FROM empleados_uploads_RM AS rm LEFT JOIN periodos_revision_RM AS p ON p.id_periodo_revision_RM = rm.id_periodo_rev GROUP BY rm.id_empleado),
e as (SELECT e.cod_empleado, e.dni_sf as DNI, e.num_seg_soc as SS, e.apellidos, e.nombre AS nombre_pila, concat(e.apellidos, ', ', e.nombre) AS nombre, e.categoria_tipo, e.delegacion_domicilio, e.delegacion_por_defecto, e.tlf_personal_1 FROM empleados as e),
a as (SELECT h.*, p.cod_proceso_seleccion FROM cptcn_hotel_requeridos as h LEFT JOIN cptcn_proceso_seleccion as p on p.id_proceso_seleccion=h.id_proceso_seleccion WHERE h.f_eliminar IS NULL), 
th as (SELECT th.cod_tipo_habitacion_pax AS cod_tipo_habitacion, t.id_tipo_habitacion, thp.precio, if(thp.f_crear=MIN( thp.f_crear ) OVER X, DATE_FORMAT(ADDDATE(MIN( thp.f_crear ) OVER X, -5000),'%Y-%m-%d'), DATE_FORMAT(thp.f_crear,'%Y-%m-%d')) AS inicio, if(ISNULL(thp.f_eliminar),  DATE_FORMAT(ADDDATE(thp.f_crear,50000),'%Y-%m-%d'), DATE_FORMAT(ADDDATE(thp.f_eliminar,-1),'%Y-%m-%d')) AS fin FROM cptcn_tipos_habitacion AS t LEFT JOIN cptcn_tipos_habitacion_pax AS th ON th.id_tipo_habitacion_pax = t.id_tipo_habitacion_pax INNER JOIN cptcn_tipos_habitacion_precio AS thp ON thp.id_tipo_habitacion = t.id_tipo_habitacion WINDOW X AS (PARTITION BY t.id_tipo_habitacion)),
f as (SELECT id_upload_alojamiento, id_factura, id_hotel_reserva, n_factura, f_factura, id_upload FROM facturas_uploads_alojamientos)
SELECT DISTINCT
	UCASE(l.id_hotel_reserva) as Numero,
    UCASE(IF(l.f_anular<>'', 'ANULADO', IF(Now()>l.checkout, 'CHECKOUT', IF(Now()>l.checkin, 'CHECKIN','')))) as Estado,
    UCASE(c.cod_canal_reserva) as cod_canal_reserva,
    UCASE(s.asunto) as asunto,
    UCASE(l.cod_empleado) as cod_empleado, 
	UCASE(e.DNI) as DNI,
	UCASE(e.nombre) as nombre,
    UCASE(hc.id_contrato) as id_contrato, 
    UCASE(jr.delegacion) as delegacion, 
    UCASE(jr.puesto) as categoria, 
    UCASE(jr.telefono) as tlf_empleado, 
    UCASE(h.cod_hotel) as cod_hotel, 
    -- UCASE(DATE_FORMAT(l.checkin,'%d-%m-%Y')) as checkin,
    -- UCASE(DATE_FORMAT(l.checkout,'%d-%m-%Y')) as checkout,
    l.checkin as checkin,
    l.checkout as checkout,
    " & SQL_noches & "
    UCASE(th.cod_tipo_habitacion) as cod_tipo_habitacion,
    UCASE(r.cod_regimen_alojamiento) as cod_regimen_alojamiento,
    UCASE(l.destino) as destino,
    UCASE(l.descuento_empleado) as descuento_empleado,
    UCASE(th.precio * DATEDIFF(l.checkout, l.checkin)) as importe,
    UCASE(e2.nombre) as empleado_solicita, 
    -- UCASE(DATE_FORMAT(l.f_solicitud,'%d-%m-%Y %H:%i')) as f_solicitud, 
    l.f_solicitud as f_solicitud, 
    UCASE(e1.nombre) as empleado_tramita,
    -- UCASE(DATE_FORMAT(l.f_crear,'%d-%m-%Y %H:%i')) as fecha_solicita,
    l.f_crear as fecha_solicita,
    UCASE(replace(replace(l.observaciones,'\r',' '),'\n','')) as observaciones,
    UCASE(IF(Now()>l.checkout,o.cod_causa,'')) as causa_check_out,
    UCASE(cc.cod_proceso_seleccion) as cod_proceso_seleccion,
    l.f_anular as f_anular
FROM
	cptcn_hotel_reservas as l
    LEFT JOIN e ON e.cod_empleado = l.cod_empleado
    LEFT JOIN e as e1 ON e1.cod_empleado = l.e_crear
    LEFT JOIN e as e2 ON e2.cod_empleado = l.solicitante
    LEFT JOIN cptcn_hoteles AS h ON h.id_hotel = l.id_hotel
    LEFT JOIN cptcn_canales_reserva AS c ON c.id_canal_reserva = l.id_canal_reserva
    LEFT JOIN th ON th.id_tipo_habitacion = l.id_tipo_habitacion AND l.checkin >= th.inicio AND l.checkin <= th.fin
    LEFT JOIN cptcn_regimenes_alojamiento AS r ON r.id_regimen_alojamiento = l.id_regimen_alojamiento
    LEFT JOIN jr on jr.cod_empleado=e.cod_empleado
	LEFT JOIN hc ON hc.cod_empleado = e.cod_empleado and hc.f_alta = (select max(h.f_alta) FROM historico_contratos as h where h.cod_empleado=e.cod_empleado)
	LEFT JOIN rm ON rm.id_empleado = e.cod_empleado and rm.f_vencimiento=(SELECT max(f_vencimiento) FROM empleados_uploads_RM WHERE id_empleado = e.cod_empleado)
	LEFT JOIN a ON a.cod_empleado = e.cod_empleado 
	LEFT JOIN asuntos AS s ON s.id_asunto = l.id_asunto 
    LEFT JOIN f ON f.id_hotel_reserva = l.id_hotel_reserva
    LEFT JOIN cptcn_causas_check_out as o ON o.id_causa = l.id_causa
    LEFT JOIN (SELECT p.cod_proceso_seleccion, c.id_asunto FROM cptcn_proceso_seleccion as p INNER JOIN DodoM_contrato_cliente as c on c.id_proceso_seleccion=p.id_proceso_seleccion and c.id_asunto IS NOT NULL) as cc on cc.id_asunto=s.id_asunto
WHERE l.f_eliminar IS NULL " & SQL_fechas & " GROUP BY Numero ORDER BY l.checkin DESC" & limite
        Dim adapter = New MySqlDataAdapter(SQL, conn.conexion)
        ' Month and year reach the query only as parameters, read by CONCAT_WS as text. limite and
        ' the generated fragments are concatenated instead.
        adapter.SelectCommand.Parameters.AddWithValue("@ano_curso", ano_curso)
        adapter.SelectCommand.Parameters.AddWithValue("@mes_curso", mes_curso)
        ' This is the same table instance that GetEmpleados_Listado_alojamiento returns, so its
        ' earlier rows are removed here.
        Me.todosEmpleadosListado.Clear()
        Try
            adapter.Fill(Me.todosEmpleadosListado)
        Finally
            ' The connection is closed even when Fill fails, and the exception still propagates.
            conn.cerrarConexion()
        End Try
        Return todosEmpleadosListado
    End Function

End Class
