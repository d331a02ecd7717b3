' Fills the hotel-reservation controls from a stored reservation when the user types its number
' into a text box. The handler parses the text as a Long and runs one joined query through a
' ConsultasCaptador helper. It then finds each target control by name in three places: the group
' box the helper returns for the text box, group boxes beside it under the same parent, and text
' boxes inside those. Each result row is copied into those controls, and the room-type combo is
' reloaded for the row's hotel before its selection is set. Every lookup starts from a new,
' unattached control, so a name that is not found makes later writes land on a control that is
' never displayed.
Partial Public Class Nuevo_Alojamiento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns before any query when the text is empty or does not parse as a Long. For example,
    ''' "12a" exits, while "0045" gives 45.
    ''' </summary>
    Private Sub tb_num_reserva_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' A new helper is built on each text change from the form's current fields. All queries,
        ' control searches and combo loading in this handler go through it.
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim t As New TextBox
        ' The New TextBox on the previous line is discarded, and the sender is used from here on.
        t = DirectCast(sender, TextBox)
        If t.Text.Length = 0 Then Exit Sub
        Dim id_reserva As Long
        ' Because id_reserva is a Long, only its numeric text is concatenated into the WHERE
        ' clause below.
        If Not Long.TryParse(t.Text, id_reserva) Then Exit Sub
        Dim g As New GroupBox
        ' The returned group box is searched for the reservation's own controls, and its Parent
        ' for the sibling group boxes.
        g = c.gb_padre(t)
        Dim dt_datos As New DataTable
        ' The LEFT JOINs keep the reservation row even when an employee, hotel, regime, room type
        ' or channel has no match. The requester's full name comes back as cod_solicitante, while
        ' hr.solicitante keeps the requester's code. The SQL alias c is unrelated to the VB
        ' variable c.
        Dim cadena_datos As String = "SELECT hr.*, e.nombre_completo, h.cod_hotel, r.cod_regimen_alojamiento, th.cod_tipo_habitacion_pax, c.cod_canal_reserva, e1.nombre_completo as cod_solicitante " & vbCrLf &
"FROM cptcn_hotel_reservas as hr " & vbCrLf &
"LEFT JOIN empleados as e on e.cod_empleado=hr.cod_empleado " & vbCrLf &
"LEFT JOIN empleados as e1 on e1.cod_empleado=hr.solicitante " & vbCrLf &
"LEFT JOIN cptcn_hoteles as h on h.id_hotel=hr.id_hotel " & vbCrLf &
"LEFT JOIN cptcn_regimenes_alojamiento as r on r.id_regimen_alojamiento=hr.id_regimen_alojamiento " & vbCrLf &
"LEFT JOIN cptcn_tipos_habitacion as t on t.id_tipo_habitacion=hr.id_tipo_habitacion " & vbCrLf &
"LEFT JOIN cptcn_tipos_habitacion_pax as th on th.id_tipo_habitacion_pax=t.id_tipo_habitacion_pax " & vbCrLf &
"LEFT JOIN cptcn_canales_reserva as c on c.id_canal_reserva=hr.id_canal_reserva " & vbCrLf &
"WHERE hr.id_hotel_reserva = " & id_reserva
        ' An unknown number yields no rows, so the fill loop does nothing and the controls keep
        ' their previous contents.
        dt_datos = c.consulta_datatable(cadena_datos)

        Dim gb_observaciones As New GroupBox
        ' Each search keeps the first control whose Name matches and stops there with Exit For.
        For Each x As Control In c.ObtenerControles(Of GroupBox)(g.Parent)
            If x.Name = "gb_observaciones" Then
                gb_observaciones = DirectCast(x, GroupBox)
                Exit For
            End If
        Next
        Dim tb_observaciones_hotel As New TextBox
        For Each x As Control In c.ObtenerControles(Of TextBox)(gb_observaciones)
            If x.Name = "tb_observaciones_hotel" Then
                tb_observaciones_hotel = DirectCast(x, TextBox)
                Exit For
            End If
        Next
        Dim tb_observaciones_internas As New TextBox
        For Each x As Control In c.ObtenerControles(Of TextBox)(gb_observaciones)
            If x.Name = "tb_observaciones_internas" Then
                tb_observaciones_internas = DirectCast(x, TextBox)
                Exit For
            End If
        Next

        ' The group box actually matched is the one named gb_datos_reserva_hotel; the employee and
        ' destination boxes are looked up inside it.
        Dim gb_datos_empleados As New GroupBox
        For Each x As Control In c.ObtenerControles(Of GroupBox)(g.Parent)
            If x.Name = "gb_datos_reserva_hotel" Then
                gb_datos_empleados = DirectCast(x, GroupBox)
                Exit For
            End If
        Next
        Dim tb_empleado_seleccionado As New TextBox
        For Each x As Control In c.ObtenerControles(Of TextBox)(gb_datos_empleados)
            If x.Name = "tb_empleado_seleccionado" Then
                tb_empleado_seleccionado = DirectCast(x, TextBox)
                Exit For
            End If
        Next

        Dim tb_cod_empleado_seleccionado As New TextBox
        For Each x As Control In c.ObtenerControles(Of TextBox)(gb_datos_empleados)
            If x.Name = "tb_cod_empleado_seleccionado" Then
                tb_cod_empleado_seleccionado = DirectCast(x, TextBox)
                Exit For
            End If
        Next

        Dim tb_destino_obra As New TextBox
        For Each x As Control In c.ObtenerControles(Of TextBox)(gb_datos_empleados)
            If x.Name = "tb_destino_obra" Then
                tb_destino_obra = DirectCast(x, TextBox)
                Exit For
            End If
        Next

        ' The requester's name, code, subject combo and request date are all searched inside this
        ' group box.
        Dim gb_datos_solicitante As New GroupBox
        For Each x As Control In c.ObtenerControles(Of GroupBox)(g.Parent)
            If x.Name = "gb_Solicitante" Then
                gb_datos_solicitante = DirectCast(x, GroupBox)
                Exit For
            End If
        Next
        Dim tb_solicitante As New TextBox
        For Each x As Control In c.ObtenerControles(Of TextBox)(gb_datos_solicitante)
            If x.Name = "tb_solicitante" Then
                tb_solicitante = DirectCast(x, TextBox)
                Exit For
            End If
        Next

        Dim tb_cod_solicitante As New TextBox
        For Each x As Control In c.ObtenerControles(Of TextBox)(gb_datos_solicitante)
            If x.Name = "tb_cod_solicitante" Then
                tb_cod_solicitante = DirectCast(x, TextBox)
                Exit For
            End If
        Next

        Dim cb_asunto As New ComboBox
        For Each x As Control In c.ObtenerControles(Of ComboBox)(gb_datos_solicitante)
            If x.Name = "cb_asunto" Then
                cb_asunto = DirectCast(x, ComboBox)
                Exit For
            End If
        Next

        Dim dtp_f_solicitud As New DateTimePicker
        For Each x As Control In c.ObtenerControles(Of DateTimePicker)(gb_datos_solicitante)
            If x.Name = "dtp_f_solicitud" Then
                dtp_f_solicitud = DirectCast(x, DateTimePicker)
                Exit For
            End If
        Next

        ' From here on, controls are searched directly inside the reservation's own group box g.
        Dim tb_hotel_seleccionado As New TextBox
        For Each x As Control In c.ObtenerControles(Of TextBox)(g)
            If x.Name = "tb_hotel_seleccionado" Then
                tb_hotel_seleccionado = DirectCast(x, TextBox)
                Exit For
            End If
        Next

        Dim tb_id_hotel_seleccionado As New TextBox
        For Each x As Control In c.ObtenerControles(Of TextBox)(g)
            If x.Name = "tb_id_hotel_seleccionado" Then
                tb_id_hotel_seleccionado = DirectCast(x, TextBox)
                Exit For
            End If
        Next

        Dim tb_num_factura As New TextBox
        For Each x As Control In c.ObtenerControles(Of TextBox)(g)
            If x.Name = "tb_num_factura" Then
                tb_num_factura = DirectCast(x, TextBox)
                Exit For
            End If
        Next

        Dim cb_tipo_habitacion As New ComboBox
        For Each x As Control In c.ObtenerControles(Of ComboBox)(g)
            If x.Name = "cb_tipo_habitacion" Then
                cb_tipo_habitacion = DirectCast(x, ComboBox)
                Exit For
            End If
        Next

        Dim cb_regimen As New ComboBox
        For Each x As Control In c.ObtenerControles(Of ComboBox)(g)
            If x.Name = "cb_regimen" Then
                cb_regimen = DirectCast(x, ComboBox)
                Exit For
            End If
        Next

        Dim cb_canal_reserva As New ComboBox
        For Each x As Control In c.ObtenerControles(Of ComboBox)(g)
            If x.Name = "cb_canal_reserva" Then
                cb_canal_reserva = DirectCast(x, ComboBox)
                Exit For
            End If
        Next

        Dim rb_descuento_si As New RadioButton
        Dim rb_descuento_no As New RadioButton
        ' This loop has no Exit For, because both radio buttons must be found in the same pass.
        For Each x As Control In c.ObtenerControles(Of RadioButton)(g)
            If x.Name = "rb_descuento_si" Then
                rb_descuento_si = DirectCast(x, RadioButton)
            ElseIf x.Name = "rb_descuento_no" Then
                rb_descuento_no = DirectCast(x, RadioButton)
            End If
        Next


        Dim tb_descuento As New TextBox
        For Each x As Control In c.ObtenerControles(Of TextBox)(g)
            If x.Name = "tb_descuento" Then
                tb_descuento = DirectCast(x, TextBox)
                Exit For
            End If
        Next

        Dim tb_modo_devolucion As New TextBox
        For Each x As Control In c.ObtenerControles(Of TextBox)(g)
            If x.Name = "tb_modo_devolucion" Then
                tb_modo_devolucion = DirectCast(x, TextBox)
                Exit For
            End If
        Next

        Dim dtp_chekin As New DateTimePicker
        For Each x As Control In c.ObtenerControles(Of DateTimePicker)(g)
            If x.Name = "dtp_chekin" Then
                dtp_chekin = DirectCast(x, DateTimePicker)
                Exit For
            End If
        Next

        Dim dtp_chekout As New DateTimePicker
        For Each x As Control In c.ObtenerControles(Of DateTimePicker)(g)
            If x.Name = "dtp_chekout" Then
                dtp_chekout = DirectCast(x, DateTimePicker)
                Exit For
            End If
        Next


        ' Each row overwrites the same controls, so if several rows were returned, the last one
        ' would be shown.
        For Each fila As Object In dt_datos.Rows
            ' Nullable text columns go through IsDBNull so that a database null becomes an empty
            ' string.
            tb_empleado_seleccionado.Text = IIf(IsDBNull(fila("nombre_completo")), "", fila("nombre_completo"))
            tb_cod_empleado_seleccionado.Text = fila("cod_empleado")
            tb_destino_obra.Text = IIf(IsDBNull(fila("destino")), "", fila("destino"))
            tb_solicitante.Text = IIf(IsDBNull(fila("cod_solicitante")), "", fila("cod_solicitante"))
            tb_cod_solicitante.Text = IIf(IsDBNull(fila("solicitante")), "", fila("solicitante"))
            dtp_f_solicitud.Format = DateTimePickerFormat.Short
            ' A missing request date shows the current date and time instead.
            dtp_f_solicitud.Value = IIf(IsDBNull(fila("f_solicitud")), Now(), fila("f_solicitud"))
            ' When id_asunto is null, the subject combo keeps whatever selection it already had.
            If Not IsDBNull(fila("id_asunto")) Then cb_asunto.SelectedValue = fila("id_asunto")
            tb_hotel_seleccionado.Text = fila("cod_hotel")
            tb_id_hotel_seleccionado.Text = fila("id_hotel")
            ' The invoice number is cleared rather than loaded from the row.
            tb_num_factura.ResetText()
            Dim dt_tipo_habitacion As New DataTable
            ' Only room types of this row's hotel that are not marked deleted (f_eliminar IS NULL)
            ' are listed, displaying the pax-type code with id_tipo_habitacion as the value.
            dt_tipo_habitacion = c.consulta_datatable("SELECT th.cod_tipo_habitacion_pax as cod_tipo_habitacion, t.id_tipo_habitacion FROM cptcn_tipos_habitacion as t 
        LEFT JOIN cptcn_tipos_habitacion_pax as th ON th.id_tipo_habitacion_pax=t.id_tipo_habitacion_pax WHERE t.f_eliminar IS NULL AND t.id_hotel = " & fila("id_hotel"))
            ' The combo must be reloaded before SelectedValue is set on the next line. A WinForms
            ' combo only selects a value that is present in its current items.
            c.cargar_combobox(cb_tipo_habitacion, dt_tipo_habitacion, "cod_tipo_habitacion", "id_tipo_habitacion")
            cb_tipo_habitacion.SelectedValue = fila("id_tipo_habitacion")
            cb_regimen.SelectedValue = fila("id_regimen_alojamiento")
            cb_canal_reserva.SelectedValue = fila("id_canal_reserva")
            ' A value of "0" selects "no" and leaves the amount and refund-mode boxes unchanged.
            ' Any other value, such as "1", selects "yes" and fills both boxes from importe and
            ' modo_devolucion.
            If fila("descuento_empleado") = "0" Then
                rb_descuento_no.Checked = True
                rb_descuento_si.Checked = False
            Else
                rb_descuento_no.Checked = False
                rb_descuento_si.Checked = True
                tb_descuento.Text = fila("importe")
                tb_modo_devolucion.Text = fila("modo_devolucion")
            End If
            ' Format is set before Value each time, so both stay dates take the short date
            ' display.
            dtp_chekin.Format = DateTimePickerFormat.Short
            dtp_chekin.Value = fila("checkin")
            dtp_chekout.Format = DateTimePickerFormat.Short
            dtp_chekout.Value = fila("checkout")
            ' Null observation fields clear the text boxes instead of keeping the previous
            ' reservation's text.
            tb_observaciones_hotel.Text = IIf(IsDBNull(fila("texto_hotel")), "", fila("texto_hotel"))
            tb_observaciones_internas.Text = IIf(IsDBNull(fila("observaciones")), "", fila("observaciones"))
        Next
    End Sub
End Class
