Partial Public Class empleados_para_proceso
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Empties the three label panels and both grids, and disables the add button. Returns False in
    ''' every case.
    ''' </summary>
    Public Function limpiar() As Boolean
        Dim resultado As Boolean
        ' The ConsultasCaptador built here only serves to find the labels inside each panel; no
        ' query is run in this function.
        Dim consultas As New ConsultasCaptador(CStr(id_asunto_), _auth_id, CStr(id_cliente_))
        Dim bs_procesos, bs_llamadas As BindingSource

        ' Each cast assumes ObtenerControles(Of Label) yields only labels, since any other control
        ' would throw InvalidCastException. Emptying a label raises any TextChanged handler it
        ' has, such as those attached in Load. Any label handled by
        ' bloquear_incorporacion_a_listado re-enables the add button when its text changes to
        ' empty.
        For Each ctrl As Control In consultas.ObtenerControles(Of Label)(gb_incidencias)
            Dim etiqueta As Label = CType(ctrl, Label)
            etiqueta.Text = ""
        Next

        For Each ctrl As Control In consultas.ObtenerControles(Of Label)(gb_historal_laboral)
            Dim etiqueta As Label = CType(ctrl, Label)
            etiqueta.Text = ""
        Next

        For Each ctrl As Control In consultas.ObtenerControles(Of Label)(gb_puntuaciones)
            Dim etiqueta As Label = CType(ctrl, Label)
            etiqueta.Text = ""
        Next

        ' A fresh BindingSource with no DataSource leaves the grid with no rows. formato_dtg is
        ' applied to the grid before the empty source is bound.
        formato_dtg(1, dtg_procesos_seleccion)
        bs_procesos = New BindingSource
        bs_procesos.DataSource = Nothing
        dtg_procesos_seleccion.DataSource = bs_procesos

        ' The calls grid gets format 1 here, while a selection formats it with format 2 before
        ' binding. After a clear it carries format 1 until the next employee is selected.
        formato_dtg(1, dtg_llamadas)
        bs_llamadas = New BindingSource
        bs_llamadas.DataSource = Nothing
        dtg_llamadas.DataSource = bs_llamadas

        ' Disabling comes after all three loops and both grid resets, so the button ends disabled
        ' whatever the label handlers set along the way. bt_seleccionar_empleado_Click relies on
        ' this order: it calls limpiar first and only then enables the button.
        bt_añadir_a_listado.Enabled = False
        Return resultado
    End Function

    ''' <summary>
    ''' Resets the panels and grids exactly as limpiar does, and likewise returns False.
    ''' </summary>
    Public Function datos_empleados(dt As DataTable) As Boolean
        Dim resultado As Boolean
        Dim consultas As New ConsultasCaptador(CStr(id_asunto_), _auth_id, CStr(id_cliente_))
        Dim bs_procesos, bs_llamadas As BindingSource

        ' The three panels are cleared in the same order as in limpiar, so the same label handlers
        ' are raised.
        For Each ctrl As Control In consultas.ObtenerControles(Of Label)(gb_incidencias)
            Dim etiqueta As Label = CType(ctrl, Label)
            etiqueta.Text = ""
        Next

        For Each ctrl As Control In consultas.ObtenerControles(Of Label)(gb_historal_laboral)
            Dim etiqueta As Label = CType(ctrl, Label)
            etiqueta.Text = ""
        Next

        For Each ctrl As Control In consultas.ObtenerControles(Of Label)(gb_puntuaciones)
            Dim etiqueta As Label = CType(ctrl, Label)
            etiqueta.Text = ""
        Next

        formato_dtg(1, dtg_procesos_seleccion)
        bs_procesos = New BindingSource
        bs_procesos.DataSource = Nothing
        dtg_procesos_seleccion.DataSource = bs_procesos

        formato_dtg(1, dtg_llamadas)
        bs_llamadas = New BindingSource
        bs_llamadas.DataSource = Nothing
        dtg_llamadas.DataSource = bs_llamadas

        ' As in limpiar, the add button is disabled only after every label and grid has been
        ' reset.
        bt_añadir_a_listado.Enabled = False
        Return resultado
    End Function

    Private Sub gb_triple_a_Enter(sender As Object, e As EventArgs) Handles gb_triple_a.Enter

    End Sub

    ''' <summary>
    ''' sender must be a Label whose Parent is a GroupBox, otherwise CType throws
    ''' InvalidCastException. Text longer than 20 characters switches the label to 8-point regular
    ''' Arial. Shorter text leaves the current font as it is and does not restore a larger one.
    ''' </summary>
    Private Sub lb_textchanged(sender As Object, e As EventArgs)
        Dim etiqueta As New Label
        Dim grupo As New GroupBox
        etiqueta = CType(sender, Label)
        grupo = CType(etiqueta.Parent, GroupBox)
        ' For example, a categoria of 21 characters switches to Arial 8. A later one of 10
        ' characters keeps Arial 8, because nothing here sets the font back.
        If etiqueta.Text.Length > 20 Then etiqueta.Font = New Font("arial", 8.0F, FontStyle.Regular)
    End Sub

    Private Function numero_sql(valor As String) As String
        Dim numero As Long
        If Long.TryParse(valor, numero) Then Return numero.ToString()
        Return "NULL"
    End Function

    ''' <summary>
    ''' Returns the detail row that bt_seleccionar_empleado_Click reads by column name. The aliases
    ''' in the final SELECT, such as f_incidencia, categoria, id_contrato, estado_empleado and
    ''' centro_cotizacion, must keep those names, or the DataRow indexer there throws
    ''' ArgumentException.
    ''' </summary>
    Public Function datos_empleado(cod_empleado As String) As DataTable
        ' In the jr CTE below, delegacion is the first non-null of the jr row's delegation, the
        ' home delegation, the active gestión delegation and the delegation of the latest
        ' contract's cotización account. puesto falls back from the jr post to the fr post, then
        ' to oficio_gestoria and categoria_gestoria joined by a space, then to e.oficio. CONCAT
        ' gives NULL if either gestoría part is NULL, so that case goes straight to e.oficio.
        Dim consultas As New ConsultasCaptador(CStr(id_asunto_), _auth_id, CStr(id_cliente_))
        ' The outer hc CTE keeps only contracts at centres with cod_empresa 100 whose f_baja is
        ' NULL or within the last 1095 days. It is joined on the employee's latest f_alta over all
        ' contracts, so an employee whose latest contract falls outside that set gets NULL
        ' contract columns. estado_empleado then gives PREVISION DE ENTRADA for no f_baja and a
        ' future f_alta, and ALTA for no f_baja and a reached f_alta. With no contract row it
        ' gives SIN HISTÓRICO. A past f_baja gives EN CARTERA and a future one ALTA (CON BAJA
        ' PLANIFICADA).
        Dim dt As New DataTable
        ' The p CTE uses window w to compute cuenta, punt_media rounded to two decimals,
        ' punt_maxima, punt_minima and f_ult_puntuacion over all of the employee's non-deleted
        ' scorings. ORDER BY f_crear DESC LIMIT 1 then keeps the newest scoring's puntuacion,
        ' puntuador and asunto. For scorings 6, 8 and 9 with 9 newest, cuenta is 3, the mean 7.67,
        ' the maximum 9, the minimum 6 and the last score 9. Dates come back as dd-mm-yyyy text.
        dt = consultas.consulta_datatable("SET @cod_empleado:=" & numero_sql(cod_empleado) & ";" & vbCrLf &
            "WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), " & vbCrLf &
            vbTab & vbTab & "cc as (SELECT hc.cod_empleado, ccc.id_delegacion FROM historico_contratos as hc LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion " & vbCrLf &
            vbTab & vbTab & vbTab & vbTab & vbTab & "LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 " & vbCrLf &
            vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE hc2.cod_empleado = hc.cod_empleado))," & vbCrLf &
            vbTab & vbTab & "hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 " & vbCrLf &
            "INNER JOIN (SELECT max(f_alta) as ult_alta, cod_empleado FROM historico_contratos GROUP BY cod_empleado) as a on a.cod_empleado=hc.cod_empleado and a.ult_alta=hc.f_alta)" & vbCrLf &
            "SELECT DISTINCT e.cod_empleado, " & vbCrLf &
            "IFNULL(d_jr.delegacion, IFNULL(d_dom.delegacion, IFNULL(d_g.delegacion, d_cc.delegacion))) as delegacion, " & vbCrLf &
            "IFNULL(pm_jr.puesto, IFNULL(pm_fr.puesto, IFNULL(CONCAT(hc.oficio_gestoria,' ', hc.categoria_gestoria), e.oficio))) as puesto" & vbTab & vbCrLf &
            "FROM  empleados as e " & vbCrLf &
            "LEFT JOIN cptcn_categorias_jr AS jr on jr.cod_empleado=e.cod_empleado AND jr.f_eliminar IS NULL " & vbCrLf &
            "LEFT JOIN empleados_dlg_gestion AS g ON g.id_empleado=e.cod_empleado AND g.f_fin IS NULL " & vbCrLf &
            "LEFT JOIN cc ON cc.cod_empleado=e.cod_empleado " & vbCrLf &
            "LEFT JOIN d as d_jr on d_jr.id_delegacion=jr.id_delegacion " & vbCrLf &
            "LEFT JOIN d as d_dom on d_dom.delegacion=e.delegacion_domicilio " & vbCrLf &
            "LEFT JOIN d as d_g on d_g.id_delegacion=g.id_delegacion " & vbCrLf &
            "LEFT JOIN d as d_cc on d_cc.id_delegacion=cc.id_delegacion " & vbCrLf &
            "LEFT JOIN fr_hist_puestos_empleado as fr on fr.id_empleado=e.cod_empleado AND fr.f_fin IS NULL" & vbCrLf &
            "LEFT JOIN hc on hc.cod_empleado = e.cod_empleado and hc.f_alta = (select max(h.f_alta) FROM historico_contratos as h where h.cod_empleado=e.cod_empleado)" & vbCrLf &
            "LEFT JOIN excel_puestos_solvirel as pm_jr ON pm_jr.id_puesto=jr.id_puesto" & vbCrLf &
            "LEFT JOIN excel_puestos_solvirel as pm_fr ON pm_fr.id_puesto=fr.id_puesto" & vbCrLf &
            "GROUP BY e.cod_empleado " & vbCrLf &
            "ORDER BY e.cod_empleado), " & vbCrLf &
            "hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100  WHERE ((hc.f_baja > ADDDATE(NOW(),-365*3) or hc.f_baja IS NULL))), " & vbCrLf &
            "rm as (SELECT rm.id_empleado, max(rm.f_realizacion), p.dias, ADDDATE(max(rm.f_realizacion), p.dias) AS f_vencimiento FROM empleados_uploads_RM AS rm LEFT JOIN periodos_revision_RM AS p ON p.id_periodo_revision_RM = rm.id_periodo_rev GROUP BY rm.id_empleado)," & vbCrLf &
            "p as (SELECT DISTINCT p.cod_empleado, concat(e.apellidos, ', ', e.nombre) AS puntuador, p.valor as puntuacion, DATE_FORMAT(p.f_crear, '%d-%m-%Y') as f_puntuacion, count(p.cod_empleado) over w as cuenta, " & vbCrLf &
            "ROUND(avg(p.valor) over w, 2) as punt_media, DATE_FORMAT(MAX(p.f_crear) over w, '%d-%m-%Y') as f_ult_puntuacion, MAX(p.valor) over w as punt_maxima, MIN(p.valor) over w as punt_minima, a.asunto FROM cptcn_puntuaciones as p LEFT JOIN cptcn_puntuaciones_mandos as m on m.id_puntuacion_mando=p.id_puntuacion_mando " & vbCrLf &
            "LEFT JOIN empleados as e on e.cod_empleado=m.mando LEFT JOIN asuntos as a ON a.id_asunto=m.id_asunto WHERE p.f_eliminar IS NULL AND p.cod_empleado = @cod_empleado window w as (PARTITION BY p.cod_empleado) ORDER BY p.f_crear DESC " & vbCrLf &
            "LIMIT 1)," & vbCrLf &
            "e as (SELECT e.cod_empleado, e.dni_sf as DNI, e.num_seg_soc as SS, e.apellidos, e.nombre AS nombre_pila, concat(e.apellidos, ', ', e.nombre) AS nombre, e.categoria_tipo, e.delegacion_domicilio, e.delegacion_por_defecto, e.tlf_personal_1 FROM empleados as e), " & vbCrLf &
            "tlf as (SELECT DISTINCT e.cod_empleado, IFNULL(l.num_largo, IFNULL(e.tlf_personal_1, e.tlf_personal_2)) as telefono FROM empleados AS e LEFT JOIN historico_lineas_empleados AS hl ON e.cod_empleado = hl.id_empleado AND (hl.f_fin IS NULL OR hl.f_fin > NOW() or hl.f_fin=0) AND hl.f_inicio <= NOW() LEFT JOIN lineas_telefonicas AS l ON hl.id_linea = l.id_linea )," & vbCrLf &
            "aa as (SELECT LPAD(e.cod_empleado, 6, '0') as cod_empleado, " & vbCrLf &
            "da.cod_triple_a, cb.cod_causa_bajadefinitiva, bd.e_levantar_bajadefinitiva, inc.f_incidencia, ct.centro_trabajo, e_inc.nombre_completo as abierta_por, count(DISTINCT inc.id_incidencia) as cuenta_inc FROM empleados as e " & vbCrLf &
            "LEFT JOIN excel_empleados_categoria_superior AS c ON c.id_empleado=e.cod_empleado" & vbCrLf &
            "LEFT JOIN empleados_dlg_gestion AS g ON g.id_empleado=e.cod_empleado AND g.f_fin IS NULL " & vbCrLf &
            "LEFT JOIN delegaciones AS d ON d.id_delegacion=g.id_delegacion" & vbCrLf &
            "LEFT JOIN cptcn_incidencias as inc ON inc.cod_empleado=e.cod_empleado AND inc.f_eliminar IS NULL" & vbCrLf &
            "LEFT JOIN empleados as e_inc ON e_inc.cod_empleado=inc.abierta_por" & vbCrLf &
            "LEFT JOIN centros_trabajo as ct ON ct.id_centro_trabajo=inc.id_centro_trabajo" & vbCrLf &
            "LEFT JOIN cptcn_incidencias_triple_AAA AS a ON a.cod_empleado=e.cod_empleado and a.f_eliminar IS NULL" & vbCrLf &
            "LEFT JOIN cptcn_incidencias_definicion_triple_AAA AS da ON da.id_triple_a=a.id_triple_a" & vbCrLf &
            "LEFT JOIN cptcn_bajasdefinitivas as bd on bd.cod_empleado=e.cod_empleado" & vbCrLf &
            "LEFT JOIN cptcn_causas_bajadefinitiva as cb on cb.id_causa_bajadefinitiva=bd.id_causa" & vbCrLf &
            "WHERE e.cod_empleado = @cod_empleado LIMIT 1)" & vbCrLf &
            "SELECT DISTINCT" & vbCrLf &
            vbTab & "e.cod_empleado," & vbCrLf &
            vbTab & "e.DNI," & vbCrLf &
            vbTab & "e.SS," & vbCrLf &
            "  UCASE(jr.puesto) as categoria, " & vbCrLf &
            "  e.categoria_tipo," & vbCrLf &
            "  UCASE(jr.delegacion) as delegacion," & vbCrLf &
            "  tlf.telefono," & vbCrLf &
            vbTab & "hc.id_contrato, " & vbCrLf &
            vbTab & "hc.f_alta," & vbCrLf &
            vbTab & "hc.f_baja," & vbCrLf &
            vbTab & "UCASE(If(hc.f_baja IS NULL, if(hc.f_alta > Now(), 'Prevision de entrada', If(hc.f_alta <= Now(),'Alta', 'Sin Histórico')),if(hc.f_baja < Now(),'En Cartera', 'Alta (con Baja planificada)'))) as estado_empleado," & vbCrLf &
            vbTab & "cc.centro_cotizacion," & vbCrLf &
            vbTab & "p.punt_media," & vbCrLf &
            vbTab & "p.punt_maxima," & vbCrLf &
            vbTab & "p.punt_minima," & vbCrLf &
            "    p.puntuacion," & vbCrLf &
            vbTab & "p.f_ult_puntuacion," & vbCrLf &
            vbTab & "p.puntuador," & vbCrLf &
            vbTab & "p.cuenta," & vbCrLf &
            vbTab & "p.asunto," & vbCrLf &
            vbTab & "aa.cod_triple_a, " & vbCrLf &
            vbTab & "aa.cod_causa_bajadefinitiva, " & vbCrLf &
            vbTab & "aa.e_levantar_bajadefinitiva," & vbCrLf &
            vbTab & "aa.f_incidencia, " & vbCrLf &
            vbTab & "aa.centro_trabajo, " & vbCrLf &
            vbTab & "aa.abierta_por," & vbCrLf &
            vbTab & "aa.cuenta_inc," & vbCrLf &
            vbTab & "rm.f_vencimiento as RM_vencimiento    " & vbCrLf &
            "FROM e" & vbCrLf &
            "LEFT JOIN tlf on tlf.cod_empleado=e.cod_empleado" & vbCrLf &
            "LEFT JOIN jr on jr.cod_empleado=e.cod_empleado" & vbCrLf &
            "LEFT JOIN p on p.cod_empleado=e.cod_empleado" & vbCrLf &
            "LEFT JOIN hc ON hc.cod_empleado = e.cod_empleado and hc.f_alta = (select max(h.f_alta) FROM historico_contratos as h where h.cod_empleado=e.cod_empleado)" & vbCrLf &
            "LEFT JOIN aa ON aa.cod_empleado = e.cod_empleado" & vbCrLf &
            "LEFT JOIN rm ON rm.id_empleado = e.cod_empleado and rm.f_vencimiento=(SELECT max(f_vencimiento) FROM empleados_uploads_RM WHERE id_empleado = e.cod_empleado)" & vbCrLf &
            "LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa=100" & vbCrLf &
            "WHERE e.cod_empleado = @cod_empleado LIMIT 1")
        ' The final LIMIT 1 gives dt at most one row. The caller's Rows.Count = 1 test therefore
        ' fails only when no empleados row matches @cod_empleado, which includes the case where it
        ' is NULL.
        Return dt
    End Function

    ''' <summary>
    ''' Rows feed dtg_procesos_seleccion. The dp join adds no selected column, so any extra rows it
    ''' produces for a listing are collapsed by DISTINCT. Two listings with the same process, shift,
    ''' category, start and end are collapsed in the same way.
    ''' </summary>
    Public Function datos_empleado_procesos(cod_empleado As String) As DataTable
        Dim consultas As New ConsultasCaptador(CStr(id_asunto_), _auth_id, CStr(id_cliente_))
        Dim dt As New DataTable
        ' Rows are sorted by process code. Within one process, the listing with the highest
        ' porcentaje_jornada comes first. Deleted listings are excluded by l.f_eliminar IS NULL.
        dt = consultas.consulta_datatable("SET @cod_empleado:=" & numero_sql(cod_empleado) & ";" & vbCrLf &
            "SELECT DISTINCT p.cod_proceso_seleccion, t.cod_turno, c.cod_categoria, l.inicio, l.fin " & vbCrLf &
            "FROM cptcn_listados AS l " & vbCrLf &
            "LEFT JOIN cptcn_proceso_seleccion AS p ON p.id_proceso_seleccion = l.id_proceso_seleccion " & vbCrLf &
            "LEFT JOIN cptcn_datos_caracteristicas_proceso_seleccion AS dp ON dp.id_proceso_seleccion = p.id_proceso_seleccion AND dp.f_eliminar IS NULL " & vbCrLf &
            "LEFT JOIN cptcn_turnos AS t ON t.id_turno = l.id_turno " & vbCrLf &
            "LEFT JOIN cptcn_categorias AS c ON c.id_categoria = l.id_categoria " & vbCrLf &
            "WHERE l.f_eliminar IS NULL AND l.cod_empleado = @cod_empleado " & vbCrLf &
            "ORDER BY" & vbCrLf &
            vbTab & "p.cod_proceso_seleccion," & vbCrLf &
            vbTab & "l.porcentaje_jornada DESC;")
        Return dt
    End Function

    ''' <summary>
    ''' Rows feed dtg_llamadas, one per non-deleted conversation of the employee: its creation time,
    ''' the detail value and the name of the employee stored in e_crear. The separator is a bare
    ''' comma, so the name reads apellidos,nombre with no space, unlike the ", " used for puntuador
    ''' in datos_empleado.
    ''' </summary>
    Public Function datos_empleado_llamadas(cod_empleado As String) As DataTable
        Dim consultas As New ConsultasCaptador(CStr(id_asunto_), _auth_id, CStr(id_cliente_))
        Dim dt As New DataTable
        ' detalle_llamada is the value of the active characteristic row whose id_caracteristica
        ' is 8, or NULL if there is none. GROUP BY id_conversacion collapses the joined
        ' characteristic rows to one row per conversation; MAX keeps the type 8 value whichever
        ' row comes first. CONCAT_WS skips NULL parts, so a caller with no nombre
        ' shows only apellidos, with no trailing comma.
        dt = consultas.consulta_datatable("SET @cod_empleado:=" & numero_sql(cod_empleado) & ";" & vbCrLf &
            "SELECT " & vbCrLf &
            "c.f_crear AS fecha_llamada," & vbCrLf &
            "MAX(IF( d.id_caracteristica = 8, d.valor, NULL )) AS detalle_llamada, " & vbCrLf &
            "CONCAT_WS(',', e.apellidos, e.nombre) as llamado_por, " & vbCrLf &
            "c.id_conversacion " & vbCrLf &
            "FROM cptcn_conversacion AS c" & vbCrLf &
            "LEFT JOIN cptcn_datos_caracteristicas_conversacion AS d ON d.id_conversacion = c.id_conversacion AND d.f_eliminar IS NULL " & vbCrLf &
            "LEFT JOIN empleados AS e ON e.cod_empleado = c.e_crear" & vbCrLf &
            "WHERE c.cod_empleado = @cod_empleado AND c.f_eliminar IS NULL GROUP BY c.id_conversacion;")
        Return dt
    End Function

    ''' <summary>
    ''' Re-parents the employees selected in formllamador under the structure node chosen through
    ''' the green buttons. An empty selection shows a message and changes nothing.
    ''' </summary>
    Private Sub bt_mover_empleado_Click(sender As Object, e As EventArgs) Handles bt_mover_empleado.Click
        Dim consultas As New ConsultasCaptador(CStr(id_asunto_), _auth_id, CStr(id_cliente_))
        Dim seleccion As New SeleccionPersonal(CStr(id_asunto_), _auth_id, CStr(id_cliente_), _permisos_cptcn)
        Dim formatos As New Formatos_dtg(_permisos, _auth_id)
        ' Gets one entry per chosen level, in ascending orden, and is read again for every
        ' employee in the final loop.
        Dim listados As New List(Of Hashtable)
        Dim empleados As New List(Of String)
        ' The returned strings are used as cptcn_nodo_estructura ids in three places: the parent
        ' check, the rows whose id_padre is changed, and the lookup of each row's listing.
        empleados = formatos.empleados_a_mover(formllamador)
        Dim ids_empleados As String = ""

        If empleados.Count = 0 Then
            MsgBox("No ha seleccionado empleados. Proceso cancelado", MsgBoxStyle.OkOnly)
        Else
            ' Builds a comma list such as "17, 23, 40" for the IN clause. This branch only runs
            ' with at least one id, so the string is at least two characters long and trimming the
            ' final ", " is always possible. A single id "17" gives "17".
            For Each id_seleccionado As String In empleados
                ids_empleados = ids_empleados & id_seleccionado & ", "
            Next
            ids_empleados = ids_empleados.Substring(0, ids_empleados.Length - 2)

            Dim continuar As Boolean = True
            Dim hijos As New List(Of String)
            ' If any selected id is the id_padre of another structure row, the move is refused, so
            ' no selected item may have children.
            hijos = consultas.consulta_lista_string_campo_definido("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.id_padre IN (" & ids_empleados & ");", "id_estructura")

            If hijos.Count > 0 Then
                continuar = False
                MsgBox("No se puede generar el cambio debido a que alguno de los item seleccionados es un nodo padre. Proceso cancelado", MsgBoxStyle.OkOnly)
            Else
                If continuar Then
                    ' Keyed by the configuration's orden, so the nodes are later walked in
                    ' ascending orden, from top level downwards. Two green groups with the same
                    ' orden make SortedList.Add throw ArgumentException.
                    Dim nodos As New SortedList

                    ' Each GroupBox inside gb_observaciones is one structure level, and its Tag is
                    ' the id_configurar_estructura looked up below.
                    For Each ctrl_grupo As Control In seleccion.ObtenerControles(Of GroupBox)(gb_observaciones)
                        Dim grupo As New GroupBox
                        grupo = CType(ctrl_grupo, GroupBox)
                        For Each ctrl_boton As Control In seleccion.ObtenerControles(Of Button)(grupo)
                            Dim boton As New Button
                            boton = CType(ctrl_boton, Button)
                            ' The value id_dato derives from the button text is what gets stored
                            ' as id_tabla for this level.
                            Dim id_boton As String = consultas.id_dato(boton.Text)
                            ' A button counts as chosen only while its BackColor is exactly
                            ' Color.PaleGreen.
                            If boton.BackColor = Color.PaleGreen Then
                                Dim dt_config As New DataTable
                                ' Rows(0) requires a cptcn_2_configurar_estructura row for the
                                ' group's Tag. With none, the indexer throws before the node is
                                ' recorded.
                                dt_config = consultas.consulta_datatable("SELECT * FROM cptcn_2_configurar_estructura WHERE id_configurar_estructura = " & grupo.Tag & " LIMIT 1;")
                                ' Five entries describe the level: the group's Tag, the chosen
                                ' record id, and, from the configuration row, the table, its id
                                ' column and the level's orden.
                                Dim datos_nodo As New Hashtable
                                datos_nodo.Add("tag", grupo.Tag)
                                datos_nodo.Add("id_tabla", id_boton)
                                datos_nodo.Add("tabla", dt_config.Rows(0)("tabla_configurar_estructura"))
                                datos_nodo.Add("campo_id", dt_config.Rows(0)("campo_id"))
                                datos_nodo.Add("orden", dt_config.Rows(0)("orden"))
                                nodos.Add(dt_config.Rows(0)("orden"), datos_nodo)
                            End If
                        Next
                    Next

                    ' The walk starts at the root of this selection process, the non-deleted
                    ' structure row with no parent.
                    Dim id_padre As String = consultas.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.f_eliminar IS NULL AND e.id_padre IS NULL " & vbCrLf &
                        "AND e.id_proceso_seleccion = " & CStr(id_proceso_seleccion), "id_estructura")
                    Dim id_tabla As String = ""
                    Dim tag_nodo As String = ""
                    Dim tabla As String = ""
                    Dim campo_id As String = ""

                    For i As Integer = 0 To nodos.Count - 1
                        Dim hash_nodo As New Hashtable
                        ' Each entry holds tag, id_tabla, tabla, campo_id and orden. Only the
                        ' first four are read back here.
                        hash_nodo = CType(nodos.GetByIndex(i), Hashtable)
                        ' Keys are compared as strings. The orden entry matches none of the
                        ' branches and is skipped.
                        For Each entrada As DictionaryEntry In hash_nodo
                            If entrada.Key = "id_tabla" Then
                                id_tabla = CStr(entrada.Value)
                            ElseIf entrada.Key = "tag" Then
                                tag_nodo = CStr(entrada.Value)
                            ElseIf entrada.Key = "tabla" Then
                                tabla = CStr(entrada.Value)
                            ElseIf entrada.Key = "campo_id" Then
                                campo_id = CStr(entrada.Value)
                            End If
                        Next

                        Dim hash_listado As New Hashtable
                        ' datos_listado receives the level's tag and record id. Its result must
                        ' carry a campo entry and an id_tabla entry, because both are read for
                        ' each employee below.
                        hash_listado = formatos.datos_listado(tag_nodo, id_tabla)
                        listados.Add(hash_listado)

                        ' Looks for an existing child of the current id_padre that matches this
                        ' level's tag, tabla and id_tabla. After each pass id_padre points one
                        ' level deeper, so once the loop ends it is the deepest chosen node.
                        Dim id_padre_anterior As String = id_padre
                        id_padre = consultas.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo WHERE e.f_eliminar IS NULL AND n.f_eliminar IS NULL " & vbCrLf &
                            "AND e.id_proceso_seleccion = " & CStr(id_proceso_seleccion) & " AND n.tag = " & tag_nodo & " AND n.tabla = '" & tabla & "' AND n.id_tabla = " & id_tabla & " AND e.id_padre = " & id_padre, "id_estructura")
                        ' An empty result means no matching node exists under the previous level.
                        ' A node is then inserted, along with a structure row under
                        ' id_padre_anterior, and the walk continues from the new row. With levels
                        ' of orden 1 and 2 and none existing, the first pass inserts level 1 under
                        ' the root and the second inserts level 2 under that new row. CInt needs
                        ' id_tabla and id_padre_anterior to be numeric text.
                        If id_padre = "" Then
                            Dim id_nodo As Integer = seleccion.insert_nodo(tabla, campo_id, CInt(id_tabla), tag_nodo)
                            Dim id_estructura As Integer = seleccion.insert_estructura(tabla, id_proceso_seleccion, id_nodo, CInt(id_padre_anterior))
                            id_padre = CStr(id_estructura)
                        End If
                    Next

                    ' Each selected employee's own structure row gets id_padre set to that deepest
                    ' node, with the current user and time recorded as creator.
                    For Each id_estructura_empleado As String In empleados
                        Dim dt_estructura As New DataTable
                        dt_estructura.Columns.Add("id_padre")
                        dt_estructura.Columns.Add("e_crear")
                        dt_estructura.Columns.Add("f_crear")
                        ' Now is the local date and time of the machine running the form.
                        dt_estructura.Rows.Add(id_padre, _auth_id, Now)
                        Dim resultado_estructura As String = CStr(consultas.update_insert_select_tabla(dt_estructura, "cptcn_nodo_estructura", "id_estructura", CInt(id_estructura_empleado)))

                        Dim id_listado As String = consultas.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_estructura = " & id_estructura_empleado, "id_listado")
                        ' An employee with no non-deleted listing gets only the new parent, and
                        ' the listing update below is skipped.
                        If id_listado = "" Then Continue For
                        Dim confirmado As String = consultas.consulta_string("SELECT confirmado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_listado = " & id_listado, "confirmado")
                        ' Only the exact value "Confirmado" is carried over. Any other value,
                        ' including an empty result, is stored as "".
                        If confirmado <> "Confirmado" Then confirmado = ""

                        ' These are reset for every employee, so any field whose campo matches no
                        ' chosen level is written as an empty string. With only turno and
                        ' categoria chosen, id_elemento_estructura_listado and id_subcapitulo are
                        ' written empty.
                        Dim id_elemento As String = ""
                        Dim id_subcapitulo As String = ""
                        Dim id_categoria As String = ""
                        Dim id_turno As String = ""
                        Dim campo As String = ""
                        Dim dt_listado As New DataTable

                        ' If two levels share the same campo, the later one in orden overwrites
                        ' the earlier value.
                        For Each listado As Hashtable In listados
                            campo = CStr(listado("campo"))
                            For Each entrada As DictionaryEntry In listado
                                If entrada.Key = "id_tabla" Then
                                    If campo = "id_elemento_estructura_listado" Then
                                        id_elemento = CStr(entrada.Value)
                                    ElseIf campo = "id_subcapitulo" Then
                                        id_subcapitulo = CStr(entrada.Value)
                                    ElseIf campo = "id_categoria" Then
                                        id_categoria = CStr(entrada.Value)
                                    ElseIf campo = "id_turno" Then
                                        id_turno = CStr(entrada.Value)
                                    End If
                                End If
                            Next
                        Next

                        dt_listado.Columns.Add("id_elemento_estructura_listado")
                        dt_listado.Columns.Add("id_subcapitulo")
                        dt_listado.Columns.Add("id_categoria")
                        dt_listado.Columns.Add("id_turno")
                        dt_listado.Columns.Add("reserva")
                        dt_listado.Columns.Add("baja")
                        dt_listado.Columns.Add("confirmado")
                        dt_listado.Columns.Add("e_crear")
                        dt_listado.Columns.Add("f_crear")
                        ' reserva and baja are written as "0" for every moved employee with a
                        ' listing, and confirmado carries only the value prepared above.
                        dt_listado.Rows.Add(id_elemento, id_subcapitulo, id_categoria, id_turno, "0", "0", confirmado, _auth_id, Now)
                        ' The existing listing row is picked by id_listado, and CInt needs it to
                        ' be numeric text.
                        id_listado = CStr(consultas.update_insert_select_tabla(dt_listado, "cptcn_listados", "id_listado", CInt(id_listado)))
                    Next

                    ' Puts every button back to SystemColors.Control, so no green choice remains
                    ' for the next move.
                    For Each ctrl_grupo As Control In seleccion.ObtenerControles(Of GroupBox)(gb_observaciones)
                        Dim grupo As New GroupBox
                        grupo = CType(ctrl_grupo, GroupBox)
                        For Each ctrl_boton As Control In seleccion.ObtenerControles(Of Button)(grupo)
                            Dim boton As New Button
                            boton = CType(ctrl_boton, Button)
                            boton.BackColor = SystemColors.Control
                        Next
                    Next
                    ' The cast requires formllamador to be a SeleccionPersonal, otherwise it
                    ' throws InvalidCastException. CrearNodoPadre runs only after all rows are
                    ' written and the buttons reset.
                    CType(formllamador, SeleccionPersonal).CrearNodoPadre()
                End If
            End If
        End If
    End Sub
End Class
