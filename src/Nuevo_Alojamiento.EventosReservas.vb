' Event handlers and helpers for the accommodation form: they check an employee's hotel bookings
' for date overlaps, apply cancel, edit, delete or delegation actions to the bookings selected in
' a grid, and rebuild the bookings or trips grid inside its group box. Handlers find their target
' grid, text box or combo box by walking from the sender to its parent group box or container, so
' they rely on that control layout. Each call creates its own ConsultasCaptador from the form's
' id_asunto_, _auth_id and id_cliente_ fields. Rebuilding a listing always disposes the current
' grid and puts a new one at the same cell of the same TableLayoutPanel.
Imports DataGridViewAutoFilter
Imports Renci.SshNet
Imports Renci.SshNet.Common
Imports Renci.SshNet.Sftp
Imports VB = Microsoft.VisualBasic


Partial Public Class Nuevo_Alojamiento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the range inicio–fin overlaps a live booking of the employee. Passing a
    ''' booking id other than -1 leaves that booking out, so an edited booking is not compared with
    ''' itself.
    ''' </summary>
    Public Function tiene_reserva_hotel(ByVal cod_empleado As Integer, ByVal id_hotel_reserva As Integer, ByVal inicio As String, ByVal fin As String) As Boolean
        Dim _consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim clausula_adicional As String
        If id_hotel_reserva <> -1 Then
            clausula_adicional = " AND id_hotel_reserva <> " & id_hotel_reserva
        Else
            clausula_adicional = ""
        End If
        Dim i_inicio As DateTime = DateTime.Parse(inicio)
        Dim i_fin As DateTime = DateTime.Parse(fin)

        ' Rows with f_eliminar or f_anular set are ignored, so bookings deleted or cancelled by
        ' eventos_listado_reservas no longer block dates.
        Dim txt_consulta As String = "SELECT checkin, checkout 
         FROM cptcn_hotel_reservas 
         WHERE f_eliminar IS NULL 
           AND f_anular IS NULL 
           AND cod_empleado = " & cod_empleado & clausula_adicional & " 
         ORDER BY checkin ASC"

        Dim dt As DataTable = _consultas.consulta_datatable(txt_consulta)
        If dt.Rows.Count = 0 Then Return False

        ' The test treats ranges as half-open. With an existing booking from the 10th to the 15th,
        ' a new range from the 14th to the 20th gives 14 < 15 and 20 > 10, so it returns True.
        For Each fila As DataRow In dt.Rows
            Dim checkin As DateTime = DateTime.Parse(fila("checkin").ToString())
            Dim checkout As DateTime = DateTime.Parse(fila("checkout").ToString())

            '   RESERVA                        →    C  --------------- F
            '   Pestañas anteriores que entran en la reserva:
            '   inicio <> fin de la reserva    →  i -------x-----------
            '   fin <> inicio de la reserva    →  -i--------x----------
            '   si existe cruce de fechas - Error.      
            '   inicio = fin de la reserva    →  --------x-i----------  Está ok
            '   fin = inicio de la reserva    →  -i-x------------------  Está ok
            If i_inicio < checkout AndAlso i_fin > checkin Then
                Return True
            End If
        Next

        Return False
    End Function
    ''' <summary>
    ''' Unlike tiene_reserva_hotel, this returns False when inicio–fin fits inside a free gap
    ''' between live bookings and True when no gap holds it. It walks the gaps in check-in order,
    ''' using the previous checkout as the lower bound and the next check-in as the upper bound.
    ''' </summary>
    Public Function tiene_reserva_viaje(ByVal cod_empleado As Integer, ByVal id_hotel_reserva As Integer, ByVal inicio As String, ByVal fin As String) As Boolean
        Dim _consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim txt_consulta As String
        Dim sin_error As Boolean = True
        Dim dt As New DataTable
        Dim clausula_adicional As String = ""
        If id_hotel_reserva <> -1 Then
            clausula_adicional = " AND id_hotel_reserva <> " & id_hotel_reserva
        End If

        txt_consulta = "SELECT checkin, checkout FROM cptcn_hotel_reservas WHERE f_eliminar IS NULL AND f_anular IS NULL AND cod_empleado = " & cod_empleado & clausula_adicional & " ORDER BY checkin ASC"

        dt = _consultas.consulta_datatable(txt_consulta)

        ' These defaults bound the gap before the first booking and after the last one.
        Dim checkin_anterior As String = "2000-01-01"
        Dim checkout_posterior As String = "2100-12-31"

        ' The loop runs Count + 1 times because n bookings leave n + 1 gaps. The extra pass at a =
        ' Count checks the gap after the last checkout.
        For a As Integer = 0 To dt.Rows.Count
            If dt.Rows.Count = a Then
                checkout_posterior = "2100-12-31"
            Else
                checkout_posterior = dt.Rows(a).Item("checkin")
            End If
            ' busco si la fecha está entre el checkin y checkout anterior y posterior. Comparo con el checkout anterior y el checkin posterior
            Dim int_inicio_posterior As Integer = DateTime.Compare(DateTime.Parse(inicio), DateTime.Parse(checkin_anterior)) 'inicial compara con checkin anterior
            Dim int_inicio_anterior As Integer = DateTime.Compare(DateTime.Parse(inicio), DateTime.Parse(checkout_posterior)) 'inicial compara con checkout posterior
            Dim int_fin_posterior As Integer = DateTime.Compare(DateTime.Parse(fin), DateTime.Parse(checkin_anterior)) 'final compara con checkin anterior
            Dim int_fin_anterior As Integer = DateTime.Compare(DateTime.Parse(fin), DateTime.Parse(checkout_posterior)) 'final compara con checkout posterior
            '   Si inicio es superior o = a inicio posterior y menor que fin posterior y ademas fin es inferior o = a fin anterior y superior a fin posterior
            If (int_inicio_posterior = 0 Or int_inicio_posterior = 1) And int_inicio_anterior = -1 And ((int_fin_anterior = -1 Or int_fin_anterior = 0) And int_fin_posterior = 1) Then
                sin_error = False
            End If
            If sin_error = False Then Return sin_error
            ' The previous booking's checkout becomes the lower bound of the next gap.
            If a = dt.Rows.Count Then
                checkin_anterior = "2000-01-01"
            Else
                checkin_anterior = dt.Rows(a).Item("checkout")
            End If
        Next
        Return sin_error
    End Function

    ''' <summary>
    ''' btn.Tag selects the action for every selected booking: 1 cancels, 2 saves the edited dates
    ''' and notes, 4 marks as deleted, and 5 stores the employee's delegation. Afterwards the grid
    ''' reloads with at most 500 rows.
    ''' </summary>
    Public Sub eventos_listado_reservas(ByVal sender As Button, e As EventArgs)
        Dim _consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim btn As New Button
        btn = sender
        Dim gb_padre As New GroupBox
        gb_padre = _consultas.gb_padre(btn)

        Dim dgv As New DataGridView
        ' If the group box holds more than one grid, the last one found is used.
        For Each ctrl As Control In _consultas.ObtenerControles(Of DataGridView)(gb_padre)
            dgv = ctrl
        Next
        If dgv.SelectedRows.Count < 1 Then
            MsgBox("Debe seleccionar una reserva para modificar")
            Exit Sub
        End If

        Dim dt As New DataTable
        Dim dt_origen As New DataTable

        ' The exported table is cloned only for its column structure. The selected rows are then
        ' copied cell by cell by column index, so the grid's column order must match the exported
        ' schema.
        dt_origen = _consultas.ExportarDataGridViewADataTable(dgv, 1)
        dt = dt_origen.Clone()
        'Filtra del origen via la propiedad Selected de los Rows
        For i As Integer = 0 To dgv.Rows.Count - 1
            If dgv.Rows(i).Selected Then
                Dim row As DataRow = dt.NewRow()
                For j As Integer = 0 To dgv.ColumnCount - 1
                    row(j) = dgv.Item(j, i).Value
                Next
                dt.Rows.Add(row)
            End If
        Next

        ' A cause is always requested, even for actions that do not store it. Cancelling the
        ' dialog aborts the whole operation before any row is touched.
        Dim id_causa As Integer = 1
        Dim causa_checkout As New Causas_checkout
        If causa_checkout.ShowDialog() = DialogResult.OK Then
            id_causa = causa_checkout.id_causa
        Else
            MessageBox.Show("Operación cancelada.")
            Exit Sub
        End If

        ' One-row table holding the values written by action 2. Its column names must match
        ' columns of cptcn_hotel_reservas.
        Dim dt_aj_re As New DataTable
        dt_aj_re.Columns.Add("id_causa")
        dt_aj_re.Columns.Add("checkin")
        dt_aj_re.Columns.Add("checkout")
        dt_aj_re.Columns.Add("observaciones")
        dt_aj_re.Columns.Add("e_crear")
        dt_aj_re.Columns.Add("f_crear")

        For Each it In dt.Rows
            ' The table is cleared on each pass so it only ever carries the current booking's
            ' values.
            dt_aj_re.Rows.Clear()
            dt_aj_re.Rows.Add(id_causa, it("checkin"), it("checkout"), it("observaciones"), _auth_id, Now)

            ' The selected rows must contain Numero, cod_empleado, checkin, checkout and
            ' observaciones columns.
            Dim id_hotel_reserva As Integer = it("Numero")
            Dim cod_empleado As Integer = it("cod_empleado")
            ' Dates are parsed and turned back into strings so that tiene_reserva_hotel can parse
            ' them again.
            Dim checkin As String = DateTime.Parse(it("checkin"))
            Dim checkout As String = DateTime.Parse(it("checkout"))

            Select Case btn.Tag
                Case = 1
                    Try
                        ' Setting f_anular excludes the booking from later overlap checks.
                        _consultas.ejecutar_update("UPDATE cptcn_hotel_reservas SET anulado = 'anulado', f_anular = Now(), e_anular = " & Long.Parse(_auth_id) & " WHERE id_hotel_reserva = " & id_hotel_reserva)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Case = 2
                    Try
                        ' The booking itself is excluded through id_hotel_reserva. On a conflict
                        ' the handler exits at once, so later selected rows are skipped and the
                        ' grid is not reloaded.
                        Dim sin_error = tiene_reserva_hotel(cod_empleado, id_hotel_reserva, checkin, checkout)
                        If sin_error Then
                            MsgBox("El empleado tiene una reserva activa en las fechas indicadas. Proceso cancelado")
                            Exit Sub
                        End If
                        _consultas.update_insert_select_tabla(dt_aj_re, "cptcn_hotel_reservas", "id_hotel_reserva", id_hotel_reserva)
                        MsgBox("Se han modificado los datos indicados")
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Case = 4
                    Try
                        ' A soft delete: the row stays in the table but f_eliminar hides it from
                        ' the overlap queries.
                        _consultas.ejecutar_update("UPDATE cptcn_hotel_reservas SET f_eliminar = Now(), e_eliminar = " & Long.Parse(_auth_id) & " WHERE id_hotel_reserva = " & id_hotel_reserva)
                        MsgBox("Se ha eliminado la reserva seleccionada")
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Case = 5
                    Try
                        Dim txt_delegacion As String = ""
                        ' The delegation comes from the last ComboBox among the button's siblings.
                        ' It stays empty if there is none.
                        For Each pnl As Control In btn.Parent.Controls
                            If TypeOf pnl Is ComboBox Then
                                Dim cmb As ComboBox = pnl
                                txt_delegacion = cmb.SelectedValue
                            End If
                        Next
                        Dim dt_cat_jr As New DataTable
                        dt_cat_jr.Columns.Add("id_delegacion")
                        dt_cat_jr.Columns.Add("e_crear")
                        dt_cat_jr.Columns.Add("f_crear")
                        dt_cat_jr.Columns.Add("cod_empleado")
                        dt_cat_jr.Rows.Add(txt_delegacion, _auth_id, Now, cod_empleado)

                        ' If the employee has no live category row, one is inserted; otherwise the
                        ' existing row is updated.
                        Dim id_categoria_jr As String = _consultas.consulta_string("SELECT id_categoria_jr FROM cptcn_categorias_jr WHERE f_eliminar IS NULL AND cod_empleado = " & cod_empleado, "id_categoria_jr")
                        If id_categoria_jr = "" Then
                            id_categoria_jr = _consultas.insert_tabla(dt_cat_jr, "cptcn_categorias_jr")
                        Else
                            id_categoria_jr = _consultas.update_insert_select_tabla(dt_cat_jr, "cptcn_categorias_jr", "id_categoria_jr", id_categoria_jr)
                        End If
                        MsgBox("Se ha guardado delegación de empleado en seleccion de personal")
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try

            End Select

        Next
        Dim dt_listado_reservas As New DataTable
        dt_listado_reservas = _consultas.GetEmpleados_Reservas_alojamiento("", "", " LIMIT 500")
        Dim bs As New BindingSource
        bs.DataSource = dt_listado_reservas
        dgv.DataSource = dt_listado_reservas
    End Sub
    ''' <summary>
    ''' Reloads the bookings for the month and year shown in the picker and swaps the grid for a new
    ''' one. Unlike restaurar_listado_reservas, it adds no double-click handler.
    ''' </summary>
    Public Sub filtro_mensual_listado_reservas(ByVal sender As DateTimePicker, e As EventArgs)
        Dim _consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim formatos As New Formatos_dtg(_permisos, _auth_id)
        Dim dt_listado_reservas As New DataTable
        Dim dtp As New DateTimePicker
        dtp = sender

        Dim mes As Integer = Month(dtp.Value)
        Dim ano As Integer = Year(dtp.Value)
        dt_listado_reservas = _consultas.GetEmpleados_Reservas_alojamiento(mes, ano, "")

        Dim gb_padre As New GroupBox
        gb_padre = _consultas.gb_padre(dtp)

        Dim tlp As New TableLayoutPanel
        Dim dgv As New DataGridView
        ' Every grid in the group box is removed from its TableLayoutPanel and disposed. The new
        ' grid goes into the panel of the last one found.
        For Each ctrl As Control In _consultas.ObtenerControles(Of DataGridView)(gb_padre)
            dgv = ctrl
            tlp = dgv.Parent
            tlp.Controls.Remove(dgv)
            dgv.Dispose()
        Next
        dgv = dgv_relacion_reservas(dt_listado_reservas, "dtg_relacion_reservas")

        AddHandler dgv.DataBindingComplete, AddressOf formatos.dgv_autosize
        ' The new grid sits at column 0, row 1 and spans 10 columns by 9 rows, matching the other
        ' listing handlers.
        tlp.Controls.Add(dgv, 0, 1)
        tlp.SetColumnSpan(dgv, 10)
        tlp.SetRowSpan(dgv, 9)
    End Sub
    ''' <summary>
    ''' Reloads all bookings with no row limit. It is the only listing handler that also wires
    ''' CellDoubleClick to recuperar_reserva.
    ''' </summary>
    Public Sub restaurar_listado_reservas(ByVal sender As Button, e As EventArgs)
        Dim _consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim formatos As New Formatos_dtg(_permisos, _auth_id)
        Dim btn As New Button
        btn = sender
        Dim dt_listado_reservas As New DataTable
        dt_listado_reservas = _consultas.GetEmpleados_Reservas_alojamiento("", "", "")
        Dim gb_padre As New GroupBox
        gb_padre = _consultas.gb_padre(btn)
        Dim tlp As New TableLayoutPanel
        Dim dgv As New DataGridView
        For Each ctrl As Control In _consultas.ObtenerControles(Of DataGridView)(gb_padre)
            dgv = ctrl
            tlp = dgv.Parent
            tlp.Controls.Remove(dgv)
            dgv.Dispose()
        Next
        dgv = dgv_relacion_reservas(dt_listado_reservas, "dtg_relacion_reservas")

        AddHandler dgv.DataBindingComplete, AddressOf formatos.dgv_autosize
        AddHandler dgv.CellDoubleClick, AddressOf formatos.recuperar_reserva
        tlp.Controls.Add(dgv, 0, 1)
        tlp.SetColumnSpan(dgv, 10)
        tlp.SetRowSpan(dgv, 9)

    End Sub
    ''' <summary>
    ''' Same rebuild as restaurar_listado_reservas, but limited to 500 rows and without the
    ''' double-click handler.
    ''' </summary>
    Public Sub restaurar_listado_reservas_limit_500(ByVal sender As Button, e As EventArgs)
        Dim _consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim formatos As New Formatos_dtg(_permisos, _auth_id)
        Dim btn As New Button
        btn = sender
        Dim dt_listado_reservas As New DataTable
        dt_listado_reservas = _consultas.GetEmpleados_Reservas_alojamiento("", "", " LIMIT 500")
        Dim gb_padre As New GroupBox
        gb_padre = _consultas.gb_padre(btn)
        Dim tlp As New TableLayoutPanel
        Dim dgv As New DataGridView
        For Each ctrl As Control In _consultas.ObtenerControles(Of DataGridView)(gb_padre)
            dgv = ctrl
            tlp = dgv.Parent
            tlp.Controls.Remove(dgv)
            dgv.Dispose()
        Next
        dgv = dgv_relacion_reservas(dt_listado_reservas, "dtg_relacion_reservas")
        AddHandler dgv.DataBindingComplete, AddressOf formatos.dgv_autosize
        tlp.Controls.Add(dgv, 0, 1)
        tlp.SetColumnSpan(dgv, 10)
        tlp.SetRowSpan(dgv, 9)

    End Sub
    ''' <summary>
    ''' Same rebuild with trip data, naming the new grid dtg_relacion_viajes instead of the bookings
    ''' name.
    ''' </summary>
    Public Sub restaurar_listado_viajes_limit_500(ByVal sender As Button, e As EventArgs)
        Dim _consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim formatos As New Formatos_dtg(_permisos, _auth_id)
        Dim btn As New Button
        btn = sender
        Dim dt_listado_reservas As New DataTable
        dt_listado_reservas = _consultas.GetEmpleados_viajes_empresa("", "", " LIMIT 500")
        Dim gb_padre As New GroupBox
        gb_padre = _consultas.gb_padre(btn)
        Dim tlp As New TableLayoutPanel
        Dim dgv As New DataGridView
        For Each ctrl As Control In _consultas.ObtenerControles(Of DataGridView)(gb_padre)
            dgv = ctrl
            tlp = dgv.Parent
            tlp.Controls.Remove(dgv)
            dgv.Dispose()
        Next
        dgv = dgv_relacion_reservas(dt_listado_reservas, "dtg_relacion_viajes")
        AddHandler dgv.DataBindingComplete, AddressOf formatos.dgv_autosize
        tlp.Controls.Add(dgv, 0, 1)
        tlp.SetColumnSpan(dgv, 10)
        tlp.SetRowSpan(dgv, 9)
    End Sub

    ''' <summary>
    ''' Builds a panel with a two-column Codigo/Nombre grid and close and delete buttons, adds it to
    ''' the gb_multiple group box and titles that box with nombre. It returns the panel, which
    ''' already has a parent by then.
    ''' </summary>
    Public Function crear_dtg_multiple(ByVal nombre As String) As TableLayoutPanel
        Dim _consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tlp_multiple As New TableLayoutPanel
        tlp_multiple.Name = "tlp_multiple"
        tlp_multiple.ColumnCount = 2
        tlp_multiple.RowCount = 4
        tlp_multiple.AutoSize = True
        tlp_multiple.AutoSizeMode = AutoSizeMode.GrowAndShrink
        ' Column 0 takes all remaining width and column 1 is fixed at 40 pixels for the buttons.
        For b As Integer = 0 To tlp_multiple.ColumnCount - 1
            If b = 0 Then
                tlp_multiple.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            Else
                tlp_multiple.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 40))
            End If
        Next
        For a As Integer = 0 To tlp_multiple.RowCount - 1
            ' Percent row sizes are relative, so four rows of 0.25 each share the height equally.
            tlp_multiple.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp_multiple.RowCount))
        Next
        tlp_multiple.Dock = DockStyle.Fill
        Dim dgv As New DataGridView
        dgv = _consultas.crear_dtg("dtg_" & nombre)
        dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
        Dim col_codigo As New DataGridViewTextBoxColumn
        col_codigo.Name = "Codigo"
        Dim col_nombre As New DataGridViewTextBoxColumn
        col_nombre.Name = "Nombre"
        dgv.Columns.Add(col_codigo)
        dgv.Columns.Add(col_nombre)
        ' No data source is bound, so rows must be added to the two declared columns directly.
        dgv.DataSource = Nothing

        Dim bt_eliminar As New Button
        bt_eliminar = _consultas.nuevo_objeto(5, "bt_eliminar", "", "Eliminar fila de la reserva multiple o compartido")
        bt_eliminar.Padding = New Padding(0)
        Dim btn_img As String = "menos1"
        bt_eliminar.BackgroundImage = My.Resources.ResourceManager.GetObject(btn_img)
        bt_eliminar.BackgroundImageLayout = ImageLayout.Zoom
        bt_eliminar.TextImageRelation = TextImageRelation.ImageAboveText
        ' The delete handler locates the grid through the button's parent group box, so this panel
        ' must sit inside one.
        AddHandler bt_eliminar.Click, AddressOf bt_eliminar_fila_dtg_

        Dim bt_cerrar As New Button
        bt_cerrar = _consultas.nuevo_objeto(5, "bt_cerrar", "", "Cerrar listado")
        btn_img = "x_cerrar"
        bt_cerrar.BackgroundImage = My.Resources.ResourceManager.GetObject(btn_img)
        bt_cerrar.BackgroundImageLayout = ImageLayout.Zoom
        bt_cerrar.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_cerrar.Click, AddressOf bt_borrar_control_gb_

        tlp_multiple.Controls.Add(bt_cerrar, 1, 0)
        tlp_multiple.Controls.Add(bt_eliminar, 1, 1)
        ' The grid fills column 0 across all four rows. The close and delete buttons take the
        ' first two cells of column 1.
        tlp_multiple.Controls.Add(dgv, 0, 0)

        tlp_multiple.SetRowSpan(dgv, 4)

        gb_multiple.Text = nombre
        gb_multiple.Controls.Add(tlp_multiple)
        ' Only controls directly inside group boxes found under gb_multiple get the small Arial
        ' font.
        For Each gb As Control In _consultas.ObtenerControles(Of GroupBox)(gb_multiple)
            Dim gb_temporal As New GroupBox
            gb_temporal = gb
            For Each ctrl As Control In gb_temporal.Controls
                ctrl.Font = New Font("arial", 8, FontStyle.Regular)
            Next
        Next
        Return tlp_multiple
    End Function
    ''' <summary>
    ''' Removes each selected row from the last grid found in the button's parent group box.
    ''' </summary>
    Private Sub bt_eliminar_fila_dtg_(sender As Object, e As EventArgs)
        Dim _consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim btn As New Button
        btn = sender
        Dim gb_padre As New GroupBox
        gb_padre = _consultas.gb_padre(btn)
        Dim dgv As New DataGridView
        For Each ctrl As Control In _consultas.ObtenerControles(Of DataGridView)(gb_padre)
            dgv = ctrl
        Next
        For Each ob In dgv.SelectedRows
            dgv.Rows.Remove(ob)
        Next
    End Sub
    ''' <summary>
    ''' Toggles the Enabled state of the last TextBox beside the button, but only when id_dato
    ''' extracts a positive integer from its text. Otherwise it shows a message and leaves the box
    ''' unchanged.
    ''' </summary>
    Private Sub bt_activar_textbox(sender As Object, e As EventArgs)
        Dim _consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim btn As New Button
        btn = sender
        Dim txt As New TextBox
        For Each ctrl As Control In _consultas.ObtenerControles(Of TextBox)(btn.Parent)
            txt = ctrl
        Next
        Dim id_dato As String = _consultas.id_dato(txt.Text)
        If id_dato.Length = 0 Then
            MsgBox("No ha introducido un dato válido")
            Exit Sub
        End If
        If Integer.Parse(id_dato) <= 0 Then
            MsgBox("No ha introducido un dato válido")
            Exit Sub
        End If
        If txt.Enabled = True Then
            txt.Enabled = False
        Else
            txt.Enabled = True
        End If

    End Sub
End Class
