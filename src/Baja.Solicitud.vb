' Manages baja requests on this form, meaning rows of cptcn_altasbajas_solicitud with tipo 'B'. It
' creates a request with its first state and revision, lists the user's or all requests, reloads a
' chosen request into the header fields, and adds employees to it. Data comes from
' ConsultasCaptador queries as DataTables, which are bound to dtg_solicitudes and dtg_empleados
' through BindingSources. tb_codigo.Tag holds the current request id, and tb_estado.Tag holds its
' state id, which tb_estado_TextChanged reads to enable buttons. list_cc holds copy-to email codes
' that pintar_concopia draws. A request must be created or recovered before employees are added,
' because bt_añadir_empleado_Click parses tb_codigo.Tag.
Imports MySqlConnector

Partial Public Class Baja
    Inherits System.Windows.Forms.Form

#Region "solicitud_de_baja"
    ''' <summary>
    ''' After the user confirms, this writes three linked records in order: the request, then its
    ''' state row using the request's new id, then a revision. It then resets the header fields and
    ''' rebinds both grids. An empty centro de cotización cancels the whole process before anything
    ''' is written.
    ''' </summary>
    Private Sub bt_nueva_solicitud_Click(sender As Object, e As EventArgs) Handles bt_nueva_solicitud.Click
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        If MsgBox("Va a crear una nueva solicitud de Baja, ¿Desea continuar?", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
            Exit Sub
        End If
        ' Holds the creator's delegation id, which goes into the id_delegacion column. _auth_id
        ' itself is stored as e_crear.
        Dim e_crear As String = delegacion_empleado(_auth_id, "id_delegacion")
        Dim id_estado As Integer = 1 '1 =SIN DOCUMENTACIÓN
        Dim id_solicitud_alta, id_solicitud_alta_estado, id_revision As Integer
        Dim id_centro_cotizacion As String = ""
        ' The IIf returns the text box value unchanged, including when it is empty. The empty case
        ' is what the If below rejects.
        id_centro_cotizacion = IIf(tb_id_centro_cotizacion.Text = "", "", tb_id_centro_cotizacion.Text)
        If id_centro_cotizacion <> "" Then
            Dim solicitud As New DataTable
            solicitud.Columns.Add("id_delegacion")
            solicitud.Columns.Add("id_centro_cotizacion")
            solicitud.Columns.Add("tipo")
            solicitud.Columns.Add("e_crear")
            solicitud.Columns.Add("f_crear")
            ' Values follow the column order added above. The "B" tipo is what
            ' actualizar_solicitud_baja filters on, so a request with any other tipo would not
            ' appear in the list.
            solicitud.Rows.Add(e_crear, id_centro_cotizacion, "B", _auth_id, Now)
            ' insert_tabla returns the id of the new row, and the state and revision rows below
            ' need that id as their foreign key.
            id_solicitud_alta = consultas.insert_tabla(solicitud, "cptcn_altasbajas_solicitud") 'creamos la solicitud, volvemos el id de insercion

            Dim solicitud_estados As New DataTable
            solicitud_estados.Columns.Add("id_solicitud_altabaja")
            solicitud_estados.Columns.Add("id_tipodeestado")
            solicitud_estados.Columns.Add("e_crear")
            solicitud_estados.Columns.Add("f_crear")
            solicitud_estados.Rows.Add(id_solicitud_alta, id_estado, _auth_id, Now)
            ' The listing and recovery queries join states on f_eliminar IS NULL. Without this row
            ' the new request would show no estado.
            id_solicitud_alta_estado = consultas.insert_tabla(solicitud_estados, "cptcn_altasbajas_solicitud_estados") 'creamos la solicitud en el estado 1, volvemos el id de insercion

            ' Recovery later reads MAX(revision) for the request, so this gives the new request
            ' its first revision number.
            id_revision = crear_revision(id_solicitud_alta)
            logUI.Ok("Se ha creado la solicitud de baja correctamente")
            ' A new request starts with no copy-to addresses, so the list from any previously
            ' loaded request is cleared and the display is redrawn.
            list_cc.Clear()
            pintar_concopia()
            ' Shows the creator as "APELLIDOS, NOMBRE" in upper case.
            tb_empleado.Text = consultas.consulta_string("SELECT " _
                                                    & " UPPER(CONCAT(apellidos, ', ', nombre)) AS nombre_completo" _
                                                    & " FROM" _
                                                    & " empleados" _
                                                    & " WHERE" _
                                                    & " cod_empleado = " & CInt(_auth_id), "nombre_completo")
            tb_delegacion.Text = delegacion_empleado(_auth_id, "delegacion")
            ' The Tag must be set before the Text, because tb_estado_TextChanged reads the Tag
            ' when the Text changes. State 1 then enables solicitar_baja and the employee buttons.
            tb_estado.Tag = id_estado
            tb_estado.Text = consultas.texto_estado(id_estado)
            ' bt_añadir_empleado_Click parses this Tag as the request id, so it must hold the id
            ' returned by the insert.
            tb_codigo.Tag = id_solicitud_alta
            dtp_solicitud.Value = Now


            ' The request list is refreshed to include the new row. The employee grid is bound to
            ' the new request, which has no employee rows yet.
            Dim dts As New BindingSource
            dts.DataSource = actualizar_solicitud_baja(_auth_id)
            dtg_solicitudes.DataSource = dts

            Dim datas As New BindingSource
            datas.DataSource = actualizar_empleados_baja(id_solicitud_alta)
            dtg_empleados.DataSource = datas
            tb_buscar_empleado.Focus()
        Else
            logUI.Aviso("No ha introducido centro de cotizacion. Proceso cancelado")
        End If
    End Sub
    ''' <summary>
    ''' Reloads _permisos_cptcn on every call. Users without the "Gestor Central" profile only see
    ''' requests they created, while that profile sees all baja requests. The code column pads the
    ''' id to five digits and appends the current year, so id 42 becomes "00042-" plus the year.
    ''' recuperar_solicitud splits on '-' to get 42 back. Rows are ordered by state id, then newest
    ''' first, and capped at 500.
    ''' </summary>
    Function actualizar_solicitud_baja(cod_empleado As Integer) As DataTable
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dt As New DataTable
        Dim sql_comercial As String = ""
        Dim perfil As String = "Gestor Central"
        Dim paneles As New Panel_Inicio
        _permisos_cptcn = paneles.recuperar_permisos_cptcn(_auth_id)
        If _permisos_cptcn.Contains(perfil) = False Then 'filtramos las solicitudes por codigo de empleado
            sql_comercial = " AND s.e_crear = " & cod_empleado
        Else
            sql_comercial = " "
        End If
        dt = consultas.consulta_datatable("SELECT DISTINCT concat(LPAD(s.id_solicitud_altabaja, 5, '0') , '-', year(now())) as codigo, s.f_crear as fecha, t.cod_tipodeestado as `estado`, cc.centro_cotizacion, 
s.id_solicitud_altabaja as id FROM cptcn_altasbajas_solicitud as s 
LEFT JOIN cptcn_altasbajas_solicitud_estados as e on e.id_solicitud_altabaja=s.id_solicitud_altabaja and e.f_eliminar IS NULL
LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=s.id_centro_cotizacion 
LEFT JOIN cptcn_altasbajas_tiposdeestados as t on t.id_tipodeestado=e.id_tipodeestado WHERE s.f_eliminar IS NULL AND s.tipo = 'B' " & sql_comercial & " ORDER BY e.id_tipodeestado ASC, fecha DESC LIMIT 500")
        Return dt
    End Function
#End Region

#Region "datos_empleado"

    ''' <summary>
    ''' Returns one row per NIF for employees of a request. The request id is set once as a session
    ''' variable, and both the main query and the document subquery use it. For name, NIF, NAF and
    ''' birth date, the request's own values win, and the empleados table only fills in nulls.
    ''' Contract type comes from the employee's latest historico_contratos row. The end date is that
    ''' contract's f_baja, or else f_fin_contrato from the latest desglose_ficheros_excel row, and
    ''' MAX keeps the largest one per NIF.
    ''' </summary>
    Function actualizar_empleados_baja(id_solicitud_altabaja As Integer) As DataTable
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dt As New DataTable
        ' One fragment is spliced into the per-employee column list. The other is spliced into the
        ' grouped subquery b, which is joined by employee id.
        Dim sql_select_documentos_visibles As String = consultas.select_documentos_visibles_altas_bajas("B", 33) 'tipo estado BAJA tramitada=33
        Dim sql_concat_documentos As String = consultas.group_concat_documentos_visibles_altas_bajas("B", 33) 'tipo estado BAJA tramitada=33
        ' Categoria is split at 'ª'. For "1ª OFICIAL (X)", categoria is "1ª". Oficio is the
        ' trimmed substring after 'ª' whose length is the position of " (" minus the position of
        ' 'ª', which gives "OFICIAL". Values without 'ª' are used whole for both columns. In
        ' subquery b, each uploaded file gets the estado 'adjunto' if it has an active attachment,
        ' 'subido' if it is only uploaded, and 'error' otherwise.
        dt = consultas.consulta_datatable("SET @id_solicitud_altabaja:=" & id_solicitud_altabaja & ";
SELECT a.id_dato_solicitud_altabaja,
a.id,
a.Rev,
a.cod_empleado,
a.nombre,
a.f_alta_baja,
a.categoria,
a.oficio,
a.causa_de_baja,
a.observaciones,
a.tipo_contrato,
MAX(a.f_fin_contrato) as f_fin_contrato,
a.id_puesto,
a.nif,
a.naf,
a.f_nacimiento,
a.Anulado
FROM (SELECT DISTINCT d.id_dato_solicitud_altabaja, d.id_solicitud_altabaja as id, r.revision as Rev, LPAD(d.cod_empleado, 6, '0') as cod_empleado, if(ISNULL(d.nombre), UPPER(CONCAT(e.apellidos,', ', e.nombre)), d.nombre) as nombre, d.f_alta_baja, 
UPPER(IF(d.categoria LIKE '%ª%', TRIM(SUBSTR(d.categoria, 1, INSTR(d.categoria,'ª'))), d.categoria)) as categoria, 
UPPER(IF(d.categoria LIKE '%ª%', TRIM(SUBSTR(d.categoria, INSTR(d.categoria,'ª') + 1, INSTR(d.categoria,' (') - INSTR(d.categoria,'ª') )), d.categoria)) as oficio, 
CONCAT('(', c.id_causa_baja_contrato,') ', c.cod_causa_baja_contrato) as causa_de_baja, 
d.observaciones, hc.id_contrato as tipo_contrato" & sql_select_documentos_visibles & ", IF(ISNULL(hc.f_baja), f.f_fin_contrato, hc.f_baja) as f_fin_contrato,
x.id_puesto, if(ISNULL(d.nif), e.dni_sf, d.nif) as nif, if(ISNULL(d.naf), e.num_seg_soc, d.naf) as naf, if(ISNULL(d.f_nacimiento), e.f_nacimiento, d.f_nacimiento) as f_nacimiento, IF( ISNULL(d.f_anular), '', 'Anulado') as Anulado
FROM cptcn_altasbajas_solicitud_datos as d 
LEFT JOIN cptcn_altasbajas_solicitud_revisiones as r on r.id_revision_solicitud_altabaja=d.id_revision_solicitud_altabaja
LEFT JOIN empleados as e on e.cod_empleado=d.cod_empleado
LEFT JOIN cptcn_altasbajas_causas_baja_contrato as c on c.id_causa_baja_contrato=d.id_causa_baja_contrato
LEFT JOIN historico_contratos as hc on hc.cod_empleado=d.cod_empleado AND hc.f_alta_contrato = (SELECT max(f_alta_contrato) as f_alta_contrato FROM historico_contratos WHERE cod_empleado=d.cod_empleado)
LEFT JOIN excel_empleados_categoria_superior as x on x.id_empleado=d.cod_empleado
LEFT JOIN desglose_ficheros_excel as f on f.cod_empleado=d.cod_empleado AND f.f_alta=(SELECT max(f_alta) as f_alta FROM desglose_ficheros_excel WHERE cod_empleado=d.cod_empleado)

LEFT JOIN (SELECT
a.id_empleado" & sql_concat_documentos & " 
FROM
(SELECT 
IF(ISNULL(e.cod_empleado), s.nif, e.dni_sf) as id_empleado,
u.id_tipo_fichero,
IF( ISNULL( d.id_documento_adjunto ), IF ( ISNULL( u.id_upload_documento_altabaja ), 'error', 'subido' ), 'adjunto' ) AS estado 
FROM cptcn_altasbajas_solicitud_datos AS s 
LEFT JOIN documentos_altasbajas_uploads AS u ON u.id_dato_solicitud_altabaja=s.id_dato_solicitud_altabaja
LEFT JOIN cptcn_altasbajas_solicitud_documentos_adjuntos AS d ON d.id_upload_documento_altabaja=u.id_upload_documento_altabaja AND d.f_eliminar IS NULL 
LEFT JOIN empleados as e on e.cod_empleado=s.cod_empleado
WHERE s.f_eliminar IS NULL AND s.id_solicitud_altabaja =@id_solicitud_altabaja) as a GROUP BY a.id_empleado) as b on b.id_empleado=if(ISNULL(d.nif), e.dni_sf, d.nif)

WHERE d.f_eliminar IS NULL AND d.id_solicitud_altabaja = @id_solicitud_altabaja
ORDER BY d.cod_empleado DESC, d.f_alta_baja ASC) as a GROUP BY a.nif")
        Return dt
    End Function

    ''' <summary>
    ''' Mode 1 colors rows and opens a request on double-click. Mode 2 colors rows and applies the
    ''' employee-grid formatting from ConsultasCaptador. Mode 3 adds nothing. Each call attaches the
    ''' handlers again, so calling it twice for one grid makes every handler run twice.
    ''' </summary>
    Public Sub formato_dtg(id_ As Integer, dtg As DataGridView)

        'MODO 1: Es la grilla de Solicitud. Muestra las solicitudes realizadas por el usuario en el listado de solicitudes a fecha de hoy.
        'MODO 2: Es la grilla de documentos de los trabajadores. Muestra los distintos trabajadores que se han añadido. La plantilla de documentos requeridos cambian según el tipo de trabajador
        'MODO 3: Es la grilla de notas. 
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Select Case id_
            Case 1
                ' Color is reapplied on every DataBindingComplete, so rows keep their colors after
                ' each rebinding of the DataSource.
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_solo_alternar_color_filas
                AddHandler dtg.CellDoubleClick, AddressOf recuperar_solicitud
            Case 2
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_solo_alternar_color_filas
                AddHandler dtg.DataBindingComplete, AddressOf consultas.formato_dtg_empleados_alta
            Case 3

        End Select
    End Sub

    ''' <summary>
    ''' Rows alternate by the last digit of their index: index 12 ends in 2 and gets LightGray,
    ''' while index 7 gets WhiteSmoke. When an estado column exists, "Tramitada" turns the row
    ''' PaleGreen and any estado containing "Anula" turns it PaleGoldenrod. Any exception is
    ''' swallowed, which stops coloring the remaining rows without any message.
    ''' </summary>
    Public Sub dgv_DataBindingComplete_solo_alternar_color_filas(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)

        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            For Each row As DataGridViewRow In sender.Rows
                If "0,2,4,6,8".Contains(row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
                If sender.Columns.Contains("estado") Then
                    If row.Cells("estado").Value = "Tramitada" Then
                        row.DefaultCellStyle.BackColor = Color.PaleGreen
                    ElseIf row.Cells("estado").Value.ToString.Contains("Anula") Then
                        row.DefaultCellStyle.BackColor = Color.PaleGoldenrod
                    End If
                End If


            Next


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs on double-click in the request grid, and clicks on the header row (index -1) are
    ''' ignored. The new and delete buttons stay disabled while the request loads and are re-enabled
    ''' at the end. The id comes from the text before '-' in the code cell: "00042-…" gives 42.
    ''' </summary>
    Public Sub recuperar_solicitud(sender As DataGridView, e As DataGridViewCellEventArgs)
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dgv As New DataGridView
        dgv = sender
        bt_nueva_solicitud.Enabled = False
        bt_eliminar_solicitud.Enabled = False
        Dim codigo As String = dgv.Rows(e.RowIndex).Cells("codigo").Value
        Dim id_solicitud As Integer = Integer.Parse(codigo.Split("-")(0))
        Dim dt As New DataTable
        ' The query is limited to one row, and that row carries the highest active revision. The
        ' loop below therefore runs at most once. If no row comes back, the header fields get
        ' default values.
        dt = consultas.consulta_datatable("SELECT DISTINCT concat(LPAD(s.id_solicitud_altabaja, 5, '0') , '-', year(s.f_crear)) as codigo, s.f_crear as fecha, e.id_tipodeestado, t.cod_tipodeestado as estado, 
cc.centro_cotizacion, s.id_centro_cotizacion,  UPPER(CONCAT(p.apellidos, ', ', p.nombre)) AS nombre_completo, s.e_crear, MAX(r.revision) as revision FROM cptcn_altasbajas_solicitud as s 
LEFT JOIN cptcn_altasbajas_solicitud_estados as e on e.id_solicitud_altabaja=s.id_solicitud_altabaja and e.f_eliminar IS NULL
LEFT JOIN cptcn_altasbajas_solicitud_revisiones as r on r.id_solicitud_altabaja=s.id_solicitud_altabaja and r.f_eliminar IS NULL
LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=s.id_centro_cotizacion 
LEFT JOIN empleados as p on p.cod_empleado=s.e_crear 
LEFT JOIN cptcn_altasbajas_tiposdeestados as t on t.id_tipodeestado=e.id_tipodeestado WHERE s.f_eliminar IS NULL AND s.id_solicitud_altabaja = " & id_solicitud & " LIMIT 1")

        Dim e_crear As Integer
        Dim nombre As String = ""
        Dim delegacion As String = ""
        Dim estado As String = ""
        Dim id_estado As Integer
        Dim f_solicitud As String = dgv.Rows(e.RowIndex).Cells("fecha").Value
        Dim nombre_centro As String = ""
        Dim id_centro As Integer
        For Each dato In dt.Rows
            nombre = dato("nombre_completo")
            e_crear = dato("e_crear")
            estado = dato("estado")
            f_solicitud = dato("fecha")
            id_estado = dato("id_tipodeestado")
            nombre_centro = dato("centro_cotizacion")
            id_centro = dato("id_centro_cotizacion")
            ' Appends the revision to the displayed code, for example "00042-… Rev 3".
            codigo = codigo & " Rev " & dato("revision")
        Next
        delegacion = delegacion_empleado(e_crear, "delegacion")
        tb_empleado.Text = nombre
        tb_delegacion.Text = delegacion
        tb_codigo.Text = codigo
        tb_codigo.Tag = id_solicitud
        ' The Tag is set before the Text so that tb_estado_TextChanged enables the buttons for
        ' this request's state.
        tb_estado.Tag = id_estado
        tb_estado.Text = estado
        dtp_solicitud.Value = f_solicitud
        tb_centro_cotizacion.Text = nombre_centro 'sacamos la cadena con el valor tras recuperar información, para evitar cambios al buscar
        ' Selects the list entry whose text is exactly "(id) name". Focusing the list and sending
        ' Enter then runs whatever the list box does on Enter for that entry.
        lbx_centro_cotizacion.SelectedIndex = lbx_centro_cotizacion.FindStringExact("(" & id_centro & ") " & nombre_centro)
        lbx_centro_cotizacion.Focus
        SendKeys.SendWait("{ENTER}")

        ' Rebinding the request grid fires its DataBindingComplete coloring. The blue highlight
        ' below is applied afterwards so that the coloring does not overwrite it.
        Dim dts As New BindingSource
        dts.DataSource = actualizar_solicitud_baja(_auth_id)
        dtg_solicitudes.DataSource = dts

        Dim datas As New BindingSource
        datas.DataSource = actualizar_empleados_baja(id_solicitud)
        dtg_empleados.DataSource = datas
        tb_buscar_empleado.Focus()

        ' Clears the employee entry fields so that data typed for another request is not added to
        ' this one.
        limpiar_datos_empleados()

        ' Highlights the row at the clicked index in dtg_solicitudes with white text on blue.
        For Each row In dgv.Rows
            If dgv.Rows.IndexOf(row) = e.RowIndex Then
                dtg_solicitudes.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.Blue
                dtg_solicitudes.Rows(e.RowIndex).DefaultCellStyle.ForeColor = Color.White
            End If
        Next
        bt_nueva_solicitud.Enabled = True
        bt_eliminar_solicitud.Enabled = True
        ' Replaces the copy-to list with the active email codes saved for this request, then
        ' redraws it.
        list_cc.Clear()
        Dim dt_concopia As New DataTable
        dt_concopia = consultas.consulta_datatable("SELECT cod_email_concopia FROM cptcn_altasbajas_email_concopia WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud)
        For Each row In dt_concopia.Rows
            list_cc.Add(row("cod_email_concopia"))
        Next
        Dim concopia As Integer = pintar_concopia()
    End Sub

    ''' <summary>
    ''' Sets the action buttons from the state id in the Tag, not from the displayed text. A missing
    ''' Tag converts to 0. States without a Case, such as 2 or 4, leave the buttons as they were.
    ''' Permissions are reloaded on every change because the "Gestor Central" checks below depend on
    ''' them.
    ''' </summary>
    Private Sub tb_estado_TextChanged(sender As Object, e As EventArgs) Handles tb_estado.TextChanged
        Dim tb As New TextBox
        tb = sender

        Dim perfil As String = "Gestor Central"
        Dim paneles As New Panel_Inicio
        _permisos_cptcn = paneles.recuperar_permisos_cptcn(_auth_id)

        Select Case CInt(tb.Tag)
            Case 0 'documentación sin revisar, sin estado 
                bt_solicitar_baja.Enabled = False
                bt_enviar_gestoria.Enabled = False
                bt_solicitud_tramitada.Enabled = False
                bt_añadir_empleado.Enabled = False
                bt_eliminar_empleado.Enabled = False
                bt_actualizar_empleado.Enabled = False
                bt_anular_baja.Enabled = False
            ' Only state 1 lets the user send the request and add, remove or update employees.
            Case 1
                bt_solicitar_baja.Enabled = True
                bt_enviar_gestoria.Enabled = False
                bt_solicitud_tramitada.Enabled = False
                bt_añadir_empleado.Enabled = True
                bt_eliminar_empleado.Enabled = True
                bt_actualizar_empleado.Enabled = True
                bt_anular_baja.Enabled = False
            Case 3 'estado solicitud de baja enviada. Empleado de gestorías central puede modificar la solicitud
                bt_solicitar_baja.Enabled = False
                bt_enviar_gestoria.Enabled = False
                bt_solicitud_tramitada.Enabled = False
                bt_añadir_empleado.Enabled = False
                bt_eliminar_empleado.Enabled = False
                bt_actualizar_empleado.Enabled = False
                bt_anular_baja.Enabled = False
                ' Only "Gestor Central" users may send to the gestoría and edit employees in this
                ' state.
                If _permisos_cptcn.Contains(perfil) Then
                    bt_enviar_gestoria.Enabled = True
                    bt_añadir_empleado.Enabled = True
                    bt_eliminar_empleado.Enabled = True
                    bt_actualizar_empleado.Enabled = True
                End If
            Case 5 ' solicitud tramitada
                bt_solicitar_baja.Enabled = False
                bt_enviar_gestoria.Enabled = False
                bt_solicitud_tramitada.Enabled = False
                bt_añadir_empleado.Enabled = False
                bt_eliminar_empleado.Enabled = False
                bt_actualizar_empleado.Enabled = False
                bt_anular_baja.Enabled = False
                ' Only "Gestor Central" users get the tramitada button in this state.
                If _permisos_cptcn.Contains(perfil) Then
                    bt_solicitud_tramitada.Enabled = True
                End If
            ' States 6 to 9 all disable everything except the anular button.
            Case 6 'baja anulada
                bt_solicitar_baja.Enabled = False
                bt_enviar_gestoria.Enabled = False
                bt_solicitud_tramitada.Enabled = False
                bt_añadir_empleado.Enabled = False
                bt_eliminar_empleado.Enabled = False
                bt_actualizar_empleado.Enabled = False
                bt_anular_baja.Enabled = True
            Case 7 'en revisión 
                bt_solicitar_baja.Enabled = False
                bt_enviar_gestoria.Enabled = False
                bt_solicitud_tramitada.Enabled = False
                bt_añadir_empleado.Enabled = False
                bt_eliminar_empleado.Enabled = False
                bt_actualizar_empleado.Enabled = False
                bt_anular_baja.Enabled = True
            Case 8 ' ERES 
                bt_solicitar_baja.Enabled = False
                bt_enviar_gestoria.Enabled = False
                bt_solicitud_tramitada.Enabled = False
                bt_añadir_empleado.Enabled = False
                bt_eliminar_empleado.Enabled = False
                bt_actualizar_empleado.Enabled = False
                bt_anular_baja.Enabled = True
            Case 9 'error 
                bt_solicitar_baja.Enabled = False
                bt_enviar_gestoria.Enabled = False
                bt_solicitud_tramitada.Enabled = False
                bt_añadir_empleado.Enabled = False
                bt_eliminar_empleado.Enabled = False
                bt_actualizar_empleado.Enabled = False
                bt_anular_baja.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Validates in this order before inserting: the request state must allow changes, the employee
    ''' data must be valid, the employee must not already be in the list, the baja data must be
    ''' valid, and the employee's centro de cotización must match the request's. The first failing
    ''' check shows a warning and stops.
    ''' </summary>
    Private Sub bt_añadir_empleado_Click(sender As Object, e As EventArgs) Handles bt_añadir_empleado.Click
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' Needs a created or recovered request. Integer.Parse fails if tb_codigo.Tag is empty.
        Dim id_solicitud_alta As Integer = Integer.Parse(tb_codigo.Tag)
        Dim _modificable As Boolean = consultas.modificar_altas_bajas(id_solicitud_alta, _permisos_cptcn)

        If _modificable = False Then
            logUI.Aviso("El estado de la solicitud no permite su modificación. Proceso cancelado")
            Exit Sub

        End If
        Dim _datos_correctos As Boolean = datos_empleado_correctos()
        Dim _datos_baja_correctos As Boolean = datos_baja_empleado()
        Dim cod_empleado As Integer = -1
        Dim nif As String = ""
        Dim naf As String = ""
        If tb_codigo_empleado.Text.Length <> 0 Then 'si busco por codigo_empleado
            ' Leading zeros are dropped, so "000123" gives 123. A non-numeric code makes TryParse
            ' set 0. When the code box is empty, the employee is identified by NIF and NAF, and
            ' cod_empleado stays -1.
            Integer.TryParse(tb_codigo_empleado.Text.TrimStart("0"c), cod_empleado)
        Else
            nif = tb_nif.Text
            naf = tb_naf.Text
        End If
        Dim _empleado_en_listado_baja As Boolean = empleado_en_listado_baja(cod_empleado, nif, naf)
        If _datos_correctos = False Then
            logUI.Aviso("Los datos del empleado no son correctos. Por favor revisalos. Proceso cancelado")
            Exit Sub
        End If
        If _empleado_en_listado_baja = True Then
            logUI.Aviso("El empleado introducido ya se encuentra en el listado. Proceso cancelado")
            Exit Sub
        End If
        If _datos_baja_correctos = False Then
            logUI.Aviso("Los datos del empleado relativos a la baja no son correctos. Por favor revisalos. Proceso cancelado")
            Exit Sub
        End If
        Dim sql_cc_solicitud As String = consultas.consulta_string("SELECT DISTINCT s.id_centro_cotizacion FROM cptcn_altasbajas_solicitud as s 
 WHERE s.f_eliminar IS NULL AND s.id_solicitud_altabaja = " & id_solicitud_alta & " LIMIT 1", "id_centro_cotizacion")

        ' The request's centro comes from the stored request, not from the form, so editing the
        ' centro text box cannot change this check.
        Dim centro_cotizacion_solicitud As Integer = Integer.Parse(sql_cc_solicitud)
        ' The employee's centro is taken from the contract with the latest f_alta in
        ' historico_contratos.
        sql_cc_solicitud = consultas.consulta_string("SET @cod_empleado:= " & cod_empleado & ";
SELECT cc.id_centro_cotizacion as centro_cotizacion_empleado FROM empleados as e 
LEFT JOIN historico_contratos as hc on hc.cod_empleado=e.cod_empleado AND hc.f_alta=(SELECT max(f_alta) FROM historico_contratos WHERE cod_empleado=@cod_empleado) 
LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion
LEFT JOIN desglose_ficheros_excel as f on f.cod_empleado=e.cod_empleado AND f.f_alta=(SELECT max(f_alta) FROM desglose_ficheros_excel WHERE cod_empleado=@cod_empleado)
WHERE e.cod_empleado = @cod_empleado LIMIT 1", "centro_cotizacion_empleado")

        Dim centro_cotizacion_empleado As Integer
        ' When the lookup returns nothing numeric, TryParse leaves 0, and the comparison below is
        ' made against 0.
        Integer.TryParse(sql_cc_solicitud, centro_cotizacion_empleado)
        If centro_cotizacion_solicitud <> centro_cotizacion_empleado Then
            logUI.Aviso("El Empleado no pertenece a la cuenta de cotizacion de la solicitud. Proceso cancelado")
            Exit Sub
        End If

        Dim id_solicitud_insert As Integer = -1
        Dim dt As New DataTable
        ' The employee row is built by datos_baja from the form fields and inserted as is.
        dt = datos_baja()
        id_solicitud_insert = consultas.insert_tabla(dt, "cptcn_altasbajas_solicitud_datos")
        ' An insert id of 0 ends the process with no message of its own.
        If id_solicitud_insert = 0 Then
            Exit Sub
        Else
            logUI.Ok("Se ha añadido un empleado a la solicitud de baja")
            Dim datas As New BindingSource
            ' Rebinds the employee grid so the new row appears, then clears the entry fields ready
            ' for the next employee.
            datas.DataSource = actualizar_empleados_baja(id_solicitud_alta)
            dtg_empleados.DataSource = datas
            limpiar_datos_empleados()

        End If
    End Sub

#End Region

End Class
