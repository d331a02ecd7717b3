' Partial form class that checks whether an employee's requested stay dates fall into a free gap
' between their existing hotel reservations, and manages the grids that feed the lodging form.
' formato_dtg attaches a CellDoubleClick handler and a DataBindingComplete colouring handler to a
' grid, chosen by a numeric id. The two tab builders, Cargar_TpListViajes and
' Cargar_TpListReservas, create a dgv_paginado control, find the DataGridView nested inside it,
' and pass that grid to formato_dtg with id 1 or 4. A double click then runs empleado_hotel, which
' copies the employee from the clicked row into the form's employee text boxes and date pickers,
' or into dgv_alojamiento_multiple when multiple or compartido equals 1. hoteles loads the clicked
' hotel into the hotel text boxes and its room types into cb_tipo_habitacion.
Partial Public Class Alojamientos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False when the range inicio–fin fits inside a free gap between the employee's stays,
    ''' and True when no gap fits. Each gap runs from one stay's checkout to the next stay's
    ''' checkin. Example: with stays 10–15 and 20–25, the request 15–20 fits the gap 15..20, so the
    ''' result is False. The request 14–18 fits no gap, so the result is True. With no stays at all,
    ''' the single gap runs from 2000-01-01 to 2100-12-31.
    ''' </summary>
    Public Function tiene_reserva_hotel(cod_empleado As Integer, id_hotel_reserva As Integer, inicio As String, fin As String) As Boolean
        Dim consult As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim resultado As Boolean = True
        Dim listado_estancias As New DataTable

        Dim Sql_reserva_actual As String = ""
        ' Passing -1 skips this filter. Any other value leaves that reservation out of the query,
        ' so its own dates never count as a clash with the range being checked.
        If id_hotel_reserva <> -1 Then
            Sql_reserva_actual = " AND id_hotel_reserva <> " & id_hotel_reserva
        End If

        listado_estancias = consult.consulta_datatable("SELECT checkin, checkout FROM cptcn_hotel_reservas WHERE f_eliminar IS NULL AND f_anular IS NULL AND cod_empleado = " & cod_empleado & Sql_reserva_actual & " ORDER BY checkin ASC")
        ' Lower and upper sentinels for the first and last gap. A requested range outside
        ' 2000-01-01..2100-12-31 can never fit, so it returns True.
        Dim ultimo_checkout As String = "2000-01-01"
        Dim siguiente_checkin As String = "2100-12-31"

        ' The loop runs Rows.Count + 1 times: pass i checks the gap that ends at row i's checkin,
        ' and the extra pass checks the open gap after the last checkout. The rows arrive sorted
        ' by checkin, which is what makes consecutive rows form the gaps.
        For i = 0 To listado_estancias.Rows.Count Step 1

            If i = listado_estancias.Rows.Count Then
                siguiente_checkin = "2100-12-31"
            Else
                siguiente_checkin = listado_estancias.Rows(i)("checkin")
            End If

            ' The stored dates are read into Strings and re-parsed with Date.Parse, so they must
            ' be in a format the current culture can parse. Otherwise a FormatException leaves the
            ' function.
            Dim checkin_g As Integer = Date.Compare(Date.Parse(inicio), Date.Parse(ultimo_checkout))
            Dim checkin_m As Integer = Date.Compare(Date.Parse(inicio), Date.Parse(siguiente_checkin))
            Dim checkout_g As Integer = Date.Compare(Date.Parse(fin), Date.Parse(ultimo_checkout))
            Dim checkout_m As Integer = Date.Compare(Date.Parse(fin), Date.Parse(siguiente_checkin))

            ' The range fits when inicio >= previous checkout, inicio < next checkin, fin <= next
            ' checkin and fin > previous checkout. A stay may therefore start on the day another
            ' ends, and end on the day the next one starts.
            If ((checkin_g = 0 Or checkin_g = 1) And checkin_m = -1 And ((checkout_m = -1 Or checkout_m = 0) And checkout_g = 1)) Then
                resultado = False
            End If

            If resultado = False Then
                Exit For
            End If

            ' On the final pass no row exists, so this reset has no effect because the loop ends
            ' right after it.
            If i = listado_estancias.Rows.Count Then
                ultimo_checkout = "2000-01-01"
            Else
                ultimo_checkout = listado_estancias.Rows(i)("checkout")
            End If

        Next
        Return resultado
    End Function
#Region "Funciones datagridview"
    ''' <summary>
    ''' id 1 and 3 both open empleado_hotel on double click and differ only in colouring; 2 opens
    ''' hoteles and 4 opens recuperar_reserva. Any other id attaches nothing. AddHandler stacks, so
    ''' calling this twice on the same grid runs each handler twice per event.
    ''' </summary>
    Sub formato_dtg(id_ As Integer, dtg As DataGridView)
        Select Case id_
            Case 1 'Honorarios
                AddHandler dtg.CellDoubleClick, AddressOf empleado_hotel
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_solo_alternar_color_filas
            Case 2
                AddHandler dtg.CellDoubleClick, AddressOf hoteles
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_solo_alternar_color_filas

            Case 3
                AddHandler dtg.CellDoubleClick, AddressOf empleado_hotel
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_alojamiento

            Case 4
                AddHandler dtg.CellDoubleClick, AddressOf recuperar_reserva
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_listado_reservas

        End Select
    End Sub
    Sub empleado_hotel(sender As DataGridView, e As DataGridViewCellEventArgs)
        Dim dtg As New DataGridView
        dtg = sender
        ' A double click on the header row gives RowIndex -1 and is ignored.
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        ' The confirmation check only runs when the grid has an Aloj_confirmado column. A DBNull
        ' value counts as 0, and any value above 0 stops the assignment.
        For Each c As DataGridViewColumn In dtg.Columns
            If c.HeaderText = "Aloj_confirmado" Then
                If IIf(IsDBNull(dtg.Rows(e.RowIndex).Cells("Aloj_confirmado").Value), 0, dtg.Rows(e.RowIndex).Cells("Aloj_confirmado").Value) > 0 Then
                    MsgBox("El empleado ya tiene un alojamiento asignado. Proceso cancelado")
                    Exit Sub
                End If
            End If
        Next
        Dim cod_ As Integer = dtg.Rows(e.RowIndex).Cells("codigo").Value
        Dim nombre_ As String = dtg.Rows(e.RowIndex).Cells("nombre").Value

        Dim existe_mas_de_una_vez As New ArrayList

        ' In multiple or shared mode the employee is appended to dgv_alojamiento_multiple.
        ' Otherwise the employee fills the single-employee fields.
        If multiple = 1 Or compartido = 1 Then
            ' When the list is empty the employee is added here first. The loop below then finds
            ' that code, so the check at 99 does not add the employee a second time.
            If dgv_alojamiento_multiple.Rows.Count = 0 Then
                dgv_alojamiento_multiple.Rows.Add(cod_, nombre_)
                dgv_alojamiento_multiple.AllowUserToAddRows = False
            End If
            ' Collects the distinct codes already listed, so the same employee code never appears
            ' twice in the multiple list.
            For Each row As DataGridViewRow In dgv_alojamiento_multiple.Rows
                If existe_mas_de_una_vez.Contains(row.Cells("codigo").Value) = False Then
                    existe_mas_de_una_vez.Add(row.Cells("codigo").Value)
                End If
            Next

            If existe_mas_de_una_vez.Contains(cod_) = False Then
                dgv_alojamiento_multiple.Rows.Add(cod_, nombre_)
                dgv_alojamiento_multiple.AllowUserToAddRows = False
            End If
            existe_mas_de_una_vez = Nothing
        Else
            tbEmpleado.Text = nombre_
            tbCod_empleado.Text = cod_
            ' Dates and the requested hotel number are copied only when the source grid has those
            ' columns, so grids without them just leave those controls unchanged.
            For Each c As DataGridViewColumn In dtg.Columns
                If c.HeaderText = "inicio_aloj" Then
                    dtp_checkin.Value = dtg.Rows(e.RowIndex).Cells("inicio_aloj").Value
                ElseIf c.HeaderText = "fin_aloj" Then
                    dtp_checkout.Value = dtg.Rows(e.RowIndex).Cells("fin_aloj").Value
                ElseIf c.HeaderText = "Numero" Then
                    tb_id_hotel_requerido.Text = dtg.Rows(e.RowIndex).Cells("Numero").Value
                End If
            Next
            datos_empleado(cod_)

        End If

    End Sub
    ''' <summary>
    ''' Ignores header clicks, then fills the hotel fields from the clicked row and reloads
    ''' everything that depends on that hotel.
    ''' </summary>
    Sub hoteles(sender As DataGridView, e As DataGridViewCellEventArgs)
        Dim dtg As New DataGridView
        dtg = sender
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        Dim id_hotel_ As Integer = dtg.Rows(e.RowIndex).Cells("id_hotel").Value
        Dim cod_hotel As String = dtg.Rows(e.RowIndex).Cells("cod_hotel").Value

        tbHotel.Text = cod_hotel
        tbId_hotel.Text = id_hotel_

        Dim tipos_habitacion As New DataTable

        ' Room types of that hotel that are not deleted, joined to their pax code. The LEFT JOIN
        ' keeps a type without a matching pax row, with a null code.
        tipos_habitacion = consulta_datatable("SELECT th.cod_tipo_habitacion_pax as cod_tipo_habitacion, t.id_tipo_habitacion FROM cptcn_tipos_habitacion as t 
LEFT JOIN cptcn_tipos_habitacion_pax as th ON th.id_tipo_habitacion_pax=t.id_tipo_habitacion_pax
WHERE t.f_eliminar IS NULL AND t.id_hotel = " & id_hotel_)
        cargar_combobox(cb_tipo_habitacion, tipos_habitacion, "cod_tipo_habitacion", "id_tipo_habitacion")

        datos_hotel(id_hotel_)
        datos_pestaña_hotel(id_hotel_)

    End Sub
    Sub dgv_DataBindingComplete_solo_alternar_color_filas(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            For Each row As DataGridViewRow In sender.Rows
                ' Stripes rows by the last digit of the row index; the commas in the string never
                ' match a digit. Example: index 20 ends in "0" and gets LightGray, while index 13
                ' ends in "3" and gets WhiteSmoke. Any exception is swallowed, so colouring stops
                ' silently at the failing row.
                If "0,2,4,6,8".Contains(row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Sub dgv_DataBindingComplete_alojamiento(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            For Each row As DataGridViewRow In sender.Rows
                If "0,2,4,6,8".Contains(row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
                ' A confirmed row (value 1) is painted PaleGreen over the stripe; DBNull counts as
                ' unconfirmed. If the grid lacks this column, the exception ends the loop at the
                ' first row.
                Dim confirmado As Integer = IIf(IsDBNull(row.Cells("Aloj_confirmado").Value), 0, row.Cells("Aloj_confirmado").Value)
                If confirmado = 1 Then
                    row.DefaultCellStyle.BackColor = Color.PaleGreen
                End If

            Next
        Catch ex As Exception
        End Try
    End Sub
    Sub dgv_DataBindingComplete_listado_reservas(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Dim dtg As New DataGridView
        dtg = sender
        Try
            dtg.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            dtg.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            For Each row As DataGridViewRow In dtg.Rows
                If "0,2,4,6,8".Contains(row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If

                ' A row tied to a selection process, meaning a non-empty code, is painted
                ' PaleGoldenrod over the stripe.
                Dim cod_proceso_Seleccion As String = IIf(IsDBNull(row.Cells("cod_proceso_seleccion").Value), "", row.Cells("cod_proceso_seleccion").Value)

                If cod_proceso_Seleccion.Length > 0 Then
                    row.DefaultCellStyle.BackColor = Color.PaleGoldenrod
                End If

                ' The status colour is set on the Estado cell's own style, so it shows on top of
                ' the row colour chosen above.
                If row.Cells("Estado").Value = "ANULADO" Then
                    row.Cells("Estado").Style.BackColor = Color.LightSkyBlue
                ElseIf row.Cells("Estado").Value = "CHECKOUT" Then
                    row.Cells("Estado").Style.BackColor = Color.Moccasin
                ElseIf row.Cells("Estado").Value = "CHECKIN" Then
                    row.Cells("Estado").Style.BackColor = Color.PaleGreen
                End If


            Next
            ' Runs inside the same Try as the row loop, so an exception while colouring rows also
            ' skips this date formatting and the ReadOnly changes. Only checkin, checkout and
            ' observaciones are made editable.
            For Each c As DataGridViewColumn In dtg.Columns
                Select Case c.Name
                    Case "checkin"
                        c.DefaultCellStyle.Format = "dd-MM-yyyy"
                        c.ReadOnly = False
                    Case "checkout"
                        c.DefaultCellStyle.Format = "dd-MM-yyyy"
                        c.ReadOnly = False
                    Case "f_solicitud"
                        c.DefaultCellStyle.Format = "dd-MM-yyyy"
                    Case "fecha_solicita"
                        c.DefaultCellStyle.Format = "dd-MM-yyyy HH:mm"
                    Case "f_anular"
                        c.DefaultCellStyle.Format = "dd-MM-yyyy HH:mm"
                    Case "observaciones"
                        c.ReadOnly = False
                End Select
            Next
        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Pestaña Solicitudes Hotel Alojamientos"

    ''' <summary>
    ''' Builds the trips tab as a 2×2 layout: row 0 is left empty, and row 1 holds the paginated
    ''' employee list spanning both columns. Percent styles act as proportions, so 0.9/0.1 gives a 9
    ''' to 1 split.
    ''' </summary>
    Private Sub Cargar_TpListViajes()

        Dim consult As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim tlp_head As New TableLayoutPanel
        tlp_head.Location = New Point(1, 1)
        tlp_head.Name = TpListViajes.Name & "_reservas"
        tlp_head.ColumnCount = 2
        tlp_head.RowCount = 2
        tlp_head.AutoSize = True
        tlp_head.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For columna = 0 To tlp_head.ColumnCount - 1 Step 1
            If columna = 0 Then
                tlp_head.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.9))
            Else
                tlp_head.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.1))
            End If
        Next
        For fila = 0 To tlp_head.RowCount - 1 Step 1
            If fila = 0 Then
                tlp_head.RowStyles.Add(New RowStyle(SizeType.Percent, 0.2))
            Else
                tlp_head.RowStyles.Add(New RowStyle(SizeType.Percent, 0.8))
            End If
        Next

        tlp_head.Dock = DockStyle.Fill

        ' The third argument to GetEmpleados_Reservas_alojamiento is empty here, while the
        ' reservations tab passes a LIMIT 500 clause.
        Dim dgv_paginado_viajes As New dgv_paginado(consult.GetEmpleados_Reservas_alojamiento("", "", ""), 5, 0)

        dgv_paginado_viajes.Dock = DockStyle.Fill
        dgv_paginado_viajes.Location = New Point(1, 1)
        ' Searches only one level deep: DataGridViews placed directly in a TableLayoutPanel that
        ' is itself a direct child of the paginated control. Each of them gets formato_dtg id 1.
        For Each c As Control In dgv_paginado_viajes.Controls
            If TypeOf (c) Is TableLayoutPanel Then
                Dim tlp As TableLayoutPanel = c
                For Each t As Control In tlp.Controls
                    If TypeOf (t) Is DataGridView Then
                        Dim tdgv As DataGridView = t
                        formato_dtg(1, tdgv)
                    End If
                Next
            End If
        Next

        tlp_head.Controls.Add(dgv_paginado_viajes, 0, 1)
        tlp_head.SetColumnSpan(dgv_paginado_viajes, 2)
        TpListViajes.Controls.Add(tlp_head)
    End Sub
    ''' <summary>
    ''' Builds the reservations tab: a button and filter panel in row 0 (10%) and the paginated
    ''' reservation list in row 1 (90%), each spanning both columns.
    ''' </summary>
    Private Sub Cargar_TpListReservas()

        Dim consult As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim tlp_head As New TableLayoutPanel
        tlp_head.Location = New Point(1, 1)
        tlp_head.Name = TpListReservas.Name & "_reservas"
        tlp_head.ColumnCount = 2
        tlp_head.RowCount = 2
        tlp_head.AutoSize = True
        tlp_head.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For columna = 0 To tlp_head.ColumnCount - 1 Step 1
            If columna = 0 Then
                tlp_head.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.9))
            Else
                tlp_head.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.1))
            End If
        Next
        For fila = 0 To tlp_head.RowCount - 1 Step 1
            If fila = 0 Then
                tlp_head.RowStyles.Add(New RowStyle(SizeType.Percent, 0.1))
            Else
                tlp_head.RowStyles.Add(New RowStyle(SizeType.Percent, 0.9))
            End If
        Next

        tlp_head.Dock = DockStyle.Fill

        Dim tlp_botones As New TableLayoutPanel
        tlp_botones.Name = "tlp_Botones_lista_reservas"
        tlp_botones.ColumnCount = 6
        tlp_botones.RowCount = 2
        tlp_botones.AutoSize = True
        tlp_botones.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For columna = 0 To tlp_botones.ColumnCount - 1 Step 1
            tlp_botones.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp_botones.ColumnCount))
        Next
        ' The loop bound is tlp_head.RowCount, which happens to equal tlp_botones.RowCount (2). If
        ' either count changes, the number of row styles no longer matches the button panel.
        For fila = 0 To tlp_head.RowCount - 1 Step 1
            tlp_botones.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp_botones.RowCount))
        Next

        tlp_botones.Dock = DockStyle.Fill

        Dim bt_modificar As New Button
        bt_modificar = nuevo_objeto(5, "bt_Modificar", "Modificar Check In, Check out", 2)
        ' Modificar, Anular, SMS Anulado, Eliminar Reserva and Cambiar Delegación all share this
        ' one Click handler.
        AddHandler bt_modificar.Click, AddressOf eventos_listado_reservas

        tlp_botones.Controls.Add(bt_modificar, 0, 0)


        Dim bt_Anular_alojamiento As New Button
        bt_Anular_alojamiento = nuevo_objeto(5, "bt_Anular_alojamiento", "Anular", 1)
        AddHandler bt_Anular_alojamiento.Click, AddressOf eventos_listado_reservas

        tlp_botones.Controls.Add(bt_Anular_alojamiento, 1, 0)

        Dim bt_anular_sms As New Button
        bt_anular_sms = nuevo_objeto(5, "bt_sms_anulado", "SMS Anulado", 6)
        AddHandler bt_anular_sms.Click, AddressOf eventos_listado_reservas

        tlp_botones.Controls.Add(bt_anular_sms, 2, 0)

        Dim bt_restaurar As New Button
        bt_restaurar = nuevo_objeto(5, "bt_listado_completo", "Restaurar Listado", 3)

        AddHandler bt_restaurar.Click, AddressOf restaurar_listado_reservas

        tlp_botones.Controls.Add(bt_restaurar, 4, 0)

        Dim dtp_filtro_mensual As New DateTimePicker
        dtp_filtro_mensual = nuevo_objeto(3, "dtp_filtro_mensual", "", 5)

        ' Each change of the picker's text re-runs the monthly filter on the reservation list.
        AddHandler dtp_filtro_mensual.TextChanged, AddressOf filtro_mensual_listado_reservas

        tlp_botones.Controls.Add(dtp_filtro_mensual, 3, 0)

        Dim bt_eliminar_fila_reserva As New Button

        bt_eliminar_fila_reserva = nuevo_objeto(5, "bt_eliminar_reserva", "Eliminar Reserva", 4)

        AddHandler bt_eliminar_fila_reserva.Click, AddressOf eventos_listado_reservas

        tlp_botones.Controls.Add(bt_eliminar_fila_reserva, 5, 0)

        'fila 2

        Dim cb_camiar_delegacion As New ComboBox
        cb_camiar_delegacion = nuevo_objeto(1, "cb_camiar_delegacion", "", 7)
        ' Lists distinct delegations of companies 1 and 3 whose type is not 'Eliminada', with
        ' upper-cased names.
        cargar_combobox(cb_camiar_delegacion, "SELECT DISTINCT id_delegacion as codigo, ucase(delegacion) as nombre FROM delegaciones WHERE id_empresa IN(1,3) AND cod_tipo NOT IN('Eliminada');")
        tlp_botones.Controls.Add(cb_camiar_delegacion, 0, 1)

        Dim bt_cambiar_delegacion As New Button

        bt_cambiar_delegacion = nuevo_objeto(5, "bt_cambiar_delegacion", "Cambiar Delegación", 5)

        AddHandler bt_cambiar_delegacion.Click, AddressOf eventos_listado_reservas

        tlp_botones.Controls.Add(bt_cambiar_delegacion, 0, 1)

        Dim bt_actualizar_reservas As New Button

        bt_actualizar_reservas = nuevo_objeto(5, "bt_actualizar_datos", "Actualizar Reservas", 5)

        AddHandler bt_actualizar_reservas.Click, AddressOf actualizar_listado_reservas
        tlp_botones.Controls.Add(bt_actualizar_reservas, 2, 1)


        Dim dt_list_reservas As New DataTable

        ' The list starts from at most 500 reservations because of the LIMIT clause passed in the
        ' third argument.
        dt_list_reservas = consult.GetEmpleados_Reservas_alojamiento("", "", " LIMIT 500")
        Dim dgv_paginado_reservas As New dgv_paginado(dt_list_reservas, 5, 1)

        dgv_paginado_reservas.Dock = DockStyle.Fill
        dgv_paginado_reservas.Location = New Point(1, 1)
        ' Same one-level search as the trips tab, but with id 4, so a double click runs
        ' recuperar_reserva and rows get the reservation-status colouring.
        For Each c As Control In dgv_paginado_reservas.Controls
            If TypeOf (c) Is TableLayoutPanel Then
                Dim tlp As TableLayoutPanel = c
                For Each t As Control In tlp.Controls
                    If TypeOf (t) Is DataGridView Then
                        Dim tdgv As DataGridView = t
                        formato_dtg(4, tdgv)
                    End If
                Next
            End If
        Next

        ' The panel goes in row 0 and the grid in row 1, matching the 10/90 row styles set above.
        tlp_head.Controls.Add(tlp_botones, 0, 0)
        tlp_head.SetColumnSpan(tlp_botones, 2)
        tlp_head.Controls.Add(dgv_paginado_reservas, 0, 1)
        tlp_head.SetColumnSpan(dgv_paginado_reservas, 2)

        TpListReservas.Controls.Add(tlp_head)
    End Sub
#End Region
End Class
