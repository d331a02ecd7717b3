Imports MySqlConnector
Imports System.Data
Imports Renci.SshNet

Partial Public Class ConsultasCaptador

#Region "Guardado características"
    ''' <summary>
    ''' Stores a value for characteristic id_caracteristica of element instance id_ of element type
    ''' id_elemento without editing rows in place. A -1 in id_caracteristica or id_valor means "not
    ''' given": when a live row exists, that column is copied from it, and otherwise NULL is
    ''' written. When id_valor is -1, valor is ignored in both branches. Errors are shown in a
    ''' message box and written to cptcn_log instead of being raised.
    ''' </summary>
    Public Function wm_anadir_caracteristicas(id_elemento As Integer, id_ As Integer, id_caracteristica As Integer, id_valor As Integer, valor As String, id_tipo_caracteristica As Integer) As Integer

        Dim tabla_insertado_tabla_caracteristicas As String = ""
        Dim campo_id_insertado_tabla_caracteristicas As String = ""
        Dim id_insertado_tabla_caracteristicas_orig As String = ""
        Dim id As Integer = -1

        Dim datos_elemento As New DataTable
        ' The loop below keeps the values of the last matching row. If no row matches, the three
        ' names stay empty.
        datos_elemento = Me.consulta_datatable("SELECT * FROM cptcn_elementos_generales WHERE id_elemento_general = " & id_elemento)

        For Each r As Object In datos_elemento.Rows
            tabla_insertado_tabla_caracteristicas = r("tabla_caracteristicas")
            campo_id_insertado_tabla_caracteristicas = r("campo_id")
            ' The key column of the characteristics table is derived from the element's id column
            ' by text replacement. For example, campo_id "id_circuito" becomes
            ' "id_datos_caracteristicas_circuito". Replace changes every "id_" in the name, not
            ' just the first.
            id_insertado_tabla_caracteristicas_orig = r("campo_id").ToString.Replace("id_", "id_datos_caracteristicas_")
        Next

        Dim conn As New Conexion
        If Not conn.isOpen Then conn.abrirConexion()
        Dim sql As String = ""

        Try
            ' existe_caracteristica uses its own connection, separate from conn, and returns the
            ' key of the live row for this instance and characteristic, or -1.
            id = existe_caracteristica(tabla_insertado_tabla_caracteristicas, id_insertado_tabla_caracteristicas_orig, campo_id_insertado_tabla_caracteristicas, id_, id_caracteristica)
            If id <> -1 Then 'ya existis temas caracteristicas= actualizas registro actual y creas nuevo registro
                'actualizas registro actual
                sql = "UPDATE " & tabla_insertado_tabla_caracteristicas & " SET f_eliminar = Now(), e_eliminar = " & Me._auth_id & " WHERE " & id_insertado_tabla_caracteristicas_orig & " = " & id
                ' The old row is only stamped as deleted, not removed. That is why the INSERT ...
                ' SELECT below can still read it by key and carry over id_caracteristica, id_valor
                ' and valor wherever -1 was passed.
                conn.manipuladorDatos(sql)

                ' Example: with id_caracteristica = 5 and id_valor = -1, the new row gets
                ' id_caracteristica 5 and keeps the old row's id_valor and valor. The text in
                ' valor has backslashes doubled and then quotes doubled so it fits inside a MySQL
                ' string literal, and Nothing becomes an empty string.
                sql = "INSERT INTO " & tabla_insertado_tabla_caracteristicas & " (" & campo_id_insertado_tabla_caracteristicas & ",id_caracteristica, id_valor, valor, f_crear, e_crear) SELECT " & id_ & ", 
            " & IIf(id_caracteristica = -1, "id_caracteristica", id_caracteristica) & ", " & IIf(id_valor = -1, "id_valor", id_valor) & ", " & IIf(id_valor = -1, "valor", "'" & If(valor, "").Replace("\", "\\").Replace("'", "''") & "'") & ", 
            Now(), " & Me._auth_id & " FROM " & tabla_insertado_tabla_caracteristicas & " WHERE " & id_insertado_tabla_caracteristicas_orig & " = " & id
                conn.manipuladorDatos(sql)


            Else
                'no existe la caracterstica --> hay que insertarla
                sql = "INSERT INTO " & tabla_insertado_tabla_caracteristicas & " (" & campo_id_insertado_tabla_caracteristicas & ", id_caracteristica, id_valor, valor, f_crear, e_crear) VALUES (" & id_ & ", 
            " & IIf(id_caracteristica = -1, "Null", id_caracteristica) & ", " & IIf(id_valor = -1, "Null", id_valor) & ", " & IIf(id_valor = -1, "Null", "'" & If(valor, "").Replace("\", "\\").Replace("'", "''") & "'") & ", 
            Now(), " & Me._auth_id & ")"
                ' The first value for this pair creates a fresh live row, with NULL in any column
                ' passed as -1.
                conn.manipuladorDatos(sql)
            End If
            conn.cerrarConexion()

        Catch ex As Exception
            conn.cerrarConexion()
            MsgBox("Error numero: " & Err.Number & Err.Description)
            ' The failed SQL and the exception message are logged with their single quotes turned
            ' into double quotes, so both fit in the quoted literals of the log INSERT.
            Dim log As Integer = Me.ejecutar_insert("INSERT INTO cptcn_log (descripcion, ex, e_crear, f_crear) VALUES ('" & sql.Replace("'", """") & "', '" & ex.Message.Replace("'", """") & "', " & Me._auth_id & ", Now())")
        End Try

    End Function
    ''' <summary>
    ''' Returns the key of the row for (id_, id_caracteristica) that has no f_eliminar. If several
    ''' live rows exist, the read loop keeps the last one returned. The result is -1 when nothing
    ''' matches or when the query fails. The return type is not declared, so it is Object; callers
    ''' store it in an Integer.
    ''' </summary>
    Public Function existe_caracteristica(tabla As String, id_dato As String, campo_cod As String, id_ As Integer, id_caracteristica As Integer)

        Dim id_registro As Integer = -1

        Dim dr As MySqlDataReader
        Dim conn As New Conexion
        If Not conn.isOpen Then conn.abrirConexion()
        Dim sql As String = ""
        Try

            ' id_dato is both the selected column and the name read back below, so both must come
            ' from the same derived key column.
            sql = "SELECT " & id_dato & " FROM " & tabla & " WHERE f_eliminar IS NULL AND " & campo_cod & " = " & id_ & " AND id_caracteristica = " & id_caracteristica
            dr = conn.consulta(sql)

            If Not dr.HasRows Then
                'no hay nada
                dr.Close()
                conn.cerrarConexion()
            Else
                While dr.Read()
                    id_registro = dr.Item(id_dato)
                End While
                dr.Close()
                conn.cerrarConexion()
            End If

        Catch ex As Exception
            conn.cerrarConexion()
            MsgBox("Error numero: " & Err.Number & Err.Description)
            Dim log As Integer = Me.ejecutar_insert("INSERT INTO cptcn_log (descripcion, ex, e_crear, f_crear) VALUES ('" & sql.Replace("'", """") & "', '" & ex.Message.Replace("'", """") & "', " & Me._auth_id & ", Now())")
        End Try

        Return id_registro

    End Function


#End Region


#Region "Leer caracteristicas"
    ''' <summary>
    ''' Loads the live characteristic rows of one element instance. The LEFT JOIN adds
    ''' cod_caracteristica from gstpr_wm_caracteristicas, which is NULL when no catalogue row
    ''' matches.
    ''' </summary>
    Public Function caracteristicas_individuales(id_elemento_general As Integer, id_ As Integer) As DataTable

        'para crear columnas de caraccteristicas válidas en el listado segun el elemento = array_caracteristicas
        Dim tabla_insertado_tabla_caracteristicas As String = ""
        Dim campo_id_insertado_tabla_caracteristicas As String = ""

        Dim datos_elemento As New DataTable
        datos_elemento = Me.consulta_datatable("SELECT * FROM cptcn_elementos_generales WHERE id_elemento_general = " & id_elemento_general)


        For Each r As Object In datos_elemento.Rows
            tabla_insertado_tabla_caracteristicas = r("tabla_caracteristicas")
            campo_id_insertado_tabla_caracteristicas = r("campo_id")
        Next

        Dim conn As New Conexion
        If Not conn.isOpen Then conn.abrirConexion()
        Dim sql As String = "SELECT a.*, c.cod_caracteristica FROM " & tabla_insertado_tabla_caracteristicas & " as a LEFT JOIN gstpr_wm_caracteristicas as c on c.id_caracteristica=a.id_caracteristica WHERE f_eliminar IS NULL AND a." & campo_id_insertado_tabla_caracteristicas & " = " & id_
        Dim da As New MySqlDataAdapter(sql, conn.conexion)

        Try
            ' Columns are cleared as well as rows because the source table depends on the element
            ' type, so columns from a previous element's table would otherwise remain in the
            ' shared datocaracteristica.
            datocaracteristica.Clear()
            datocaracteristica.Columns.Clear()
            da.Fill(datocaracteristica)
        Finally
            conn.cerrarConexion()
        End Try

        Return datocaracteristica

    End Function
    ''' <summary>
    ''' Loads the live state rows of one element instance from a state table chosen by the fixed
    ''' mapping below. Ids outside that mapping leave the table and column names empty.
    ''' </summary>
    Public Function estados_individuales(id_elemento_general As Integer, id_ As Integer) As DataTable

        Dim tabla_estado As String = ""
        Dim id_grupo_tabla_estado As String = ""


        If id_elemento_general = 1 Then 'isometrico
            tabla_estado = "gstpr_wm_datos_estados_isometrico"
            id_grupo_tabla_estado = "id_isometrico"
        ElseIf id_elemento_general = 2 Then 'circuito
            tabla_estado = "gstpr_wm_datos_estados_circuito"
            id_grupo_tabla_estado = "id_circuito"
        ElseIf id_elemento_general = 3 Then 'union
            tabla_estado = "gstpr_wm_datos_estados_union"
            id_grupo_tabla_estado = "id_union"
        ElseIf id_elemento_general = 7 Then 'orden fabricacion
            tabla_estado = "gstpr_wm_datos_estados_orden_fabricacion"
            id_grupo_tabla_estado = "id_orden_fabricacion"
        ElseIf id_elemento_general = 9 Then 'tramo
            tabla_estado = "gstpr_wm_datos_estados_tramo"
            id_grupo_tabla_estado = "id_tramo"
        End If

        Dim conn As New Conexion
        If Not conn.isOpen Then conn.abrirConexion()
        Dim sql As String = "SELECT a.* FROM " & tabla_estado & " as a WHERE f_eliminar IS NULL AND " & id_grupo_tabla_estado & " = " & id_
        Dim da As New MySqlDataAdapter(sql, conn.conexion)

        ' Only rows are cleared here, unlike caracteristicas_individuales, so datoestado keeps any
        ' columns it already had between calls.
        datoestado.Clear()
        Try
            da.Fill(datoestado)
        Finally
            conn.cerrarConexion()
        End Try

        Return datoestado

    End Function
#End Region


#Region "Proceso selección empleados en pestana 'Elemento Secundario' de elementos"
    ''' <summary>
    ''' Returns SQL text and does not run it. The SQL pivots characteristics into one column each,
    ''' giving one row per selection process with its latest state, its delegation and its count of
    ''' distinct listed employees. The column list comes from cptcn_caracteristicas with
    ''' id_elemento_general = 1 and id_tipo_caracteristica &lt;&gt; 2, in the order of orden.
    ''' </summary>
    Public Function wm_caracteristicas_de_proceso_seleccion(visible As String) As String

        Dim array_caracteristicas_elemento_secundario As New DataTable
        Dim query As String = Nothing

        Dim select0 As String = "SELECT z.id_proceso_seleccion, z.cod_proceso_seleccion, z.est_activo, z.id_asunto, z.delegacion, l.total_empleados, "
        Dim SELECT1 As String = Nothing
        Dim from1 As String = " FROM("
        Dim SELECT2 As String = "SELECT c.id_proceso_seleccion, c.cod_proceso_seleccion, c.id_asunto, cr.cod_caracteristica, car.id_valor, 
FIRST_VALUE(e1.cod_estado_activo) over w2 AS est_activo, d.delegacion, "
        Dim SELECT3 As String = Nothing
        ' visible is escaped the same way as valor in wm_anadir_caracteristicas before being
        ' placed in quotes.
        Dim where0 As String = " WHERE c.visible = '" & If(visible, "").Replace("\", "\\").Replace("'", "''") & "' "
        Dim from2 As String = " FROM cptcn_proceso_seleccion as c "
        Dim joins As String = " LEFT JOIN cptcn_datos_estados_proceso_seleccion as est on est.id_proceso_seleccion=c.id_proceso_seleccion AND est.f_eliminar IS NULL 
	LEFT JOIN cptcn_estados_activos AS e1 ON e1.id_estado_activo = est.id_estado_activo 
	LEFT JOIN cptcn_datos_caracteristicas_proceso_seleccion as car on car.id_proceso_seleccion=c.id_proceso_seleccion AND car.f_eliminar IS NULL 
	LEFT JOIN cptcn_caracteristicas as cr on cr.id_caracteristica=car.id_caracteristica 
    LEFT JOIN asuntos As a on a.id_asunto=c.id_asunto
    LEFT JOIN delegaciones As d on d.id_delegacion=a.id_delegacion_libro_asuntos "
        ' Window d spans all joined rows of one characteristic within one process, so FIRST_VALUE
        ' puts that characteristic's valor in its own column. Window w2 orders a process's state
        ' rows by id_estado_proceso_seleccion descending, so est_activo is the code of the
        ' highest-id state.
        Dim partition As String = " window d As (PARTITION BY car.id_caracteristica, c.id_proceso_seleccion), w2 as (PARTITION BY c.id_proceso_seleccion ORDER BY est.id_estado_proceso_seleccion DESC ROWS BETWEEN UNBOUNDED PRECEDING AND CURRENT ROW) "
        Dim from3 As String = " ) as z "
        Dim withlistado As String = "WITH l as (SELECT id_proceso_seleccion, COUNT(DISTINCT cod_empleado ) AS total_empleados FROM cptcn_listados WHERE f_eliminar IS NULL GROUP BY id_proceso_seleccion) "
        Dim joinlistado As String = " LEFT JOIN l ON l.id_proceso_seleccion = z.id_proceso_seleccion "
        Dim group As String = " GROUP BY z.id_proceso_seleccion "

        Dim conn As New Conexion
        If Not conn.isOpen Then conn.abrirConexion()
        Dim sql As String = "SELECT id_caracteristica, cod_caracteristica, tabla_caracteristica, campoid FROM cptcn_caracteristicas WHERE id_elemento_general = 1 AND id_tipo_caracteristica <> 2 ORDER BY orden;"
        Dim da As New MySqlDataAdapter(sql, conn.conexion)

        array_caracteristicas_elemento_secundario.Clear()
        Try
            da.Fill(array_caracteristicas_elemento_secundario)
        Finally
            conn.cerrarConexion()
        End Try

        Dim z As Integer = 1
        For Each registro As Object In array_caracteristicas_elemento_secundario.Rows
            ' Each characteristic adds an outer GROUP_CONCAT(DISTINCT) and an inner FIRST_VALUE
            ' column, both named after its code in backticks. For example, codes A and B give `A`
            ' and `B` columns. The inner rows hold '' outside their own characteristic, and the
            ' outer GROUP BY collapses them into one row per process.
            SELECT1 += "GROUP_CONCAT(DISTINCT z." & registro("cod_caracteristica") & ") as `" & registro("cod_caracteristica") & "`, "
            SELECT3 += " FIRST_VALUE(IF(cr.cod_caracteristica ='" & registro("cod_caracteristica") & "', car.valor, '')) over d as `" & registro("cod_caracteristica") & "`, "
            z = z + 1
        Next

        ' This strips the trailing ", " from both lists. With no matching characteristics, SELECT1
        ' and SELECT3 are still Nothing and this call throws.
        SELECT1 = SELECT1.Substring(0, SELECT1.Length - 2)
        SELECT3 = SELECT3.Substring(0, SELECT3.Length - 2)

        ' The pieces assemble as: WITH l, the outer select, FROM ( inner select with joins, filter
        ' and windows ) as z, LEFT JOIN l, then GROUP BY the process.
        query = withlistado & select0 & SELECT1 & from1 & SELECT2 & SELECT3 & from2 & joins & where0 & partition & from3 & joinlistado & group

        Return query

    End Function


#End Region

#Region "gestión bajas definitivas todos los empleados"
    ''' <summary>
    ''' Returns the codes of live permanent leaves as a comma-separated list for use inside an SQL
    ''' IN list. Each code is prepended, so the order is reversed; for example, rows 12 then 34 give
    ''' "34, 12". Duplicates are kept because this query has no DISTINCT.
    ''' </summary>
    Public Function bajas_definitivas() As String

        Dim string_bajas_definitivas As String = Nothing
        Dim dt As New DataTable

        Dim conn As New Conexion
        If Not conn.isOpen Then conn.abrirConexion()
        Dim da As New MySqlDataAdapter("SELECT cod_empleado FROM cptcn_bajasdefinitivas WHERE f_eliminar IS NULL", conn.conexion)

        dt.Clear()
        Try
            da.Fill(dt)
        Finally
            conn.cerrarConexion()
        End Try

        If dt.Rows.Count <> 0 Then
            For Each registro As Object In dt.Rows
                string_bajas_definitivas = registro("cod_empleado") & ", " & string_bajas_definitivas
            Next
            string_bajas_definitivas = string_bajas_definitivas.Substring(0, string_bajas_definitivas.Length - 2)
        Else
            ' With no rows, this literal is returned so that the NOT IN list built by
            ' GetEmpleados_Listado always has at least one element.
            string_bajas_definitivas = "100000000"
        End If

        Return string_bajas_definitivas

    End Function
    ''' <summary>
    ''' Same source as bajas_definitivas, but with duplicate codes removed and returned as a list of
    ''' strings in the order the reader yields them.
    ''' </summary>
    Public Function bajas_definitivas_en_array() As List(Of String)

        Dim array_bajas_definitivas As New List(Of String)
        Dim dt As New DataTable

        Dim conn As New Conexion
        If Not conn.isOpen Then conn.abrirConexion()
        Dim da As New MySqlDataAdapter("SELECT DISTINCT cod_empleado FROM cptcn_bajasdefinitivas WHERE f_eliminar IS NULL", conn.conexion)

        dt.Clear()
        Try
            da.Fill(dt)
        Finally
            conn.cerrarConexion()
        End Try

        If dt.Rows.Count <> 0 Then
            For Each registro As Object In dt.Rows
                Dim codigo As String = registro("cod_empleado")
                array_bajas_definitivas.Add(codigo)
            Next
        End If

        Return array_bajas_definitivas

    End Function

#End Region


#Region "Consultas MySQL"
    ''' <summary>
    ''' Builds SQL text only for nivel_desglose 0; any other level returns an empty string. Table
    ''' names, the key column and the select list come from the last matching row of
    ''' cptcn_elementos_secundarios. campos_caracteristicas_mostrar is inserted verbatim as columns.
    ''' </summary>
    Public Function datos_proceso_seleccion_secundarios_sin_caracteristicas(id_elemento_secundario As Integer, id_proceso_seleccion As Integer, nivel_desglose As Integer) As String
        '0 numero contratos = listado, 1 numero empleados = listado, totales = empleados
        Dim sql As String = ""
        Dim dt_datos_principal As New DataTable
        dt_datos_principal = Me.consulta_datatable("SELECT * FROM cptcn_elementos_secundarios WHERE id_elemento_secundario = " & id_elemento_secundario)

        Dim tabla_elemento_secundario_principal As String = ""
        Dim campo_id_elemento_secundario_principal As String = ""
        Dim tabla_caracterisiticas As String = ""
        Dim campos_caracteristicas As String = ""

        For Each registro As Object In dt_datos_principal.Rows
            tabla_elemento_secundario_principal = registro("tabla_elemento_secundario")
            campo_id_elemento_secundario_principal = registro("campo_id")
            tabla_caracterisiticas = registro("tabla_caracteristicas")
            campos_caracteristicas = registro("campos_caracteristicas_mostrar")
        Next

        Select Case nivel_desglose
            Case 0
                ' The code column is derived by replacing every "id" in the key name with "cod".
                ' For example, "id_contrato" gives "cod_contrato".
                sql = "SELECT s." & campo_id_elemento_secundario_principal & ", s." & campo_id_elemento_secundario_principal.Replace("id", "cod") & ", " & campos_caracteristicas & " FROM " & tabla_caracterisiticas & " as c 
                        LEFT JOIN " & tabla_elemento_secundario_principal & " as s on s." & campo_id_elemento_secundario_principal & " = c." & campo_id_elemento_secundario_principal & " WHERE c.f_eliminar IS NULL AND c.id_proceso_seleccion = " & id_proceso_seleccion & " ORDER BY c." & campo_id_elemento_secundario_principal
            Case 1 'NOT USED
            Case 2

        End Select

        Return sql

    End Function

    ''' <summary>
    ''' Loads the employees in the live listing of one selection process, with identity, category,
    ''' delegation, phone, latest contract and due date. Codes returned by bajas_definitivas are
    ''' excluded. Because that method always returns a non-empty string, the HAVING clause is always
    ''' built.
    ''' </summary>
    Public Function GetEmpleados_Listado(id_proceso_seleccion As Integer) As DataTable

        Dim string_bajas_definitivas As String = bajas_definitivas()

        If string_bajas_definitivas = Nothing Then
            string_bajas_definitivas = ""
        Else
            string_bajas_definitivas = " l.cod_empleado NOT IN (" & string_bajas_definitivas & ")"
        End If

        Dim conn As New Conexion
        If Not conn.isOpen Then conn.abrirConexion()
        ' jr picks each employee's delegation and job by fallback: delegation from JR category,
        ' then home, then management, then the account of the latest contract; job from JR, then
        ' the position history, then the contract's trade and category, then e.oficio. hc keeps
        ' contracts at centres with cod_empresa = 100 that are open or ended within the last 365*3
        ' days, joined on the latest f_alta. rm gives latest f_realizacion plus the period's dias
        ' as f_vencimiento. tlf prefers the current line's long number over the personal phones.
        ' Rows are grouped per codigo and sorted descending.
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
tlf as (SELECT DISTINCT e.cod_empleado, IFNULL(l.num_largo, IFNULL(e.tlf_personal_1, e.tlf_personal_2)) as telefono FROM empleados AS e LEFT JOIN historico_lineas_empleados AS hl ON e.cod_empleado = hl.id_empleado AND (hl.f_fin IS NULL OR hl.f_fin > NOW() or hl.f_fin=0) AND hl.f_inicio <= NOW() LEFT JOIN lineas_telefonicas AS l ON hl.id_linea = l.id_linea )
SELECT DISTINCT
	'' as Numero,
    l.cod_empleado as codigo, 
	e.DNI,
	e.SS,
    UCASE(jr.puesto) as categoria, 
    e.apellidos, 
    e.nombre_pila, 
    e.nombre,
    s.cod_subcapitulo,
    t.cod_turno,
    e.categoria_tipo,
    UCASE(jr.delegacion) as delegacion,
    tlf.telefono,
	hc.id_contrato,
    l.inicio as Fecha_incorporacion,
    l.fin as ultimo_dia,
	rm.f_vencimiento as RM_vencimiento,
    l.reserva
FROM
	cptcn_listados as l
    LEFT JOIN e ON e.cod_empleado = l.cod_empleado
    LEFT JOIN cptcn_categorias AS ct ON ct.id_categoria = l.id_categoria
    LEFT JOIN cptcn_turnos AS t ON t.id_turno = l.id_turno
    LEFT JOIN cptcn_subcapitulos AS s ON s.id_subcapitulo = l.id_subcapitulo
    LEFT JOIN tlf on tlf.cod_empleado=e.cod_empleado
    LEFT JOIN jr on jr.cod_empleado=e.cod_empleado
	LEFT JOIN hc ON hc.cod_empleado = e.cod_empleado and hc.f_alta = (select max(h.f_alta) FROM historico_contratos as h where h.cod_empleado=e.cod_empleado)
	LEFT JOIN rm ON rm.id_empleado = e.cod_empleado and rm.f_vencimiento=(SELECT max(f_vencimiento) FROM empleados_uploads_RM WHERE id_empleado = e.cod_empleado)
	WHERE l.f_eliminar IS NULL AND l.id_proceso_seleccion = " & id_proceso_seleccion & " GROUP BY codigo HAVING " & string_bajas_definitivas & " ORDER BY codigo DESC"

        Dim da As New MySqlDataAdapter(SQL, conn.conexion)
        todosEmpleadosListado.Clear()
        Try
            da.Fill(todosEmpleadosListado)
        Finally
            conn.cerrarConexion()
        End Try

        Return todosEmpleadosListado

    End Function
#End Region

End Class
