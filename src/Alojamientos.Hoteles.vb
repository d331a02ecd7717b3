' Handles the hotel and reservation controls of the Alojamientos form: saving hotel data, saving
' per-hotel room types and prices, clearing both forms, filling combo boxes and labels from the
' database, and completing town names as they are typed. Database reads go through consulta_string
' and consulta_datatable, and writes go through a ConsultasCaptador built from the current matter,
' user and client ids. The room type save relies on the four lookup functions here to choose
' between inserting a room type, inserting a price or updating a price. Town completion depends on
' the province box having loaded the shared municipio table when it lost focus.
Imports Renci.SshNet
Imports Renci.SshNet.Common
Imports MySqlConnector
Imports System.Runtime.InteropServices
Partial Public Class Alojamientos
    Inherits Form

    ''' <summary>
    ''' Needs a hotel id in tbh_id_hotel. crear_dt_hoteles builds the data to save, and the id_hotel
    ''' of its first row picks the record that update_tabla changes. Whatever update_tabla returns
    ''' is written back into the id box, where the room type save reads it.
    ''' </summary>
    Private Sub bt_ModificarHotel_Click(sender As Object, e As EventArgs) Handles bth_modificar.Click
        Dim objeto As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        If tbh_id_hotel.Text = "" Then
            MsgBox("Seleccione hotel a modificar")
            Exit Sub
        End If
        Dim dt As New DataTable
        dt = crear_dt_hoteles("cptcn_hoteles")

        tbh_id_hotel.Text = objeto.update_tabla(dt, "cptcn_hoteles", "id_hotel", CInt(dt.Rows(0)("id_hotel")))
        MsgBox("Se han modificado los datos indicados")


    End Sub

    ''' <summary>
    ''' Clears only the reservation side, since hotel fields have their own clear button. Dates go
    ''' back to now and the info labels go back to the "_" placeholder.
    ''' </summary>
    Private Sub bt_limpiar_Click(sender As Object, e As EventArgs) Handles bt_limpiar.Click

        tbCod_empleado.ResetText()
        tbEmpleado.ResetText()
        tbId_hotel.ResetText()
        tbHotel.ResetText()
        tbN_reserva.ResetText()
        cb_canal_reserva.ResetText()
        ' Unbinding removes the loaded room type options as well as the current selection.
        cb_tipo_habitacion.DataSource = Nothing
        cb_regimen.ResetText()
        cb_asunto_reserva.ResetText()
        dtp_checkin.Value = Now()
        dtp_checkout.Value = Now()
        cb_solicitante.ResetText()
        tb_destino_obra.ResetText()
        tb_descuento.ResetText()
        ' Checking "No" raises the radio handler, which disables the discount and return-mode
        ' boxes.
        rb_dto_empleado_no.Checked = True
        rb_dto_empleado_si.Checked = False
        tbObservaciones_hotel.ResetText()
        cb_t_compania.ResetText()
        cb_t_destino.ResetText()
        cb_t_origen.ResetText()
        cb_t_transporte.ResetText()
        tb_t_reserv.ResetText()
        tbObservaciones_transporte.ResetText()
        dtp_t_ida.Value = Now()
        dtp_t_vuelta.Value = Now()
        lbr_delegacion.Text = "_"
        lbr_categoria.Text = "_"
        lbr_movil.Text = "_"
        lbr_email.Text = "_"
        lbr_contrato.Text = "_"
        lbr_direccion_hotel.Text = "_"
        lbr_coordenadas.Text = "_"
        lbr_destino.Text = "_"
        lbr_poblacion.Text = "_"
        lbr_email_hotel.Text = "_"
        lbr_contacto.Text = "_"
        lbr_observaciones.Text = "_"
        lbr_codigo_postal.Text = "_"
        lbr_telefono.Text = "_"
        lbr_precio.Text = "_"
        lbr_dias_estancia.Text = "_"
    End Sub

    ''' <summary>
    ''' Saves the room types ticked in the hotel's room type group in two passes. The first pass
    ''' only validates each ticked type's price, so a bad price stops the save before anything is
    ''' written. The second pass writes each ticked type. Unticked types are skipped, so nothing is
    ''' removed here.
    ''' </summary>
    Private Sub bth_tipo_hbtcn_Click(sender As Object, e As EventArgs) Handles bth_tipo_hbtcn.Click
        Dim objeto As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim gb As New GroupBox
        Dim hotel_sel As Integer
        If tbh_id_hotel.Text = "" Then
            MsgBox("Seleccione hotel a modificar")
            Exit Sub
        End If
        ' Implicit string-to-integer conversion; an empty id is rejected above.
        hotel_sel = tbh_id_hotel.Text

        ' The group is found by name among GroupBoxes. If none matches, gb stays an empty new
        ' GroupBox, the loops find nothing and only the final message appears. If several match,
        ' the last one wins.
        For Each control As Control In ObtenerControles(Of GroupBox)(tlp_datoshotel1)
            If control.Name.Contains("gbh_tiposhabitacion") Then
                gb = control
            End If

        Next
        For Each ctrl2 As Control In ObtenerControles(Of CheckBox)(gb)
            Dim chk0 As CheckBox = ctrl2
            If chk0.Checked = True Then
                For Each ctrl3 As Control In ObtenerControles(Of TextBox)(gb)
                    Dim comprobar As Decimal
                    ' Price boxes are tied to a checkbox by name: a checkbox reading "Doble" gives
                    ' "doble", which is contained in a name like tbh_precio_doble. Blank boxes
                    ' pass, because they mean no price.
                    If ctrl3.Name.Contains(LCase(chk0.Text)) AndAlso Not String.IsNullOrWhiteSpace(ctrl3.Text) AndAlso Not Decimal.TryParse(ctrl3.Text, comprobar) Then
                        MsgBox("Indique un precio válido para " & chk0.Text)
                        Exit Sub
                    End If
                Next
            End If
        Next
        For Each ctrl2 As Control In ObtenerControles(Of CheckBox)(gb)
            Dim chk1 As CheckBox
            chk1 = ctrl2
            Dim nombre_pax As String = ""
            Dim precio As Decimal = 0
            If chk1.Checked = True Then
                nombre_pax = LCase(chk1.Text)
                For Each ctrl3 As Control In ObtenerControles(Of TextBox)(gb)
                    Dim tb1 As TextBox = ctrl3
                    ' If several boxes match, the last non-blank one sets the price.
                    If tb1.Name.Contains(nombre_pax) AndAlso Not String.IsNullOrWhiteSpace(tb1.Text) Then
                        ' Parsed with the current culture, so the decimal separator follows the
                        ' machine's regional settings. An empty box leaves the price at 0, and
                        ' non-numeric text is rejected before this loop starts.
                        precio = Decimal.Parse(tb1.Text)
                    End If
                Next
                ' Each ticked type takes one of three paths: no active room type yet, a room type
                ' without an active price, or a room type with an active price. A price of 0, as
                ' from a blank box, never writes a price row.
                Dim existe As Boolean = existe_tipo_habitacion(chk1.Text, hotel_sel)
                Dim dt As New DataTable
                If existe = False Then
                    ' Pax codes are looked up in upper case, so "Doble" searches for "DOBLE".
                    Dim id_pax As String = consulta_string("SELECT id_tipo_habitacion_pax FROM cptcn_tipos_habitacion_pax WHERE cod_tipo_habitacion_pax = '" + escapar_sql(UCase(chk1.Text)) + "';", "id_tipo_habitacion_pax")
                    Dim id_resultado As Integer
                    Dim new_id As Integer
                    dt.Reset()
                    dt.Columns.Add("id_tipo_habitacion_pax")
                    dt.Columns.Add("id_hotel")
                    dt.Columns.Add("e_crear")
                    dt.Columns.Add("f_crear")
                    dt.Rows.Add(id_pax, hotel_sel, _auth_id, Now)
                    ' The value insert_tabla returns is used as the new room type's id in its
                    ' price row.
                    id_resultado = objeto.insert_tabla(dt, "cptcn_tipos_habitacion")
                    If precio <> 0 Then
                        dt.Reset()
                        dt.Columns.Add("id_tipo_habitacion")
                        dt.Columns.Add("precio")
                        dt.Columns.Add("e_crear")
                        dt.Columns.Add("f_crear")
                        dt.Rows.Add(id_resultado, precio, _auth_id, Now)
                        new_id = objeto.insert_tabla(dt, "cptcn_tipos_habitacion_precio")
                    End If
                Else
                    Dim existe_precio As Boolean
                    ' Runs the same query as existe_tipo_habitacion, this time keeping the id.
                    Dim id_tipo_pax As Integer = id_tipo_habitacion(chk1.Text, hotel_sel)
                    Dim new_id As Integer
                    existe_precio = existe_tipo_habitacion_precio(id_tipo_pax)
                    If existe_precio = False Then
                        If precio <> 0 Then
                            dt.Reset()
                            dt.Columns.Add("id_tipo_habitacion")
                            dt.Columns.Add("precio")
                            dt.Columns.Add("e_crear")
                            dt.Columns.Add("f_crear")
                            dt.Rows.Add(id_tipo_pax, precio, _auth_id, Now)
                            new_id = objeto.insert_tabla(dt, "cptcn_tipos_habitacion_precio")
                        End If
                    Else
                        If precio <> 0 Then
                            ' The existing active price row is updated, keyed by
                            ' id_tipo_habitacion_precio, instead of a second price row being
                            ' added.
                            new_id = id_tipo_habitacion_precio(id_tipo_pax)
                            dt.Reset()
                            dt.Columns.Add("id_tipo_habitacion_precio")
                            dt.Columns.Add("precio")
                            dt.Columns.Add("e_crear")
                            dt.Columns.Add("f_crear")
                            dt.Rows.Add(new_id, precio, _auth_id, Now)
                            objeto.update_insert_select_tabla(dt, "cptcn_tipos_habitacion_precio", "id_tipo_habitacion_precio", CInt(dt.Rows(0)("id_tipo_habitacion_precio")))
                        End If
                    End If
                End If

            End If
        Next
        MsgBox("Modificaciones realizadas")

    End Sub

    ''' <summary>
    ''' Prepares text for a single-quoted SQL literal by doubling backslashes first and then single
    ''' quotes, so O'Neil\ becomes O''Neil\\.
    ''' </summary>
    Private Function escapar_sql(texto As String) As String
        Return Replace(Replace(texto, "\", "\\"), "'", "''")
    End Function

    ''' <summary>
    ''' Returns True when the query yields a numeric id, meaning the hotel has an active room type
    ''' (f_eliminar IS NULL) with that pax code. Any non-numeric result gives False.
    ''' </summary>
    Function existe_tipo_habitacion(cod_tipo_habitacion_pax As String, id_hotel As Integer) As Boolean
        Dim resultado As Boolean = False
        Dim id_resultado As String
        ' The filter on pax.cod_tipo_habitacion_pax keeps only room types whose pax row exists and
        ' matches the code.
        id_resultado = consulta_string("SELECT th.id_tipo_habitacion FROM cptcn_tipos_habitacion as th LEFT JOIN cptcn_tipos_habitacion_pax as pax on pax.id_tipo_habitacion_pax=th.id_tipo_habitacion_pax 
WHERE th.f_eliminar IS NULL AND pax.cod_tipo_habitacion_pax = '" + escapar_sql(cod_tipo_habitacion_pax) + "' AND th.id_hotel = " + CStr(id_hotel), "id_tipo_habitacion")
        If IsNumeric(id_resultado) Then
            resultado = True
        End If
        Return resultado

    End Function

    ''' <summary>
    ''' Does the same lookup as existe_tipo_habitacion but returns the id, or 0 when the result is
    ''' not numeric.
    ''' </summary>
    Function id_tipo_habitacion(cod_tipo_habitacion_pax As String, id_hotel As Integer) As Integer
        Dim id_resultado As String
        id_resultado = consulta_string("SELECT th.id_tipo_habitacion FROM cptcn_tipos_habitacion as th LEFT JOIN cptcn_tipos_habitacion_pax as pax on pax.id_tipo_habitacion_pax=th.id_tipo_habitacion_pax 
WHERE th.f_eliminar IS NULL AND pax.cod_tipo_habitacion_pax = '" + escapar_sql(cod_tipo_habitacion_pax) + "' AND th.id_hotel = " + CStr(id_hotel), "id_tipo_habitacion")
        If IsNumeric(id_resultado) Then
            Return CInt(id_resultado)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Returns True when the room type has an active price row, by the same numeric test on the
    ''' query result.
    ''' </summary>
    Function existe_tipo_habitacion_precio(id_tipo_habitacion As Integer) As Boolean
        Dim resultado As Boolean = False
        Dim id_resultado As String
        id_resultado = consulta_string("SELECT tp.id_tipo_habitacion_precio FROM cptcn_tipos_habitacion_precio as tp WHERE tp.f_eliminar IS NULL AND tp.id_tipo_habitacion =  " + CStr(id_tipo_habitacion), "id_tipo_habitacion_precio")
        If IsNumeric(id_resultado) Then
            resultado = True
        End If
        Return resultado

    End Function

    ''' <summary>
    ''' Returns the active price row's id, or 0 when the result is not numeric.
    ''' </summary>
    Function id_tipo_habitacion_precio(id_tipo_habitacion As Integer) As Integer
        Dim id_resultado As String
        id_resultado = consulta_string("SELECT tp.id_tipo_habitacion_precio FROM cptcn_tipos_habitacion_precio as tp WHERE tp.f_eliminar IS NULL AND tp.id_tipo_habitacion =  " + CStr(id_tipo_habitacion), "id_tipo_habitacion_precio")
        If IsNumeric(id_resultado) Then
            Return CInt(id_resultado)
        End If
        Return 0
    End Function


    ''' <summary>
    ''' Bound to both radio buttons, so it runs on every check change. The discount and return-mode
    ''' boxes are enabled unless the checked option's text is "No".
    ''' </summary>
    Private Sub rb_dto_empleado_CheckedChanged(sender As Object, e As EventArgs) Handles rb_dto_empleado_no.CheckedChanged, rb_dto_empleado_si.CheckedChanged

        Dim rbChecked As RadioButton = gb_dto_empleado.Controls.OfType(Of RadioButton).FirstOrDefault(Function(r) r.Checked)


        If rbChecked.Text = "No" Then
            tb_descuento.Enabled = False
            tb_modo_devolucion.Enabled = False
        Else
            tb_descuento.Enabled = True
            tb_modo_devolucion.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' When focus leaves the room type list, shows the active price of the selected room type in
    ''' lbr_precio. With no selected value, nothing changes.
    ''' </summary>
    Private Sub cb_tipo_habitacion_LostFocus(sender As Object, e As EventArgs) Handles cb_tipo_habitacion.LostFocus
        Dim combo As New ComboBox
        combo = sender
        If String.IsNullOrEmpty(Convert.ToString(combo.SelectedValue)) Then Exit Sub
        Dim precio As String = consulta_string("SELECT precio FROM cptcn_tipos_habitacion_precio WHERE f_eliminar IS NULL AND id_tipo_habitacion = " & combo.SelectedValue, "precio")
        lbr_precio.Text = precio
    End Sub

    ''' <summary>
    ''' Choosing a province fills in its autonomous community and country, and loads its towns into
    ''' municipio for the town box completion.
    ''' </summary>
    Private Sub cbh_provincia_LostFocus(sender As Object, e As EventArgs) Handles cbh_provincia.LostFocus
        Dim combo As New ComboBox
        combo = sender
        If String.IsNullOrEmpty(Convert.ToString(combo.SelectedValue)) Then Exit Sub
        Dim comAutonoma As String = consulta_string("SELECT c.comunidad_autonoma FROM comunidades_autonomas2 as c LEFT JOIN provincias2 as p ON p.cod_com=c.cod_com WHERE p.cod_prov = " & combo.SelectedValue, "comunidad_autonoma")
        tbh_comAutonoma.Text = comAutonoma
        Dim cod_pais As String = consulta_string("SELECT c.pais FROM paises2 as c LEFT JOIN provincias2 as p ON p.cod_pais=c.cod_pais WHERE p.cod_prov = " & combo.SelectedValue, "pais")
        tbh_pais.Text = cod_pais
        Dim dt As New DataTable
        dt = consulta_datatable("SELECT poblacion FROM poblaciones2 WHERE cod_prov = " & combo.SelectedValue)
        ' A copy is stored, so municipio does not share rows with the query result.
        municipio = dt.Copy

    End Sub

    ''' <summary>
    ''' A left click shows the date normally, and a right click sets a single-space custom format so
    ''' the picker looks empty. Only the display changes: Value still holds a date.
    ''' </summary>
    Private Sub dtp_checkin_MouseDown(sender As Object, e As MouseEventArgs) Handles dtp_checkin.MouseDown
        Dim dtp As DateTimePicker = sender

        Select Case e.Button
            Case MouseButtons.Left ''--formato normal
                dtp.Format = DateTimePickerFormat.Short


            Case MouseButtons.Right '' --formato vacio
                dtp.Format = DateTimePickerFormat.Custom
                dtp.CustomFormat = " "
        End Select
    End Sub

    ''' <summary>
    ''' Behaves the same as the check-in picker.
    ''' </summary>
    Private Sub dtp_checkout_MouseDown(sender As Object, e As MouseEventArgs) Handles dtp_checkout.MouseDown
        Dim dtp As DateTimePicker = sender

        Select Case e.Button
            Case MouseButtons.Left ''--formato normal
                dtp.Format = DateTimePickerFormat.Short

            Case MouseButtons.Right '' --formato vacio
                dtp.Format = DateTimePickerFormat.Custom
                dtp.CustomFormat = " "
        End Select
    End Sub

    ''' <summary>
    ''' Unlike the stay pickers, a left click here also resets the value to today.
    ''' </summary>
    Private Sub dtp_f_solicitud_MouseDown(sender As Object, e As MouseEventArgs) Handles dtp_f_solicitud.MouseDown
        Dim dtp As DateTimePicker = sender

        Select Case e.Button
            Case MouseButtons.Left ''--formato normal
                dtp.Format = DateTimePickerFormat.Short
                dtp.Value = Date.Today
            Case MouseButtons.Right '' --formato vacio
                dtp.Format = DateTimePickerFormat.Custom
                dtp.CustomFormat = " "
        End Select
    End Sub

    ''' <summary>
    ''' In single mode (multiple = 0) the list loads once, and only after an employee is chosen. In
    ''' multiple mode it reloads on every click while the grid has rows. Only matters in the open,
    ''' delegation-expenses or general-expenses state are offered.
    ''' </summary>
    Private Sub cb_asunto_reserva_Click(sender As Object, e As EventArgs) Handles cb_asunto_reserva.Click
        Dim combo As New ComboBox
        combo = sender
        If multiple = 0 Then
            If combo.Items.Count = 0 And tbEmpleado.Text <> "" Then
                Dim dt As New DataTable
                dt = consulta_datatable("SELECT asunto AS nombre, id_asunto AS codigo FROM asuntos WHERE estado_asunto_libro ='Abierto' or estado_asunto_libro ='Gastos Delegación' 
or estado_asunto_libro='Gastos Generales';")
                cargar_combobox(cb_asunto_reserva, dt, "nombre", "codigo")

            End If
        Else
            If dgv_alojamiento_multiple.Rows.Count > 0 Then
                Dim dt As New DataTable
                dt = consulta_datatable("SELECT asunto AS nombre, id_asunto AS codigo FROM asuntos WHERE estado_asunto_libro ='Abierto' or estado_asunto_libro ='Gastos Delegación' 
or estado_asunto_libro='Gastos Generales';")
                cargar_combobox(cb_asunto_reserva, dt, "nombre", "codigo")
            End If

        End If


    End Sub

    ''' <summary>
    ''' Follows the same loading rule as the matter list, filled with the employees GetEmpleadosAlta
    ''' returns for today's date in yyyy-MM-dd form.
    ''' </summary>
    Private Sub cb_solicitante_Click(sender As Object, e As EventArgs) Handles cb_solicitante.Click
        Dim objeto As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim combo As New ComboBox
        combo = sender
        If multiple = 0 Then
            If combo.Items.Count = 0 And tbEmpleado.Text <> "" Then
                Dim dt As New DataTable
                dt = objeto.GetEmpleadosAlta(Now.ToString("yyyy-MM-dd"))
                cargar_combobox(cb_solicitante, dt, "nombre", "codigo")

            End If
        Else
            If dgv_alojamiento_multiple.Rows.Count > 0 Then
                Dim dt As New DataTable
                dt = objeto.GetEmpleadosAlta(Now.ToString("yyyy-MM-dd"))
                cargar_combobox(cb_solicitante, dt, "nombre", "codigo")

            End If

        End If


    End Sub

    ''' <summary>
    ''' Completes the town name from municipio while the user types. Typing "mad" with Madrid in the
    ''' table sets the text to "Madrid" and selects "rid", so the next key overwrites the
    ''' suggestion. The first row in table order that starts with the typed text wins.
    ''' </summary>
    Private Sub tbh_poblacion_TextChanged(sender As Object, e As EventArgs) Handles tbh_poblacion.TextChanged
        Dim tb As New TextBox
        tb = sender
        Dim cursorPosition As Integer = Len(tb.Text)
        Dim textoIngresado As String = tb.Text.ToLower
        ' Static keeps the previous text between calls so deletions can be detected, which stops a
        ' backspace from bringing the suggestion straight back.
        Static textoAnterior As String = ""
        ' A deletion is when the previous text starts with the new one, ignoring case. An empty
        ' box also counts as one, so it is left alone.
        Dim borrando As Boolean = LCase(textoAnterior).StartsWith(textoIngresado)
        textoAnterior = tb.Text
        If borrando Then Exit Sub
        For Each row As Object In municipio.Rows
            Dim nombre_municipio As String = row("poblacion").ToString().ToLower()
            If nombre_municipio.StartsWith(textoIngresado) Then
                Dim complemento As String = row("poblacion")
                ' Setting Text raises this handler again before the lines below run.
                tb.Text = complemento
                ' Storing the typed part instead of the full name makes a backspace over the
                ' selected tail count as a deletion: "Mad" after "mad" exits above.
                textoAnterior = textoIngresado
                tb.Select(cursorPosition, row("poblacion").ToString().Length)

                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the reservation list page lazily, loading it the first time that page is shown, while
    ''' it still has no controls.
    ''' </summary>
    Private Sub TcAlojamientos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TcAlojamientos.SelectedIndexChanged
        Dim objeto As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tb As New TabControl
        tb = sender
        Dim tp As New TabPage
        For Each tp In tb.TabPages
            If tp.Name = "TpListReservas" Then
                Dim index As String = tp.TabIndex
                ' The page's TabIndex is compared with the tab control's SelectedIndex to tell
                ' whether this page is the one shown.
                If tb.SelectedIndex = index Then
                    If TpListReservas.Controls.Count = 0 Then
                        Cargar_TpListReservas()
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Clears the hotel side, unticks the four room types and empties municipio, so town completion
    ''' offers nothing until a province is chosen again.
    ''' </summary>
    Private Sub bt_limpiar_hotel_Click(sender As Object, e As EventArgs) Handles bt_limpiar_hotel.Click
        tbh_cod_hotel.ResetText()
        tbh_id_hotel.ResetText()
        tbh_direccion.ResetText()
        cbh_provincia.ResetText()
        tbh_cpostal.ResetText()
        tbh_comAutonoma.ResetText()
        tbh_pais.ResetText()
        tbh_destino.ResetText()
        tbh_telefono.ResetText()
        tbh_email.ResetText()
        tbh_contacto.ResetText()
        tbh_coordenadas.ResetText()
        tbh_observaciones.ResetText()
        tbh_precio_dui.ResetText()
        tbh_precio_doble.ResetText()
        tbh_precio_triple.ResetText()
        tbh_precio_apartamento.ResetText()
        ckh_dui.Checked = False
        ckh_doble.Checked = False
        ckh_triple.Checked = False
        ckh_apartamento.Checked = False
        municipio.Clear()
        tbh_poblacion.ResetText()
    End Sub

    ''' <summary>
    ''' The return date picker is shown only while the return box is ticked.
    ''' </summary>
    Private Sub ck_vuelta_CheckedChanged(sender As Object, e As EventArgs) Handles ck_vuelta.CheckedChanged
        Dim ck As New CheckBox
        ck = sender
        If ck.Checked = True Then
            dtp_t_vuelta.Visible = True
        Else
            dtp_t_vuelta.Visible = False
        End If
    End Sub


End Class
