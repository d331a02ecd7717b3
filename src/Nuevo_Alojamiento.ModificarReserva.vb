' Gathers the hotel booking form's fields into a one-row DataTable and uses it to update an
' existing reservation. The click handler finds each control by name inside its group box through
' ObtenerControles. It then checks that a reservation number was typed, that checkout falls after
' checkin, and that the employee has no reservation in those dates, before calling
' crear_dt_alojamientos. That function asks for a checkout cause in a modal dialog and returns
' Nothing on cancel, which ends the update. The table then goes to update_insert_select_tabla
' against cptcn_hotel_reservas keyed by id_hotel_reserva, and the string it returns replaces the
' reservation number box's text.
Imports SeleccionPersonal.ConsultasCaptador
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports SeleccionPersonal.MetodosComunes
Partial Public Class Nuevo_Alojamiento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one row whose columns depend on what the form holds: an optional field gets a column
    ''' only when its value is not 0 or empty. For example, an empty hotel box leaves id_hotel at 0,
    ''' so the table has no id_hotel column at all. When a row is returned, id_causa,
    ''' descuento_empleado, compartida, e_crear and f_crear are always present.
    ''' </summary>
    Public Function crear_dt_alojamientos() As DataTable 'Convierte controles de formulario en un dt para pasarlo a las consultas sql
        ' Here the instance serves only to call ObtenerControles on the form's group boxes.
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_) 'Importante para evitar que no haya la info completa del empelado como captador, cliente y asunto
        Dim cod_empleado As Integer = 0
        Dim id_hotel As Integer = 0
        Dim id_asunto As Integer = 0
        Dim id_tipo_habitacion As Integer = 0
        Dim id_regimen_alojamiento As Integer = 0
        Dim id_canal_reserva As Integer = 0
        Dim checkin As String = ""
        Dim checkout As String = ""
        Dim solicitante As Integer = 0
        Dim f_solicitud As String = ""
        Dim observaciones As String = ""
        Dim observaciones_hotel As String = ""
        Dim descuento_empleado As String = ""
        Dim importe As String = ""
        Dim modo_devolucion As String = ""
        Dim destino As String = ""
        ' Nothing in this method changes it, so every row built here carries compartida "0".
        Dim compartida As String = "0"
        ' Each loop searches one group box for controls of one type, stops at the first name
        ' match, and leaves the default above in place if no control has that name.
        For Each control In c.ObtenerControles(Of TextBox)(gb_datos_reserva_hotel)
            Dim t As New TextBox
            If control.Name = "tb_cod_empleado_seleccionado" Then
                t = control
                ' The text is converted implicitly to Integer on assignment, so text that is not a
                ' number makes the conversion throw instead of falling back to 0.
                cod_empleado = IIf(t.Text = "", 0, t.Text)
                Exit For
            End If
        Next
        For Each control In c.ObtenerControles(Of TextBox)(gb_datos_reserva_hotel)
            Dim t As New TextBox
            If control.Name = "tb_destino_obra" Then
                t = control
                destino = IIf(t.Text = "", "", t.Text)
                Exit For
            End If
        Next
        For Each control In c.ObtenerControles(Of TextBox)(gb_regimen_alojamiento)
            Dim t As New TextBox
            If control.Name = "tb_id_hotel_seleccionado" Then
                t = control
                id_hotel = IIf(t.Text = "", 0, t.Text)
                Exit For
            End If
        Next
        For Each control In c.ObtenerControles(Of ComboBox)(gb_regimen_alojamiento)
            Dim cb As New ComboBox
            If control.Name = "cb_tipo_habitacion" Then
                cb = control
                ' SelectedValue is read only when the combo shows text. With no text the id stays
                ' 0 and the column is later left out.
                id_tipo_habitacion = IIf(cb.Text = "", 0, cb.SelectedValue)
                Exit For
            End If
        Next
        For Each control In c.ObtenerControles(Of ComboBox)(gb_regimen_alojamiento)
            Dim cb As New ComboBox
            If control.Name = "cb_regimen" Then
                cb = control
                id_regimen_alojamiento = IIf(cb.Text = "", 0, cb.SelectedValue)
                Exit For
            End If
        Next
        For Each control In c.ObtenerControles(Of ComboBox)(gb_regimen_alojamiento)
            Dim cb As New ComboBox
            If control.Name = "cb_canal_reserva" Then
                cb = control
                id_canal_reserva = IIf(cb.Text = "", 0, cb.SelectedValue)
                Exit For
            End If
        Next
        For Each control In c.ObtenerControles(Of DateTimePicker)(gb_regimen_alojamiento)
            Dim dtp As New DateTimePicker
            If control.Name = "dtp_chekin" Then
                dtp = control
                ' A picker always has a value, so checkin is never empty and its column is always
                ' added.
                checkin = dtp.Value.ToString("yyyy-MM-dd")
                Exit For
            End If
        Next
        For Each control In c.ObtenerControles(Of DateTimePicker)(gb_regimen_alojamiento)
            Dim dtp As New DateTimePicker
            If control.Name = "dtp_chekout" Then
                dtp = control
                checkout = dtp.Value.ToString("yyyy-MM-dd")
                Exit For
            End If
        Next
        For Each control In c.ObtenerControles(Of RadioButton)(gb_regimen_alojamiento)
            Dim rb As New RadioButton
            If control.Name = "rb_descuento_si" Then
                rb = control
                ' Stored as the strings "1" or "0", which the next two loops compare against 0.
                descuento_empleado = IIf(rb.Checked = True, "1", "0")
                Exit For
            End If
        Next
        For Each control In c.ObtenerControles(Of TextBox)(gb_regimen_alojamiento)
            Dim t As New TextBox
            If control.Name = "tb_descuento" Then
                t = control
                ' With no discount the amount stays empty and its column is dropped. Otherwise a
                ' decimal comma becomes a point, so "12,50" is stored as "12.50".
                importe = IIf(descuento_empleado = 0, "", t.Text.Replace(",", "."))
                Exit For
            End If
        Next
        For Each control In c.ObtenerControles(Of TextBox)(gb_regimen_alojamiento)
            Dim t As New TextBox
            If control.Name = "tb_modo_devolucion" Then
                t = control
                ' Follows the same rule as the amount: it is kept only when the discount option is
                ' checked.
                modo_devolucion = IIf(descuento_empleado = 0, "", t.Text)
                Exit For
            End If
        Next
        For Each control In c.ObtenerControles(Of TextBox)(gb_Solicitante)
            Dim t As New TextBox
            If control.Name = "tb_cod_solicitante" Then
                t = control
                ' Uses the same implicit Integer conversion as the employee code. An empty box
                ' gives 0, and the solicitante column is then omitted.
                solicitante = IIf(t.Text = "", 0, t.Text)
                Exit For
            End If
        Next
        For Each control In c.ObtenerControles(Of ComboBox)(gb_Solicitante)
            Dim cb As New ComboBox
            If control.Name = "cb_asunto" Then
                cb = control
                id_asunto = IIf(cb.Text = "", 0, cb.SelectedValue)
                Exit For
            End If
        Next
        For Each control In c.ObtenerControles(Of DateTimePicker)(gb_Solicitante)
            Dim dtp As New DateTimePicker
            If control.Name = "dtp_f_solicitud" Then
                dtp = control
                ' Uses the same yyyy-MM-dd format as checkin and checkout, so all three dates
                ' reach the query in one form.
                f_solicitud = dtp.Value.ToString("yyyy-MM-dd")
                Exit For
            End If
        Next
        For Each control In c.ObtenerControles(Of TextBox)(gb_observaciones)
            Dim t As New TextBox
            If control.Name = "tb_observaciones_internas" Then
                t = control
                observaciones = IIf(t.Text = "", "", t.Text)
                Exit For
            End If
        Next
        For Each control In c.ObtenerControles(Of TextBox)(gb_observaciones)
            Dim t As New TextBox
            If control.Name = "tb_observaciones_hotel" Then
                t = control
                observaciones_hotel = IIf(t.Text = "", "", t.Text)
                Exit For
            End If
        Next
        ' The row is created before its columns exist. Each later Columns.Add is paired with an
        ' assignment, so the row and the table schema grow together.
        Dim dt As New DataTable
        Dim dr As DataRow = dt.NewRow
        If cod_empleado <> 0 Then
            dt.Columns.Add("cod_empleado")
            dr("cod_empleado") = cod_empleado
        End If
        If id_hotel <> 0 Then
            dt.Columns.Add("id_hotel")
            dr("id_hotel") = id_hotel
        End If
        If id_asunto <> 0 Then
            dt.Columns.Add("id_asunto")
            dr("id_asunto") = id_asunto
        End If
        If id_tipo_habitacion <> 0 Then
            dt.Columns.Add("id_tipo_habitacion")
            dr("id_tipo_habitacion") = id_tipo_habitacion
        End If
        If id_regimen_alojamiento <> 0 Then
            dt.Columns.Add("id_regimen_alojamiento")
            dr("id_regimen_alojamiento") = id_regimen_alojamiento
        End If
        If id_canal_reserva <> 0 Then
            dt.Columns.Add("id_canal_reserva")
            dr("id_canal_reserva") = id_canal_reserva
        End If
        If checkin <> "" Then
            dt.Columns.Add("checkin")
            dr("checkin") = checkin
        End If
        If checkout <> "" Then
            dt.Columns.Add("checkout")
            dr("checkout") = checkout
        End If
        If solicitante <> 0 Then
            dt.Columns.Add("solicitante")
            dr("solicitante") = solicitante
        End If
        If f_solicitud <> "" Then
            dt.Columns.Add("f_solicitud")
            dr("f_solicitud") = f_solicitud
        End If
        If observaciones <> "" Then
            dt.Columns.Add("observaciones")
            dr("observaciones") = observaciones
        End If
        If observaciones_hotel <> "" Then
            ' The hotel remarks are stored under the column name texto_hotel, not
            ' observaciones_hotel.
            dt.Columns.Add("texto_hotel")
            dr("texto_hotel") = observaciones_hotel
        End If
        If importe <> "" Then
            dt.Columns.Add("importe")
            dr("importe") = importe
        End If
        If modo_devolucion <> "" Then
            dt.Columns.Add("modo_devolucion")
            dr("modo_devolucion") = modo_devolucion
        End If
        If destino <> "" Then
            dt.Columns.Add("destino")
            dr("destino") = destino
        End If

        ' If the dialog is not accepted, no row is returned (Nothing) and the caller stops.
        Dim causa As Integer = 1
        ' Causa starts at 1 and is overwritten with the dialog's id_causa only when the user
        ' accepts.
        Dim formCausa As New Causas_checkout
        If formCausa.ShowDialog() = DialogResult.OK Then
            causa = formCausa.id_causa
        Else
            MessageBox.Show("Operación cancelada.")
            Return Nothing
        End If
        dt.Columns.Add("id_causa")
        ' The dialog runs after all field reading, so cancelling it throws away the gathered
        ' values and no query is made.
        dr("id_causa") = causa

        dt.Columns.Add("descuento_empleado")
        dr("descuento_empleado") = descuento_empleado
        dt.Columns.Add("compartida")
        dr("compartida") = compartida
        dt.Columns.Add("e_crear")
        ' The current user and time are stamped as e_crear and f_crear on every call, including
        ' when the row is used for a modification.
        dr("e_crear") = _auth_id
        dt.Columns.Add("f_crear")
        dr("f_crear") = Now
        ' Only now is the single row attached. Callers receive exactly one row, or Nothing.
        dt.Rows.Add(dr)
        Return dt
    End Function
    ''' <summary>
    ''' Validates in this order: reservation number, date order, then overlap with another
    ''' reservation. Only after that does it build the row and run the update, so any failed check
    ''' exits before the cause dialog appears.
    ''' </summary>
    Private Sub bt_ModificarReserva_Click(sender As Object, e As EventArgs)
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' If no control named tb_num_reserva is found, this blank TextBox stays in place, its
        ' empty text triggers the prompt below, and the handler exits.
        Dim tb_num_reserva As TextBox = New TextBox
        For Each control In c.ObtenerControles(Of TextBox)(gb_regimen_alojamiento)
            If control.Name = "tb_num_reserva" Then
                tb_num_reserva = control
                Exit For
            End If
        Next

        If tb_num_reserva.Text = "" Then
            MsgBox("Introduzca numero de reserva a modificar")
            Exit Sub
        End If
        ' Each lookup starts from a fresh default control, so a name not found yields default
        ' values instead of a null reference.
        Dim dtp_checkin As New DateTimePicker
        For Each control In c.ObtenerControles(Of DateTimePicker)(gb_regimen_alojamiento)
            If control.Name = "dtp_chekin" Then
                dtp_checkin = control
                Exit For
            End If
        Next
        Dim dtp_checkout As New DateTimePicker
        For Each control In c.ObtenerControles(Of DateTimePicker)(gb_regimen_alojamiento)
            If control.Name = "dtp_chekout" Then
                dtp_checkout = control
                Exit For
            End If
        Next
        Dim rb_descuento As New RadioButton
        For Each control In c.ObtenerControles(Of RadioButton)(gb_regimen_alojamiento)
            If control.Name = "rb_descuento_si" Then
                rb_descuento = control
                Exit For
            End If
        Next
        Dim tb_importe As New TextBox
        For Each control In c.ObtenerControles(Of TextBox)(gb_regimen_alojamiento)
            If control.Name = "tb_descuento" Then
                tb_importe = control
                Exit For
            End If
        Next
        Dim tb_empleado As New TextBox
        For Each control In c.ObtenerControles(Of TextBox)(gb_datos_reserva_hotel)
            If control.Name = "tb_cod_empleado_seleccionado" Then
                tb_empleado = control
                Exit For
            End If
        Next
        Dim descuento_empleado As String = IIf(rb_descuento.Checked = True, "1", "0")
        Dim importe As String = IIf(descuento_empleado = 0, "0", tb_importe.Text.Replace(", ", "."))
        ' Compares the full picker values. Equal values are rejected as well, so checkout must be
        ' strictly later than checkin.
        If dtp_checkout.Value <= dtp_checkin.Value Then
            MsgBox("fechas no validas, revisar checkin/checkout")
            Exit Sub
        End If
        Dim checkin As String = dtp_checkin.Value.ToString("yyyy-MM-dd")
        Dim checkout As String = dtp_checkout.Value.ToString("yyyy-MM-dd")
        ' Receives the employee code, the reservation number and both formatted dates as strings.
        ' A True result blocks the modification.
        Dim tiene_reserva As Boolean = tiene_reserva_hotel(tb_empleado.Text, tb_num_reserva.Text, checkin, checkout)
        If tiene_reserva = True Then
            MsgBox("El empleado tiene una reserva activa en las fechas indicadas. Proceso cancelado")
            Exit Sub
        End If

        Dim dt As New DataTable
        ' Reads the same controls again and shows the cause dialog. Nothing means the user
        ' cancelled, and the handler stops silently.
        dt = crear_dt_alojamientos()
        If dt Is Nothing Then Exit Sub
        Dim consulta As String
        Try
            ' The built row, table name, key column and typed reservation number go to the update
            ' call. Its returned string replaces the reservation number shown.
            consulta = c.update_insert_select_tabla(dt, "cptcn_hotel_reservas", "id_hotel_reserva", tb_num_reserva.Text)
            tb_num_reserva.Text = consulta
            MsgBox("Se han modificado los datos indicados")
        Catch ex As Exception
            ' Any failure in the update is shown only as the exception message, and the
            ' reservation number box keeps its previous text.
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
