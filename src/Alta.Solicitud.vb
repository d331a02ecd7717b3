' Implements the request side of the Alta form: it wires grid events, loads a chosen request into
' the form's controls, enables buttons according to the request's state, and adds an employee line
' to the loaded request. A double-click on the requests grid runs recuperar_solicitud. That method
' stores the request id in tb_codigo.Tag and the state id in tb_estado.Tag before setting
' tb_estado.Text, so tb_estado_TextChanged can read the new state and set the buttons.
' bt_añadir_empleado_Click later reads tb_codigo.Tag to know which request it is adding to. Each
' method builds its own ConsultasCaptador from id_asunto_, _auth_id and id_cliente_ for database
' work.
Imports System.Data.SqlClient
Imports MySqlConnector
Imports System.DirectoryServices.ActiveDirectory
Imports System.Linq.Expressions
Imports System.Data

Partial Public Class Alta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Id 1 is used for the requests grid: it gets row colouring and the double-click handler that
    ''' loads a request. Id 2 is used for the employees grid: it gets row colouring plus four
    ''' formatting handlers from a ConsultasCaptador made here, and those handlers keep that
    ''' instance alive. Any other id attaches nothing. Handlers add up, so calling this twice on one
    ''' grid makes each handler run twice per binding.
    ''' </summary>
    Public Sub formato_dtg(ByVal id_ As Integer, ByVal dtg As DataGridView)
        Dim consultasB As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Select Case id_
            Case 1
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_solo_alternar_color_filas
                AddHandler dtg.CellDoubleClick, AddressOf recuperar_solicitud
            Case 2
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_solo_alternar_color_filas
                AddHandler dtg.DataBindingComplete, AddressOf consultasB.formato_dtg_empleados_alta
                AddHandler dtg.DataBindingComplete, AddressOf consultasB.dtg_empleados_ajustar_contenido
                AddHandler dtg.DataBindingComplete, AddressOf consultasB.dgv_DataBindingComplete_ocultar_id
                AddHandler dtg.DataBindingComplete, AddressOf consultasB.dgv_DataBindingComplete_ocultar_codigo_empleado
        End Select
    End Sub
    ''' <summary>
    ''' Runs after every rebind of a grid that uses it, so colours are recomputed from scratch each
    ''' time. Any exception ends the loop without notice, and rows not yet reached keep their
    ''' earlier style.
    ''' </summary>
    Public Sub dgv_DataBindingComplete_solo_alternar_color_filas(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised 'Para que se vean las líneas del Grid
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            For Each row As DataGridViewRow In sender.Rows
                ' Checks whether the last digit of the row index is even. Index 12 ends in "2" and
                ' gets LightGray, while 13 ends in "3" and gets WhiteSmoke. The commas in the
                ' string can never match a digit.
                If "0,2,4,6,8".Contains(row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If

                ' The state colour overrides the alternating colour. Only an exact "Tramitada"
                ' turns green, any state text containing "Anula" turns goldenrod, and every other
                ' state keeps its stripe.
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
    ''' Loads the double-clicked request into the header controls. It then rebinds both grids,
    ''' highlights the clicked row and reloads the request's CC email list.
    ''' </summary>
    Public Sub recuperar_solicitud(sender As DataGridView, e As DataGridViewCellEventArgs)
        Dim consultasB As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim empleado_sol As New Empleado(id_asunto_, _auth_id, todos_datos)
        Dim dgv As New DataGridView
        dgv = sender
        ' Header clicks give a RowIndex of -1. This check comes before the buttons are disabled,
        ' so a header click leaves them untouched.
        If e.RowIndex < 0 Then Exit Sub
        ' The new-request and delete-request buttons stay disabled while the load runs and are
        ' enabled again only when it finishes normally.
        bt_nueva_solicitud.Enabled = False
        bt_eliminar_solicitud.Enabled = False

        ' The code has the form "00042-" followed by a year, as built by the LPAD/CONCAT in the
        ' query. Splitting on "-" and parsing the first part gives 42.
        Dim codigo As String = dgv.Rows(e.RowIndex).Cells("codigo").Value
        Dim id_solicitud As Integer = Integer.Parse(codigo.Split("-"c)(0))

        Dim dt_sol As New DataTable
        ' LIMIT 1 makes the query return at most one row, holding the creator, state, contribution
        ' centre and highest active revision for this id.
        dt_sol = consultasB.consulta_datatable("SELECT DISTINCT concat(LPAD(s.id_solicitud_altabaja, 5, '0') , '-', year(s.f_crear)) as codigo, s.f_crear as fecha, e.id_tipodeestado, t.cod_tipodeestado as estado, 
cc.centro_cotizacion, s.id_centro_cotizacion,  UPPER(CONCAT(p.apellidos, ', ', p.nombre)) AS nombre_completo, s.e_crear, MAX(r.revision) as revision FROM cptcn_altasbajas_solicitud as s 
LEFT JOIN cptcn_altasbajas_solicitud_estados as e on e.id_solicitud_altabaja=s.id_solicitud_altabaja and e.f_eliminar IS NULL
LEFT JOIN cptcn_altasbajas_solicitud_revisiones as r on r.id_solicitud_altabaja=s.id_solicitud_altabaja and r.f_eliminar IS NULL
LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=s.id_centro_cotizacion 
LEFT JOIN empleados as p on p.cod_empleado=s.e_crear 
LEFT JOIN cptcn_altasbajas_tiposdeestados as t on t.id_tipodeestado=e.id_tipodeestado WHERE s.f_eliminar IS NULL AND s.id_solicitud_altabaja = " & id_solicitud & " LIMIT 1")
        Dim e_crear As Integer
        Dim empleado_crear As String = ""
        Dim delegacion As String = ""
        Dim estado As String = ""
        Dim id_estado As Integer
        Dim fecha As String = dgv.Rows(e.RowIndex).Cells("fecha").Value
        Dim nombre_cc As String = ""
        Dim id_cc As Integer

        ' This loop runs at most once. If the query finds no row, every field keeps its default,
        ' e_crear stays 0, and codigo keeps the grid value with no revision suffix.
        For Each row In dt_sol.Rows
            empleado_crear = row("nombre_completo")
            e_crear = row("e_crear")
            estado = row("estado")
            fecha = row("fecha")
            id_estado = row("id_tipodeestado")
            nombre_cc = row("centro_cotizacion")
            id_cc = row("id_centro_cotizacion")
            ' Adds the revision to the shown code, so "00042-…" with revision 3 becomes "00042-…
            ' Rev 3".
            codigo = codigo & " Rev " & row("revision")
        Next
        delegacion = delegacion_empleado(e_crear, "delegacion")

        tb_empleado.Text = empleado_crear
        tb_delegacion.Text = delegacion
        tb_codigo.Text = codigo
        ' The request id kept here is what bt_añadir_empleado_Click parses later.
        tb_codigo.Tag = id_solicitud
        ' The Tag must be set before the Text, because tb_estado_TextChanged reads the state id
        ' from the Tag. If the text is the same as before, the handler does not run and the
        ' buttons keep their previous state.
        tb_estado.Tag = id_estado
        tb_estado.Text = estado
        dtp_solicitud.Value = fecha
        tb_centro_cotizacion.Text = nombre_cc
        ' List items have the form "(id) name". For example, id 7 named "Norte" is looked up as
        ' "(7) Norte". If no item matches exactly, FindStringExact returns -1 and the selection is
        ' cleared.
        lbx_centro_cotizacion.SelectedIndex = lbx_centro_cotizacion.FindStringExact(("(" & id_cc & ") " & nombre_cc))
        ' Focus has to land on the list box first, so the simulated Enter reaches it and runs its
        ' own key handling for the selected centre.
        lbx_centro_cotizacion.Focus()
        System.Windows.Forms.SendKeys.SendWait("{ENTER}")

        tb_codigo_vb.ResetText()

        ' Rebinding the requests grid raises DataBindingComplete, which recolours every row before
        ' the highlight below is applied.
        Dim bs_ As New BindingSource
        bs_.DataSource = actualizar_solicitud_alta(CInt(_auth_id))
        dtg_solicitudes.DataSource = bs_

        Dim bs_empleados_alta As New BindingSource
        ' The employees grid is rebound with the lines of this request only, and then the employee
        ' input fields are cleared.
        bs_empleados_alta.DataSource = actualizar_empleados_alta(id_solicitud)
        dtg_empleados.DataSource = bs_empleados_alta
        tb_buscar_empleado.Focus()
        limpiar_datos_empleados()

        ' The row index comes from the sender grid but is applied to dtg_solicitudes after its
        ' rebind. The highlight stays until the next rebind recolours the rows.
        For Each fila In dgv.Rows
            If dgv.Rows.IndexOf(fila) = e.RowIndex Then
                dtg_solicitudes.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.Blue
                dtg_solicitudes.Rows(e.RowIndex).DefaultCellStyle.ForeColor = Color.White
            End If
        Next

        bt_nueva_solicitud.Enabled = True
        bt_eliminar_solicitud.Enabled = True

        'Comprobar si hay email_concopia
        'Primero voy a limpiar la lista
        list_cc.Clear()
        Dim dt_cc As New DataTable
        dt_cc = consultasB.consulta_datatable("SELECT cod_email_concopia FROM cptcn_altasbajas_email_concopia WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud)
        For Each row In dt_cc.Rows
            list_cc.Add(row("cod_email_concopia"))
        Next
        Dim concopia_ As Integer = pintar_concopia()

    End Sub

    ''' <summary>
    ''' Sets every state-dependent button from the state id in tb_estado.Tag. Permissions are
    ''' fetched again on each change, so a change in permissions takes effect the next time the
    ''' state text changes. A Tag of Nothing converts to 0 and is treated as the first state.
    ''' </summary>
    Private Sub tb_estado_TextChanged(sender As Object, e As EventArgs) Handles tb_estado.TextChanged
        Dim tb As New TextBox
        tb = sender

        Dim id_permiso As String = "Gestor Central"

        Dim paneli As New Panel_Inicio

        _permisos_cptcn = paneli.recuperar_permisos_cptcn(_auth_id)

        ' In short: 0 turns everything off; 1 allows asking for VB and editing employees; 2 allows
        ' entering the VB code; 6 to 9 allow only anular_alta. States 3, 4 and 5 open their
        ' actions only to holders of the "Gestor Central" permission. Ids outside 0 to 9 match no
        ' case and leave the buttons as they were.
        Select Case CInt(tb.Tag)

            Case 0 'En elaboración
                bt_solicitar_vb.Enabled = False
                tb_codigo_vb.Enabled = False
                bt_codigo_vb.Enabled = False

                bt_solicitar_autorizacion.Enabled = False
                tb_codigo_autorizacion.Enabled = False
                bt_codigo_autorizacion.Enabled = False

                bt_solicitud_tramitada.Enabled = False

                bt_añadir_empleado.Enabled = False
                bt_eliminar_empleado.Enabled = False
                bt_actualizar_empleado.Enabled = False

                bt_anular_alta.Enabled = False

                bt_ver_codigo.Visible = False
                bt_ver_codigo.Enabled = False

            Case 1 'En tramitación'
                bt_solicitar_vb.Enabled = True
                tb_codigo_vb.Enabled = False
                bt_codigo_vb.Enabled = False

                bt_solicitar_autorizacion.Enabled = False
                tb_codigo_autorizacion.Enabled = False
                bt_codigo_autorizacion.Enabled = False

                bt_solicitud_tramitada.Enabled = False

                bt_añadir_empleado.Enabled = True
                bt_eliminar_empleado.Enabled = True
                bt_actualizar_empleado.Enabled = True

                bt_anular_alta.Enabled = False

                bt_ver_codigo.Visible = False
                bt_ver_codigo.Enabled = False

            Case 2 'VB tramitada'
                bt_solicitar_vb.Enabled = False
                tb_codigo_vb.Enabled = True
                bt_codigo_vb.Enabled = True

                bt_solicitar_autorizacion.Enabled = False
                tb_codigo_autorizacion.Enabled = False
                bt_codigo_autorizacion.Enabled = False

                bt_solicitud_tramitada.Enabled = False

                bt_añadir_empleado.Enabled = False
                bt_eliminar_empleado.Enabled = False
                bt_actualizar_empleado.Enabled = False

                bt_anular_alta.Enabled = False

                bt_ver_codigo.Visible = False
                bt_ver_codigo.Enabled = False

                ' Only in state 2, holders of the permission can also see and use the button that
                ' shows the code.
                If _permisos_cptcn.Contains(id_permiso) Then
                    bt_ver_codigo.Visible = True
                    bt_ver_codigo.Enabled = True
                End If

            Case 3 'Autorización tramitada'
                bt_solicitar_vb.Enabled = False
                tb_codigo_vb.Enabled = False
                bt_codigo_vb.Enabled = False

                bt_solicitar_autorizacion.Enabled = False
                tb_codigo_autorizacion.Enabled = False
                bt_codigo_autorizacion.Enabled = False

                bt_solicitud_tramitada.Enabled = False

                bt_añadir_empleado.Enabled = False
                bt_eliminar_empleado.Enabled = False
                bt_actualizar_empleado.Enabled = False

                bt_anular_alta.Enabled = False

                bt_ver_codigo.Visible = False
                bt_ver_codigo.Enabled = False

                ' In state 3, the permission holder may ask for authorization and edit employees
                ' again.
                If _permisos_cptcn.Contains(id_permiso) Then
                    bt_solicitar_autorizacion.Enabled = True
                    bt_añadir_empleado.Enabled = True
                    bt_eliminar_empleado.Enabled = True
                    bt_actualizar_empleado.Enabled = True
                End If

            Case 4 'En Autorización'
                bt_solicitar_vb.Enabled = False
                tb_codigo_vb.Enabled = False
                bt_codigo_vb.Enabled = False

                bt_solicitar_autorizacion.Enabled = False
                tb_codigo_autorizacion.Enabled = False
                bt_codigo_autorizacion.Enabled = False

                bt_solicitud_tramitada.Enabled = False

                bt_añadir_empleado.Enabled = False
                bt_eliminar_empleado.Enabled = False
                bt_actualizar_empleado.Enabled = False

                bt_anular_alta.Enabled = False

                bt_ver_codigo.Visible = False
                bt_ver_codigo.Enabled = False

                If _permisos_cptcn.Contains(id_permiso) Then
                    tb_codigo_autorizacion.Enabled = True
                    bt_codigo_autorizacion.Enabled = True
                End If

            Case 5 'Solicitud tramitada'
                bt_solicitar_vb.Enabled = False
                tb_codigo_vb.Enabled = False
                bt_codigo_vb.Enabled = False

                bt_solicitar_autorizacion.Enabled = False
                tb_codigo_autorizacion.Enabled = False
                bt_codigo_autorizacion.Enabled = False

                bt_solicitud_tramitada.Enabled = False

                bt_añadir_empleado.Enabled = False
                bt_eliminar_empleado.Enabled = False
                bt_actualizar_empleado.Enabled = False

                bt_anular_alta.Enabled = False

                bt_ver_codigo.Visible = False
                bt_ver_codigo.Enabled = False
                If _permisos_cptcn.Contains(id_permiso) Then
                    bt_solicitud_tramitada.Enabled = True
                End If
            Case 6 'Solicitadas Bajas'
                bt_solicitar_vb.Enabled = False
                tb_codigo_vb.Enabled = False
                bt_codigo_vb.Enabled = False

                bt_solicitar_autorizacion.Enabled = False
                tb_codigo_autorizacion.Enabled = False
                bt_codigo_autorizacion.Enabled = False

                bt_solicitud_tramitada.Enabled = False

                bt_añadir_empleado.Enabled = False
                bt_eliminar_empleado.Enabled = False
                bt_actualizar_empleado.Enabled = False

                bt_anular_alta.Enabled = True

                bt_ver_codigo.Visible = False
                bt_ver_codigo.Enabled = False

            Case 7 'Bajas Autorizadas'
                bt_solicitar_vb.Enabled = False
                tb_codigo_vb.Enabled = False
                bt_codigo_vb.Enabled = False

                bt_solicitar_autorizacion.Enabled = False
                tb_codigo_autorizacion.Enabled = False
                bt_codigo_autorizacion.Enabled = False

                bt_solicitud_tramitada.Enabled = False

                bt_añadir_empleado.Enabled = False
                bt_eliminar_empleado.Enabled = False
                bt_actualizar_empleado.Enabled = False

                bt_anular_alta.Enabled = True

                bt_ver_codigo.Visible = False
                bt_ver_codigo.Enabled = False

            Case 8 'Baja Tramitada'
                bt_solicitar_vb.Enabled = False
                tb_codigo_vb.Enabled = False
                bt_codigo_vb.Enabled = False

                bt_solicitar_autorizacion.Enabled = False
                tb_codigo_autorizacion.Enabled = False
                bt_codigo_autorizacion.Enabled = False

                bt_solicitud_tramitada.Enabled = False

                bt_añadir_empleado.Enabled = False
                bt_eliminar_empleado.Enabled = False
                bt_actualizar_empleado.Enabled = False

                bt_anular_alta.Enabled = True

                bt_ver_codigo.Visible = False
                bt_ver_codigo.Enabled = False

            Case 9 'Solicitud Anulada'
                bt_solicitar_vb.Enabled = False
                tb_codigo_vb.Enabled = False
                bt_codigo_vb.Enabled = False

                bt_solicitar_autorizacion.Enabled = False
                tb_codigo_autorizacion.Enabled = False
                bt_codigo_autorizacion.Enabled = False

                bt_solicitud_tramitada.Enabled = False

                bt_añadir_empleado.Enabled = False
                bt_eliminar_empleado.Enabled = False
                bt_actualizar_empleado.Enabled = False

                bt_anular_alta.Enabled = True

                bt_ver_codigo.Visible = False
                bt_ver_codigo.Enabled = False

        End Select

        ' This runs after the Select, so these two user ids can always update and delete employee
        ' lines, whatever the state.
        If _auth_id = 7450 Or _auth_id = 5647 Then
            bt_actualizar_empleado.Enabled = True
            bt_eliminar_empleado.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Adds one employee line to the loaded request. The checks run in this order: the request
    ''' state, the employee fields, duplicates in the current list, the alta fields, and the
    ''' category. If the employee has no code, it is created together with a position row before the
    ''' alta row is inserted.
    ''' </summary>
    Private Sub bt_añadir_empleado_Click(sender As Object, e As EventArgs) Handles bt_añadir_empleado.Click
        Dim consultasB As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        ' A request must have been loaded first, since the id comes from the Tag set by
        ' recuperar_solicitud.
        Dim id_solicitud As Integer = Integer.Parse(tb_codigo.Tag)
        Dim ok1 As Boolean = consultasB.modificar_altas_bajas(id_solicitud, _permisos_cptcn)

        If ok1 = False Then
            logUI.Aviso("El estado de la solicitud no permite su modificación. Proceso cancelado")
            Exit Sub
        End If

        Dim datos_ok As Boolean
        datos_ok = datos_empleado_correctos()
        If datos_ok = False Then
            logUI.Aviso("Los datos del empleado no son correctos. Por favor revisalos. Proceso cancelado")
            Exit Sub
        End If
        Dim datos_ok_alta As Boolean
        ' The alta fields are checked here, but the result is only acted on after the duplicate
        ' check, so a duplicate is reported first.
        datos_ok_alta = datos_alta_empleado()

        Dim id_empleado As String = ""
        Dim nif As String = ""
        Dim naf As String = ""
        Dim letra As String = ""

        ' A non-zero length counts as True. An existing employee is identified by its code without
        ' leading zeros, so "000123" becomes "123". Otherwise the NIF and NAF are used, and the
        ' NIF must not be empty, because its last character is taken as the uppercase letter (for
        ' example "…z" gives "Z").
        If tb_codigo_empleado.Text.Length Then
            id_empleado = tb_codigo_empleado.Text.TrimStart("0")
        Else
            nif = tb_nif.Text
            naf = tb_naf.Text
            letra = UCase(nif.Substring(nif.Length - 1, 1))
        End If

        Dim existe_alta As Boolean
        existe_alta = empleado_en_listado_alta(id_empleado, nif, naf)
        If existe_alta = True Then
            logUI.Aviso("El empleado introducido ya se encuentra en el listado. Proceso cancelado")
            Exit Sub
        End If

        If datos_ok_alta = False Then
            logUI.Aviso("Los datos del empleado relativos al alta no son correctos. Por favor revisalos. Proceso cancelado")
            Exit Sub
        End If

        ' categoria_doraemon set to -1 means no earlier category is on record, and then any
        ' category needs confirmation. Otherwise a mismatch shows the stored category, formatted
        ' as "(007) puesto {rama, especialidad, grupo}". In both dialogs, only Yes lets the
        ' process continue.
        Dim categoria_act As Integer = consultasB.id_dato(tb_puestos.Text)
        If categoria_doraemon <> categoria_act Then
            If categoria_doraemon = -1 Then
                Dim i As Integer = MsgBox("Está seguro de la categoria con que va a dar de alta al empleado", MsgBoxStyle.YesNoCancel)
                If i <> MsgBoxResult.Yes Then
                    Exit Sub
                End If
            Else
                Dim puesto_ultimo As String = consultasB.consulta_string("SELECT CONCAT('(', LPAD(e.id_puesto, 3, '0'), ') ', e.puesto, ' {', CONCAT_WS(', ', IFNULL(e.rama,''), IFNULL(e.especialidad,''), 
IFNULL(e.grupo_categoria,'')), '}') as cod FROM excel_puestos_solvirel as e WHERE e.id_puesto = " & categoria_doraemon & " ORDER BY cod", "cod")
                Dim i As Integer = MsgBox("La categoria indicada no coincide con la última categoria registrada en Doraemon. " & vbCrLf &
                                          "¿Desea proceder a dar el alta del empleado con la categoria que usted ha indicado?. " & vbCrLf &
                                          "Categoria en Doraemon.-" & puesto_ultimo & "- " & vbCrLf &
                                          "Categoria indicada.-" & tb_puestos.Text & "-", MsgBoxStyle.YesNo)
                If i = MsgBoxResult.Yes Then
                Else
                    Exit Sub
                End If
            End If
        End If

        Dim dt_insert_empleado As New DataTable
        Dim dt_insert_puestos As New DataTable

        Dim id_puesto As String = ""

        'insertar empleado 
        If id_empleado = "" Then
            dt_insert_empleado = datos_crear_empleado()

            '-------------------------------------------------------
            'Vamos a comprobar que el empleado a añadir no está duplicado
            For Each row In dt_insert_empleado.Rows
                'Compruebo que no haya un empleado con el mismo nombre y apellidos
                Dim cod_empl As String = consultasB.consulta_string("SELECT cod_empleado FROM empleados WHERE nombre = '" & MySqlHelper.EscapeString(row("nombre").ToString) & "' AND apellidos = '" & MySqlHelper.EscapeString(row("apellidos").ToString) & "';", "cod_empleado")
                If cod_empl <> "" Then
                    Dim i As Integer = MsgBox("existe un empleado con el mismo nombre y cod_empleado = " & cod_empl & "." _
                                                  & "Si el empleado que buscas es el indicado pulsa Cancelar en caso contrario pulsa continuar", MsgBoxStyle.OkCancel)
                    If i = MsgBoxResult.Cancel Then
                        Exit Sub
                    End If
                End If
                cod_empl = consultasB.consulta_string("SELECT cod_empleado FROM empleados WHERE dni_num = '" & MySqlHelper.EscapeString(row("dni_num").ToString) & "';", "cod_empleado")
                If cod_empl <> "" Then
                    Dim i As Integer = MsgBox("existe un empleado con el mismo dni y cod_empleado = " & cod_empl &
                                              ". Si el empleado que buscas es el indicado pulsa Cancelar en caso contrario pulsa continuar", MsgBoxStyle.OkCancel)
                    If i = MsgBoxResult.Cancel Then
                        Exit Sub
                    End If
                End If
                cod_empl = consultasB.consulta_string("SELECT cod_empleado FROM empleados WHERE num_seg_soc = '" & MySqlHelper.EscapeString(row("num_seg_soc").ToString) & "';", "cod_empleado")
                If cod_empl <> "" AndAlso row("num_seg_soc").ToString <> "" Then
                    Dim i As Integer = MsgBox("existe un empleado con el mismo num_seg_soc y cod_empleado = " & cod_empl & ". Si el empleado que buscas es el indicado pulsa Cancelar en caso contrario pulsa continuar", MsgBoxStyle.OkCancel)
                    If i = MsgBoxResult.Cancel Then
                        Exit Sub
                    End If
                    cod_empl = consultasB.consulta_string("SELECT cod_empleado FROM empleados WHERE dni_num = '" & MySqlHelper.EscapeString(row("dni_num").ToString) & "';", "cod_empleado")
                End If
            Next
            '-------------------------------------------------------
            ' This runs before the employee and position inserts, so a rejected letter leaves
            ' nothing inserted.
            For Each row In dt_insert_empleado.Rows
                ' The letter typed at the end of the NIF must equal the dni_letra produced by
                ' datos_crear_empleado. Because letra was uppercased, a lowercase dni_letra would
                ' fail this check.
                If letra <> row("dni_letra").ToString Then
                    logUI.Aviso("La letra del dni es incorrecta. Por favor revisalos. Proceso cancelado")
                    Exit Sub
                End If
            Next
            ' A returned id of 0 is taken to mean the DNI already exists, and nothing more is
            ' inserted. Otherwise the new id is shown in the form and used to insert the
            ' employee's position row.
            id_empleado = consultasB.insert_tabla(dt_insert_empleado, "empleados")
            If id_empleado = 0 Then
                logUI.Aviso("El dni del empleado ya existe. Este empleado tiene codigo. Buscalo en la casilla buscar empleado. Proceso Cancelado")
                Exit Sub
            End If
            tb_codigo_empleado.Text = id_empleado
            dt_insert_puestos = datos_puesto_empleado(id_empleado)
            id_puesto = consultasB.insert_tabla(dt_insert_puestos, "fr_puestos")
        End If

        'insertar el dataset
        Dim dt_ins_alta As New DataTable
        ' Both the existing-code path and the new-employee path reach this point with id_empleado
        ' set, and the alta data row is built for that id.
        dt_ins_alta = datos_alta(id_empleado)

        Dim resp_alta As Integer = consultasB.insert_tabla(dt_ins_alta, "cptcn_altasbajas_solicitud_datos")


        ' Any non-zero result counts as success. Only then are the employees grid refreshed, the
        ' inputs cleared and the subrogation box unchecked. On 0, the form is left as it was with
        ' no message.
        If resp_alta Then
            logUI.Ok("Se ha añadido un empleado a la solicitud de alta")
            Dim bs_ As New BindingSource
            bs_.DataSource = actualizar_empleados_alta(id_solicitud)
            dtg_empleados.DataSource = bs_
            limpiar_datos_empleados()
            ck_subrogado.Checked = False
        End If

    End Sub

End Class
