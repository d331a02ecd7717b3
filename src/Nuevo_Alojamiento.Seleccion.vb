' Builds two sections of an accommodation booking form at runtime and handles the buttons placed
' in them. Two builder functions return TableLayoutPanels of labels, text boxes, date pickers,
' check boxes and buttons made by ConsultasCaptador.nuevo_objeto, and attach handlers that live
' elsewhere in the class. Four selection handlers share one pattern: take the last TextBox beside
' the clicked button, split its text with id_dato and nombre_dato, and copy the name and code into
' text boxes with fixed names inside a known group box. One of them also adds the chosen person to
' a grid, once per code. Every method builds its own ConsultasCaptador from the form's id_asunto_,
' _auth_id and id_cliente_ fields.
Partial Public Class Nuevo_Alojamiento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns a panel with three label and multiline text box pairs for internal, hotel and
    ''' transport notes. The controls always go in rows 0 to 2 and columns 0 and 1, so callers are
    ''' expected to pass at least 2 columns and 3 rows. col and fila only set the grid size and its
    ''' styles.
    ''' </summary>
    Public Function anadir_tlp_observaciones_reserva(col As Integer, fila As Integer) As TableLayoutPanel
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tlp As New TableLayoutPanel
        tlp.Location = New Point(1, 1)
        tlp.Name = "tlp_observaciones"
        tlp.ColumnCount = col
        tlp.RowCount = fila
        tlp.AutoSize = True
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i As Integer = 0 To tlp.RowCount - 1
            ' VB "/" gives a Double, so with fila = 3 each row gets about 0.333. Percent styles
            ' are shared in proportion, so the rows split the height equally whatever the total.
            tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp.RowCount))
        Next

        For i As Integer = 0 To tlp.ColumnCount - 1
            ' Column 0 holds the labels at a fixed 80 pixels. Every other column gets an equal
            ' weight of 1, so the text boxes share whatever width is left.
            If i = 0 Then
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 80))
            Else
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1))
            End If
        Next

        tlp.Dock = DockStyle.Fill

        Dim lb_observaciones_internas As New Label
        Dim tb_observaciones_internas As New TextBox

        ' Judging by the variables they are assigned to, type code 4 yields a Label and 2 a
        ' TextBox. Elsewhere, 3 is used for a DateTimePicker, 6 for a CheckBox and 5 for a Button.
        lb_observaciones_internas = c.nuevo_objeto(4, "lb_observaciones_internas", "Interenas", "")
        tb_observaciones_internas = c.nuevo_objeto(2, "tb_observaciones_internas", "", "")
        tb_observaciones_internas.Multiline = True

        Dim lb_observaciones_hotel As New Label
        Dim tb_observaciones_hotel As New TextBox

        lb_observaciones_hotel = c.nuevo_objeto(4, "lb_observaciones_hotel", "Texto Hotel", "")
        tb_observaciones_hotel = c.nuevo_objeto(2, "tb_observaciones_hotel", "", "")
        tb_observaciones_hotel.Multiline = True

        Dim lb_observaciones_transporte As New Label
        Dim tb_observaciones_transporte As New TextBox

        lb_observaciones_transporte = c.nuevo_objeto(4, "lb_observaciones_transporte", "Transporte", "")
        tb_observaciones_transporte = c.nuevo_objeto(2, "tb_observaciones_transporte", "", "")
        tb_observaciones_transporte.Multiline = True

        tlp.Controls.Add(lb_observaciones_internas, 0, 0)
        tlp.Controls.Add(tb_observaciones_internas, 1, 0)

        tlp.Controls.Add(lb_observaciones_hotel, 0, 1)
        tlp.Controls.Add(tb_observaciones_hotel, 1, 1)

        tlp.Controls.Add(lb_observaciones_transporte, 0, 2)
        tlp.Controls.Add(tb_observaciones_transporte, 1, 2)

        Return tlp
    End Function

    ''' <summary>
    ''' Returns the transport grid. The placements use columns 0 to 5 and rows 0 to 3. Row 0 holds
    ''' the trip number. Row 1 holds the round trip check box over columns 0 and 1, the origin and
    ''' destination headings, and the link check box over columns 4 and 5. Row 2 is the outbound
    ''' leg. Row 3 is the return leg. The two action buttons sit in columns 4 and 5 and span rows 2
    ''' and 3.
    ''' </summary>
    Public Function anadir_tlp_datos_transporte(col As Integer, fila As Integer) As TableLayoutPanel
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tlp As New TableLayoutPanel
        tlp.Location = New Point(1, 1)
        tlp.Name = "tlp_datos_transporte"
        tlp.ColumnCount = col
        tlp.RowCount = fila
        tlp.Padding = New Padding(1, 1, 1, 1)
        tlp.Margin = New Padding(0)
        tlp.AutoSize = True
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i As Integer = 0 To tlp.RowCount - 1
            tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp.RowCount))
        Next

        For i As Integer = 0 To tlp.ColumnCount - 1
            ' With col = 6 the weights are 0.1, 0.15, 0.25, 0.25, 0.1, 0.15, which add up to 1.0.
            ' The origin and destination text columns 2 and 3 therefore each get a quarter of the
            ' width.
            If i = 5 Or i = 1 Then ' calendario ida dentro de tlp
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.15))
            ElseIf i = 0 Or i = 4 Then
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.1))
            Else
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.25))
            End If
        Next

        tlp.Dock = DockStyle.Fill

        Dim lb_origen As New Label
        Dim lb_destino As New Label

        lb_origen = c.nuevo_objeto(4, "lb_origen", "Origen", "")
        lb_destino = c.nuevo_objeto(4, "lb_destino", "Destino", "")


        Dim tb_origen_ida As New TextBox
        Dim tb_destino_ida As New TextBox

        tb_origen_ida = c.nuevo_objeto(2, "tb_origen_ida", "", "")
        tb_destino_ida = c.nuevo_objeto(2, "tb_destino_ida", "", "")

        ' Every edit to either outbound place text box raises textos_vuelta.
        AddHandler tb_origen_ida.TextChanged, AddressOf textos_vuelta
        AddHandler tb_destino_ida.TextChanged, AddressOf textos_vuelta

        Dim tb_origen_vuelta As New TextBox
        Dim tb_destino_vuelta As New TextBox

        tb_origen_vuelta = c.nuevo_objeto(2, "tb_origen_vuelta", "", "")
        tb_destino_vuelta = c.nuevo_objeto(2, "tb_destino_vuelta", "", "")
        ' The return place boxes start hidden and disabled, as do lb_vuelta and dtp_vuelta below.
        ' Nothing in this method shows them again; the round trip check box is wired to
        ' activar_vuelta_.
        tb_origen_vuelta.Visible = False
        tb_destino_vuelta.Visible = False
        tb_origen_vuelta.Enabled = False
        tb_destino_vuelta.Enabled = False

        Dim lb_num_viaje As New Label
        Dim tb_num_viaje As New TextBox
        lb_num_viaje = c.nuevo_objeto(4, "lb_num_viaje", "Nº viaje", "")
        tb_num_viaje = c.nuevo_objeto(2, "tb_num_viaje", "", "")
        ' Disabling the box stops the user from typing in it. Text set from code still raises
        ' TextChanged, which goes to tb_num_viaje_TextChanged.
        tb_num_viaje.Enabled = False
        AddHandler tb_num_viaje.TextChanged, AddressOf tb_num_viaje_TextChanged


        Dim lb_localizador As New Label
        Dim tb_localizador As New TextBox
        lb_localizador = c.nuevo_objeto(4, "lb_localizador", "Nº Factura", "")
        lb_localizador.TextAlign = ContentAlignment.MiddleRight
        tb_localizador = c.nuevo_objeto(2, "tb_localizador", "", "")


        Dim lb_precio As New Label
        Dim tb_precio As New TextBox
        lb_precio = c.nuevo_objeto(4, "lb_precio", "Precio", "")
        lb_precio.TextAlign = ContentAlignment.MiddleRight
        tb_precio = c.nuevo_objeto(2, "tb_precio", "", "")

        Dim lb_destino_obra As New Label
        Dim tb_destino_obra As New TextBox

        lb_destino_obra = c.nuevo_objeto(4, "lb_destino_obra", "Destino obra", "")
        tb_destino_obra = c.nuevo_objeto(2, "tb_destino_obra", "", "")

        Dim dtp_ida As New DateTimePicker
        Dim lb_ida As New Label

        lb_ida = c.nuevo_objeto(4, "lb_ida", "Ida", "")
        dtp_ida = c.nuevo_objeto(3, "dtp_ida", "", "")
        AddHandler dtp_ida.MouseDown, AddressOf dtp_MouseDown

        Dim dtp_vuelta As New DateTimePicker
        Dim lb_vuelta As New Label

        lb_vuelta = c.nuevo_objeto(4, "lb_vuelta", "Vuelta", "")
        dtp_vuelta = c.nuevo_objeto(3, "dtp_vuelta", "", "")
        AddHandler dtp_vuelta.MouseDown, AddressOf dtp_MouseDown
        lb_vuelta.Visible = False
        dtp_vuelta.Visible = False

        Dim ck_ida_vuelta As New CheckBox
        Dim ck_vincular_reserva As New CheckBox
        ck_ida_vuelta = c.nuevo_objeto(6, "ck_ida_vuelta", "Ida-Vuenta", "")
        ck_ida_vuelta.TextAlign = ContentAlignment.MiddleLeft
        AddHandler ck_ida_vuelta.CheckedChanged, AddressOf activar_vuelta_

        ' The control's Name is "ck_vincular_alojamiento", not the variable name, so any lookup by
        ' name must use that string.
        ck_vincular_reserva = c.nuevo_objeto(6, "ck_vincular_alojamiento", "Vincular con Alojam", "")
        ck_vincular_reserva.RightToLeft = RightToLeft.Yes
        ck_vincular_reserva.TextAlign = ContentAlignment.MiddleLeft

        Dim bt_generar_viaje As New Button
        ' The fourth argument is descriptive text. The tooltip loop at the end shows each button's
        ' Tag, so this text appears as a tooltip only if nuevo_objeto stores it there.
        bt_generar_viaje = c.nuevo_objeto(5, "bt_generar_viaje", "", "Crea un nuevo viaje en la bbdd")
        Dim img_g As String = "checkverde"
        ' ResourceManager.GetObject returns Nothing for an unknown resource name, and the button
        ' is then left without an image.
        bt_generar_viaje.BackgroundImage = My.Resources.ResourceManager.GetObject(img_g)
        bt_generar_viaje.BackgroundImageLayout = ImageLayout.Zoom
        bt_generar_viaje.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_generar_viaje.Click, AddressOf bt_generar_viaje_Click

        Dim bt_modificar_viaje As New Button
        ' No Click handler is attached to this button here, unlike bt_generar_viaje.
        bt_modificar_viaje = c.nuevo_objeto(5, "bt_modificar_viaje", "", "Modifica el viaje seleccionado")
        Dim img As String = "actualizar1"
        bt_modificar_viaje.BackgroundImage = My.Resources.ResourceManager.GetObject(img)
        bt_modificar_viaje.BackgroundImageLayout = ImageLayout.Zoom
        bt_modificar_viaje.TextImageRelation = TextImageRelation.ImageAboveText


        tlp.Controls.Add(lb_num_viaje, 0, 0)
        tlp.Controls.Add(tb_num_viaje, 1, 0)

        tlp.Controls.Add(ck_ida_vuelta, 0, 1)
        tlp.SetColumnSpan(ck_ida_vuelta, 2)
        tlp.Controls.Add(lb_origen, 2, 1)
        tlp.Controls.Add(lb_destino, 3, 1)

        tlp.Controls.Add(lb_ida, 0, 2)
        tlp.Controls.Add(dtp_ida, 1, 2)
        tlp.Controls.Add(tb_origen_ida, 2, 2)
        tlp.Controls.Add(tb_destino_ida, 3, 2)

        tlp.Controls.Add(lb_vuelta, 0, 3)
        tlp.Controls.Add(dtp_vuelta, 1, 3)
        tlp.Controls.Add(tb_origen_vuelta, 2, 3)
        tlp.Controls.Add(tb_destino_vuelta, 3, 3)

        tlp.Controls.Add(ck_vincular_reserva, 4, 1)
        tlp.SetColumnSpan(ck_vincular_reserva, 2)

        tlp.Controls.Add(bt_generar_viaje, 5, 2)
        tlp.SetRowSpan(bt_generar_viaje, 2)

        tlp.Controls.Add(bt_modificar_viaje, 4, 2)
        tlp.SetRowSpan(bt_modificar_viaje, 2)

        Dim tt As New ToolTip

        ' One ToolTip object serves every button found in the panel, and each button's tooltip
        ' text is its own Tag.
        For Each ctl As Control In c.ObtenerControles(Of Button)(tlp)
            Dim bt As New Button
            bt = ctl
            tt.SetToolTip(bt, bt.Tag)
        Next

        Return tlp
    End Function

    ''' <summary>
    ''' Click handler for choosing an employee. The loop keeps only the last TextBox that
    ''' ObtenerControles returns for the button's parent, so that box is taken as the search field.
    ''' If none is found, the freshly created empty TextBox is read instead.
    ''' </summary>
    Private Sub bt_seleccionar_empleado_(sender As Object, e As EventArgs)
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim bt As New Button, tb As New TextBox
        bt = sender

        For Each tx In c.ObtenerControles(Of TextBox)(bt.Parent)
            tb = tx
        Next

        Dim id As String = c.id_dato(tb.Text)
        ' The method stops if either id_dato or nombre_dato yields an empty string, and the target
        ' fields are then left unchanged.
        If id = "" Then
            Exit Sub
        End If

        Dim nombre As String = c.nombre_dato(tb.Text)
        If nombre = "" Then
            Exit Sub
        End If

        Dim tb_n As New TextBox
        Dim tb_c As New TextBox

        ' The targets are found by exact Name inside gb_datos_reserva_hotel. If a name is missing,
        ' its value goes into a TextBox that is not on the form, so nothing visible changes and no
        ' error is raised.
        For Each tx In c.ObtenerControles(Of TextBox)(gb_datos_reserva_hotel)
            If tx.Name = "tb_empleado_seleccionado" Then
                tb_n = tx
            ElseIf tx.Name = "tb_cod_empleado_seleccionado" Then
                tb_c = tx
            End If
        Next

        tb_n.Text = nombre
        tb_c.Text = id
    End Sub

    ''' <summary>
    ''' Same flow as bt_seleccionar_empleado_, but the name and code go to tb_solicitante and
    ''' tb_cod_solicitante inside gb_Solicitante.
    ''' </summary>
    Private Sub bt_seleccionar_solicitante_(sender As Object, e As EventArgs)
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim bt As New Button, tb As New TextBox
        bt = sender

        For Each tx In c.ObtenerControles(Of TextBox)(bt.Parent)
            tb = tx
        Next

        Dim id As String = c.id_dato(tb.Text)
        If id = "" Then
            Exit Sub
        End If

        Dim nombre As String = c.nombre_dato(tb.Text)
        If nombre = "" Then
            Exit Sub
        End If

        Dim tb_n As New TextBox
        Dim tb_c As New TextBox

        For Each tx In c.ObtenerControles(Of TextBox)(gb_Solicitante)
            If tx.Name = "tb_solicitante" Then
                tb_n = tx
            ElseIf tx.Name = "tb_cod_solicitante" Then
                tb_c = tx
            End If
        Next

        tb_n.Text = nombre
        tb_c.Text = id
    End Sub

    ''' <summary>
    ''' Fills the selected employee fields like bt_seleccionar_empleado_ and then adds the employee
    ''' to the shared grid in gb_multiple. The button name without "bt_" is the booking type, and it
    ''' is compared with the grid name without "dtg_".
    ''' </summary>
    Private Sub bt_seleccionar_empleado_multiple_compartido_(sender As Object, e As EventArgs)
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim bt As New Button, name_bt As String
        bt = sender
        name_bt = bt.Name
        Dim tb As New TextBox

        For Each tx In c.ObtenerControles(Of TextBox)(bt.Parent)
            tb = tx
        Next

        Dim id As String = c.id_dato(tb.Text)
        If id = "" Then
            Exit Sub
        End If

        Dim nombre As String = c.nombre_dato(tb.Text)
        If nombre = "" Then
            Exit Sub
        End If

        Dim tb_n As New TextBox
        Dim tb_c As New TextBox

        For Each tx In c.ObtenerControles(Of TextBox)(gb_datos_reserva_hotel)
            If tx.Name = "tb_empleado_seleccionado" Then
                tb_n = tx
            ElseIf tx.Name = "tb_cod_empleado_seleccionado" Then
                tb_c = tx
            End If
        Next

        tb_n.Text = nombre
        tb_c.Text = id

        ' The grid starts as Nothing so the check below can tell whether gb_multiple already holds
        ' one. If it holds several, the last one is used.
        Dim dtg As New DataGridView
        dtg = Nothing
        For Each dt In c.ObtenerControles(Of DataGridView)(gb_multiple)
            dtg = dt
        Next

        ' With no grid yet, crear_dtg_multiple receives the type taken from the button name, and
        ' the grid is read back from the panel it returns.
        If IsNothing(dtg) Then
            Dim tlp As New TableLayoutPanel
            tlp = crear_dtg_multiple(name_bt.Replace("bt_", ""))
            For Each dt In c.ObtenerControles(Of DataGridView)(tlp)
                dtg = dt
            Next
        End If

        ' Example: pressing bt_X while the grid is dtg_Y asks whether to switch. Yes renames the
        ' grid to dtg_X and sets the group box caption to X. No stops before any row is added, but
        ' the employee name and code fields above have already been filled.
        If dtg.Name.Replace("dtg_", "") <> name_bt.Replace("bt_", "") Then
            If MsgBox("Estaba generando una reserva " & dtg.Name.Replace("dtg_", "") & " y ha pulsado la opción " & name_bt.Replace("bt_", "") & ". ¿Quiere cambiar el tipo de reserva? ", vbYesNo) = vbYes Then
                dtg.Name = "dtg_" & name_bt.Replace("bt_", "")
                name_bt = "bt_" & dtg.Name.Replace("dtg_", "")
                gb_multiple.Text = name_bt.Replace("bt_", "")
            Else
                MsgBox("Proceso cancelado")
                Exit Sub
            End If
        End If

        ' Rows.Add(id, nombre) expects the code and name to be the first two columns. Duplicates
        ' are detected through the "codigo" column.
        Dim lista_codigos As New ArrayList
        If dtg.Rows.Count = 0 Then
            dtg.Rows.Add(id, nombre)
            ' Turning off AllowUserToAddRows removes the blank new-row line, so the grid lists
            ' only the people who were chosen.
            dtg.AllowUserToAddRows = False
        Else
            For Each fila As DataGridViewRow In dtg.Rows
                ' ArrayList.Contains compares with Equals, so the id is found only when the cell
                ' holds an equal String. Clicking again for the same person therefore adds no
                ' second row.
                If Not lista_codigos.Contains(fila.Cells("codigo").Value) Then
                    lista_codigos.Add(fila.Cells("codigo").Value)
                End If
            Next
            If Not lista_codigos.Contains(id) Then
                dtg.Rows.Add(id, nombre)
                dtg.AllowUserToAddRows = False
            End If
        End If
        lista_codigos = Nothing
    End Sub

    ''' <summary>
    ''' Same flow as bt_seleccionar_empleado_, but the hotel name and id go to tb_hotel_seleccionado
    ''' and tb_id_hotel_seleccionado inside gb_regimen_alojamiento.
    ''' </summary>
    Private Sub bt_seleccionar_hotel_(sender As Object, e As EventArgs)
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim bt As New Button, tb As New TextBox
        bt = sender

        For Each tx In c.ObtenerControles(Of TextBox)(bt.Parent)
            tb = tx
        Next

        Dim id As String = c.id_dato(tb.Text)
        If id = "" Then
            Exit Sub
        End If

        Dim nombre As String = c.nombre_dato(tb.Text)
        If nombre = "" Then
            Exit Sub
        End If

        Dim tb_n As New TextBox
        Dim tb_c As New TextBox

        For Each tx In c.ObtenerControles(Of TextBox)(gb_regimen_alojamiento)
            If tx.Name = "tb_hotel_seleccionado" Then
                tb_n = tx
            ElseIf tx.Name = "tb_id_hotel_seleccionado" Then
                tb_c = tx
            End If
        Next

        tb_n.Text = nombre
        tb_c.Text = id
    End Sub

    ''' <summary>
    ''' Handler on a TextBox holding a hotel id. It loads that hotel's room types into the
    ''' cb_tipo_habitacion combo that shares the TextBox's parent.
    ''' </summary>
    Private Sub cargar_tipos_habitacion(sender As Object, e As EventArgs)
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tb As New TextBox
        tb = sender

        If tb.Text.Length = 0 Then
            Exit Sub
        End If

        ' Integer.Parse throws on any text that is not a whole number after trimming, for example
        ' letters. Empty text is already filtered out above.
        Dim id As Integer = Integer.Parse(tb.Text.Trim)

        ' The query keeps only room types whose f_eliminar is NULL. Because of the LEFT JOIN, a
        ' type with no matching pax row still appears, with a NULL code.
        Dim dt As DataTable = c.consulta_datatable("SELECT th.cod_tipo_habitacion_pax as cod_tipo_habitacion, t.id_tipo_habitacion FROM cptcn_tipos_habitacion as t 
LEFT JOIN cptcn_tipos_habitacion_pax as th ON th.id_tipo_habitacion_pax=t.id_tipo_habitacion_pax
WHERE t.f_eliminar IS NULL AND t.id_hotel = " & id)

        Dim combo As New ComboBox

        ' If no combo with that name is found, the rows are loaded into a ComboBox that is not on
        ' the form.
        For Each cb In c.ObtenerControles(Of ComboBox)(tb.Parent)
            If cb.Name = "cb_tipo_habitacion" Then
                combo = cb
            End If
        Next

        ' The column names are passed in this order: cod_tipo_habitacion, then id_tipo_habitacion.
        combo = c.cargar_combobox(combo, dt, "cod_tipo_habitacion", "id_tipo_habitacion")
    End Sub

    ''' <summary>
    ''' Resets the text of text boxes and combos, unchecks check boxes and sets date pickers to the
    ''' current time, all among the controls ObtenerControles finds in gb. Returns True when gb has
    ''' at least one direct child control. It returns False, and changes nothing, when gb is empty.
    ''' </summary>
    Public Function limpiar_gb(gb As GroupBox) As Boolean
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim resultado As Boolean = False

        If gb.Controls.Count > 0 Then
            For Each tx In c.ObtenerControles(Of TextBox)(gb)
                Dim tb As New TextBox
                tb = tx
                tb.ResetText()
            Next

            For Each cb In c.ObtenerControles(Of ComboBox)(gb)
                Dim co As New ComboBox
                co = cb
                co.ResetText()
            Next

            For Each ch In c.ObtenerControles(Of CheckBox)(gb)
                Dim ck As New CheckBox
                ck = ch
                ck.Checked = False
            Next

            For Each de In c.ObtenerControles(Of DateTimePicker)(gb)
                Dim dt As New DateTimePicker
                dt = de
                dt.Value = Now
            Next

            resultado = True
        End If 'Fin if tiene controle
        Return resultado
    End Function

    ''' <summary>
    ''' Click handler that clears the group box gb_padre finds for the clicked button. The Boolean
    ''' result of limpiar_gb is not read.
    ''' </summary>
    Private Sub limpiar_groupbox_(sender As Object, e As EventArgs)
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim bt As New Button
        bt = sender
        Dim gb As New GroupBox
        gb = c.gb_padre(bt)

        Dim falg As Boolean = limpiar_gb(gb)
    End Sub

End Class
