' Creates, modifies and displays hotel reservations on the accommodation form. Creation reads the
' form into a one-row table through crear_dt_alojamientos. Depending on the multiple and
' compartido flags, it then inserts one reservation per employee listed in
' dgv_alojamiento_multiple, or a single one for the employee already in that row. Any employee
' that tiene_reserva_hotel reports as already booked for the dates is skipped. Each inserted id is
' written to the linked cptcn_hotel_requeridos row whenever tb_id_hotel_requerido holds an
' integer. Modification repeats the overlap check with the reservation's own number and then
' writes through update_insert_select_tabla. datos_pestaña_hotel detaches the tbh_poblacion
' TextChanged handler while it fills the hotel and room-type controls, and reattaches it at the
' end.
Imports MySqlConnector

Partial Public Class Alojamientos
    Inherits System.Windows.Forms.Form

    '0:unico, 1: multiple, 2: multiple compartido

    Private Sub btGenerar_alojamiento_Click(sender As Object, e As EventArgs) Handles btGenerar_alojamiento.Click
        Dim f As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' Stays 0 until an insert succeeds. In the multi-employee branches it ends as the id of
        ' the last insert, which is what tbN_reserva shows.
        Dim id_reserva_hotel As Integer
        Dim id_hotel_requerido As Integer
        Dim str_str_mensaje As String

        Dim tabla_alojamiento As New DataTable
        ' Only row 0 of this table is read: the four required ids, and the checkin/checkout values
        ' passed to tiene_reserva_hotel.
        tabla_alojamiento = crear_dt_alojamientos()

        ' Checkout must be strictly later than checkin, so a same-day stay is also rejected.
        If dtp_checkout.Value <= dtp_checkin.Value Then
            MsgBox("fechas no validas, revisar checkin/checkout. Proceso cancelado")
            Return
        End If

        ' Not binds looser than the comparison, so the process is cancelled if any one of the four
        ' ids is 0 or negative.
        If Not tabla_alojamiento.Rows(0).Item("id_hotel") > 0 Or
           Not tabla_alojamiento.Rows(0).Item("id_tipo_habitacion") > 0 Or
           Not tabla_alojamiento.Rows(0).Item("id_regimen_alojamiento") > 0 Or
           Not tabla_alojamiento.Rows(0).Item("id_canal_reserva") > 0 Then
            MsgBox("Datos incompletos")
            Return
        End If

        If dtp_checkin.Text = "" Or dtp_checkout.Text = "" Or cb_asunto_reserva.Text = "" Then
            MsgBox("No ha introducido asunto o fechas de checkin-checkout. Proceso cancelado")
            Return
        End If

        Dim l_empleado_reserva As New List(Of String)
        Dim DataTableultimate As New DataTable
        ' This second table, built the same way, is the one actually inserted. Its row 0 is reused
        ' for every employee, and only cod_empleado changes between inserts.
        DataTableultimate = crear_dt_alojamientos()
        ' multiple is tested before compartido, so when both equal 1 the multiple branch runs and
        ' compartida is never set.
        If multiple = 1 Then
            For Each row As DataGridViewRow In dgv_alojamiento_multiple.Rows

                ' Verificar si la columna existe antes de intentar agregarla
                Dim columnaExiste As Boolean = False
                ' The column is added at most once. Later grid rows only overwrite its value in
                ' row 0.
                For Each columna As DataColumn In DataTableultimate.Columns
                    If columna.ColumnName = "cod_empleado" Then
                        columnaExiste = True
                    End If
                Next

                ' Agregar la columna si no existe
                If Not columnaExiste Then
                    DataTableultimate.Columns.Add("cod_empleado")
                End If
                DataTableultimate.Rows(0)("cod_empleado") = row.Cells("codigo").Value
                Dim nombre_apellidos_empleado As String = row.Cells("Nombre").Value

                'Comprobar reservas activas sobre la misma fecha del empleado
                Dim reserva_hotel_activo As Boolean = tiene_reserva_hotel(CInt(DataTableultimate.Rows(0)("cod_empleado")), -1, CStr(tabla_alojamiento.Rows(0)("checkin")), CStr(tabla_alojamiento.Rows(0)("checkout")))

                ' -1 is passed where the modify handler passes the number of the reservation being
                ' edited. On an overlap the employee is only collected for the final message, and
                ' nothing is inserted.
                If reserva_hotel_activo = False Then
                    id_reserva_hotel = f.insert_tabla(DataTableultimate, "cptcn_hotel_reservas")
                    If Integer.TryParse(tb_id_hotel_requerido.Text, id_hotel_requerido) Then
                        ' Every employee's insert updates the same requested-hotel row, so that
                        ' row ends up pointing at the last reservation inserted.
                        f.ejecutar_update("UPDATE cptcn_hotel_requeridos SET id_reserva = " & id_reserva_hotel & " WHERE id_hotel_requerido = " & id_hotel_requerido)
                    End If
                Else
                    l_empleado_reserva.Add(nombre_apellidos_empleado) 'Genera una lista de empleados que tiene reserva activa para meter en el mensaje
                End If
            Next
            ' Shows 0 if every employee was skipped.
            tbN_reserva.Text = id_reserva_hotel

            dgv_alojamiento_multiple.Rows.Clear()
            ' This message appears even when all employees were skipped. The summary after the
            ' branches follows it either way.
            MsgBox("Reservas guardadas")
        ElseIf compartido = 1 Then
            ' Set once before the loop, so every insert in this branch carries compartida = "1".
            DataTableultimate.Rows(0)("compartida") = "1"
            For Each row As DataGridViewRow In dgv_alojamiento_multiple.Rows

                ' Verificar si la columna existe antes de intentar agregarla
                Dim columnaExiste As Boolean = False
                For Each columna As DataColumn In DataTableultimate.Columns
                    If columna.ColumnName = "cod_empleado" Then
                        columnaExiste = True
                    End If
                Next

                ' Agregar la columna si no existe
                If Not columnaExiste Then
                    DataTableultimate.Columns.Add("cod_empleado")
                End If
                DataTableultimate.Rows(0)("cod_empleado") = row.Cells("codigo").Value
                Dim nombre_apellidos_empleado As String = row.Cells("Nombre").Value

                'Comprobar reservas activas sobre la misma fecha del empleado
                Dim reserva_hotel_activo As Boolean = tiene_reserva_hotel(CInt(DataTableultimate.Rows(0)("cod_empleado")), -1, CStr(tabla_alojamiento.Rows(0)("checkin")), CStr(tabla_alojamiento.Rows(0)("checkout")))

                If reserva_hotel_activo = False Then
                    id_reserva_hotel = f.insert_tabla(DataTableultimate, "cptcn_hotel_reservas")
                    If Integer.TryParse(tb_id_hotel_requerido.Text, id_hotel_requerido) Then
                        f.ejecutar_update("UPDATE cptcn_hotel_requeridos SET id_reserva = " & id_reserva_hotel & " WHERE id_hotel_requerido = " & id_hotel_requerido)
                    End If
                Else
                    l_empleado_reserva.Add(nombre_apellidos_empleado) 'Genera una lista de empleados que tiene reserva activa para meter en el mensaje
                End If
            Next
            tbN_reserva.Text = id_reserva_hotel

            dgv_alojamiento_multiple.Rows.Clear()
            MsgBox("Reservas guardadas")
        Else
            'Cod empleado 0 coge login de reservas
            If Not DataTableultimate.Rows(0)("cod_empleado") > 0 Then
                MsgBox("Datos incompletos")
                Return
            End If

            ' Looked up only so the name can appear in the overlap message.
            Dim nombre_apellidos_empleado As String = consulta_string("SELECT nombre_completo FROM empleados WHERE cod_empleado = " & DataTableultimate.Rows(0)("cod_empleado"), "nombre_completo")

            'Comprobar reservas activas sobre la misma fecha del empleado
            Dim reserva_hotel_activo As Boolean = tiene_reserva_hotel(CInt(DataTableultimate.Rows(0)("cod_empleado")), -1, CStr(tabla_alojamiento.Rows(0)("checkin")), CStr(tabla_alojamiento.Rows(0)("checkout")))

            If Not reserva_hotel_activo Then
                id_reserva_hotel = f.insert_tabla(DataTableultimate, "cptcn_hotel_reservas")
                If Integer.TryParse(tb_id_hotel_requerido.Text, id_hotel_requerido) Then
                    f.ejecutar_update("UPDATE cptcn_hotel_requeridos SET id_reserva = " & id_reserva_hotel & " WHERE id_hotel_requerido = " & id_hotel_requerido)
                End If
                tbN_reserva.Text = id_reserva_hotel
                dtp_checkin.Format = DateTimePickerFormat.Custom
                ' A single-space custom format makes the pickers look blank after a successful
                ' save. Their Value is unchanged.
                dtp_checkin.CustomFormat = " "

                dtp_checkout.Format = DateTimePickerFormat.Custom
                dtp_checkout.CustomFormat = " "

                ' The DataSource is released first, because Items cannot be cleared while the
                ' combo is bound.
                cb_asunto_reserva.DataSource = Nothing
                cb_asunto_reserva.Items.Clear()
            Else
                l_empleado_reserva.Add(nombre_apellidos_empleado) 'Genera una lista de empleados que tiene reserva activa para meter en el mensaje
            End If
        End If

        str_str_mensaje = ""


        If l_empleado_reserva.Count > 0 Then
            For Each empleado As String In l_empleado_reserva
                ' Each name is prepended, so the order is reversed. For [A, B] the text grows to
                ' "A, " and then "B, A, ", and the Substring below drops the trailing comma and
                ' space to give "B, A".
                str_str_mensaje = empleado & ", " & str_str_mensaje
            Next
            str_str_mensaje = str_str_mensaje.Substring(0, str_str_mensaje.Length - 2)
            MsgBox("Los siguientes empleados: " & str_str_mensaje & " tienen una reserva activa en las fechas indicadas. No se ha generado la reserva actual para los empleados relacionados. El resto se han generado corrrectamente")
            l_empleado_reserva = Nothing
        Else
            ' Shown whenever no employee was skipped, including after the branch messages above.
            MsgBox("Reserva guardada")
        End If
    End Sub

    Private Sub bt_ModificarReserva_Click(sender As Object, e As EventArgs) Handles bt_ModificarReserva.Click
        Dim f As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        ' tbN_reserva and tbCod_empleado must hold integers, because the CInt calls below run
        ' outside the Try.
        If tbN_reserva.Text = "" Then
            MsgBox("Introduzca numero de reserva a modificar")
            Return
        End If

        Dim tiene_dto_empleado As String
        tiene_dto_empleado = IIf(rb_dto_empleado_si.Checked, "1", "0") 'Comprueba si tiene marcado descuento empleado

        Dim descuento As String
        descuento = IIf(CDbl(tiene_dto_empleado) = 0, "0", tb_descuento.Text.Replace(", ", ".")) 'Si no tiene descuento empleado no he guardado descuento

        'fechas apaisadas
        If dtp_checkout.Value <= dtp_checkin.Value Then
            MsgBox("fechas no validas, revisar checkin/checkout")
            Return
        End If
        ' Dates go to the overlap check as yyyy-MM-dd strings, so the time of day is dropped.
        Dim checkin As String = dtp_checkin.Value.ToString("yyyy-MM-dd")
        Dim checkout As String = dtp_checkout.Value.ToString("yyyy-MM-dd")

        'Comprobar reservas activas sobre la misma fecha del empleado
        Dim reserva_hotel_activo As Boolean = tiene_reserva_hotel(CInt(tbCod_empleado.Text), CInt(tbN_reserva.Text), checkin, checkout)

        ' Any overlap reported for the employee cancels the whole change before anything is
        ' written.
        If reserva_hotel_activo = True Then
            MsgBox("El empleado tiene una reserva activa en las fechas indicadas. Proceso cancelado")
            Return
        End If

        Dim tabla_alojamiento As New DataTable
        ' The table written is built by crear_dt_alojamientos, the same builder the create handler
        ' uses.
        tabla_alojamiento = crear_dt_alojamientos()

        Try
            ' The returned value becomes the shown reservation number. Any exception shows its
            ' message and leaves the text box unchanged.
            tbN_reserva.Text = f.update_insert_select_tabla(tabla_alojamiento, "cptcn_hotel_reservas", "id_hotel_reserva", CInt(tbN_reserva.Text))
            MsgBox("Se han modificado los datos indicados")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Public Sub datos_pestaña_hotel(id_hotel As Integer) 'tiene un subprocedimiento que carga los datos de hotel en tbh_poblacion.change
        ' Detached so that assigning tbh_poblacion.Text below does not run its handler.
        RemoveHandler tbh_poblacion.TextChanged, AddressOf tbh_poblacion_TextChanged

        ' Soft-deleted hotels (f_eliminar set) are excluded. If no row comes back, the hotel
        ' fields keep what they showed before.
        Dim dt_consulta_datos_hotel = consulta_datatable("Select h.id_hotel, h.cod_hotel, h.direccion, h.poblacion, h.codigo_postal, h.provincia, h.comunidad_autonoma,
h.pais, h.destino, h.e_mail, h.telefono, h.contacto, h.observaciones, h.coordenadas, h.id_cliente FROM cptcn_hoteles As h WHERE h.f_eliminar Is NULL And h.id_hotel = " & id_hotel & " ORDER BY h.cod_hotel ASC")
        For Each linea_hotel_datos In dt_consulta_datos_hotel.Rows
            ' A null column is shown as "_" rather than as empty text.
            tbh_cod_hotel.Text = If(IsDBNull(linea_hotel_datos("cod_hotel")), "_", linea_hotel_datos("cod_hotel"))
            tbh_id_hotel.Text = If(IsDBNull(linea_hotel_datos("id_hotel")), "_", linea_hotel_datos("id_hotel"))

            tbh_direccion.Text = If(IsDBNull(linea_hotel_datos("direccion")), "_", linea_hotel_datos("direccion"))
            tbh_poblacion.Text = If(IsDBNull(linea_hotel_datos("poblacion")), "_", linea_hotel_datos("poblacion"))
            tbh_cpostal.Text = If(IsDBNull(linea_hotel_datos("codigo_postal")), "_", linea_hotel_datos("codigo_postal"))
            tbh_comAutonoma.Text = If(IsDBNull(linea_hotel_datos("comunidad_autonoma")), "_", linea_hotel_datos("comunidad_autonoma"))
            cbh_provincia.Text = If(IsDBNull(linea_hotel_datos("provincia")), "_", linea_hotel_datos("provincia"))
            tbh_pais.Text = If(IsDBNull(linea_hotel_datos("pais")), "_", linea_hotel_datos("pais"))
            tbh_destino.Text = If(IsDBNull(linea_hotel_datos("destino")), "_", linea_hotel_datos("destino"))
            tbh_telefono.Text = If(IsDBNull(linea_hotel_datos("telefono")), "_", linea_hotel_datos("telefono"))
            tbh_email.Text = If(IsDBNull(linea_hotel_datos("e_mail")), "_", linea_hotel_datos("e_mail"))
            tbh_contacto.Text = If(IsDBNull(linea_hotel_datos("contacto")), "_", linea_hotel_datos("contacto"))
            tbh_coordenadas.Text = If(IsDBNull(linea_hotel_datos("coordenadas")), "_", linea_hotel_datos("coordenadas"))
            tbh_observaciones.Text = If(IsDBNull(linea_hotel_datos("observaciones")), "_", linea_hotel_datos("observaciones"))

        Next

        'CONSEGUIR PESTAÑA TIPOS DE HABITACION
        'Limpiar tipos de habitacion
        For Each checkbox_tipos_hab As Control In ObtenerControles(Of CheckBox)(gbh_tiposhabitacion)
            ' Every checkbox and text box in gbh_tiposhabitacion is reset first, so a room type
            ' the hotel lacks ends up unchecked and empty.
            Dim s_th As CheckBox = CType(checkbox_tipos_hab, CheckBox)
            s_th.Checked = False
        Next
        For Each checkbox_tipos_hab As Control In ObtenerControles(Of TextBox)(gbh_tiposhabitacion)
            Dim s_th As TextBox = CType(checkbox_tipos_hab, TextBox)
            s_th.ResetText()
        Next
        ' The LEFT JOIN to prices, with tp.f_eliminar IS NULL in the WHERE, keeps room types that
        ' have no price row (their precio is null). It drops room types whose only price rows are
        ' deleted.
        Dim dt_consulta_tipos_hab As DataTable = consulta_datatable("Select t.id_hotel, th.cod_tipo_habitacion_pax As cod_tipo_habitacion, tp.precio 
From cptcn_tipos_habitacion AS t LEFT JOIN cptcn_tipos_habitacion_pax as th ON th.id_tipo_habitacion_pax=t.id_tipo_habitacion_pax 
LEFT JOIN cptcn_tipos_habitacion_precio as tp ON tp.id_tipo_habitacion=t.id_tipo_habitacion WHERE t.f_eliminar IS NULL AND tp.f_eliminar IS NULL AND t.id_hotel = " & id_hotel & "")
        For Each linea_tipo_hab In dt_consulta_tipos_hab.Rows
            For Each checkbox_tipos_hab As Control In ObtenerControles(Of CheckBox)(gbh_tiposhabitacion)
                Dim s_th As CheckBox = CType(checkbox_tipos_hab, CheckBox)
                ' Controls are matched when their name contains the lowercased code. For example,
                ' code "DBL" checks every checkbox whose name contains "dbl", so one code may
                ' match several controls.
                If s_th.Name.Contains(LCase(linea_tipo_hab("cod_tipo_habitacion"))) Then
                    s_th.Checked = True
                End If
            Next
            For Each checkbox_tipos_hab As Control In ObtenerControles(Of TextBox)(gbh_tiposhabitacion)
                Dim s_th As TextBox = CType(checkbox_tipos_hab, TextBox)
                If s_th.Name.Contains(LCase(linea_tipo_hab("cod_tipo_habitacion"))) Then
                    ' A missing price is shown as 0.
                    s_th.Text = Decimal.Parse(IIf(IsDBNull(linea_tipo_hab("precio")), 0, linea_tipo_hab("precio")))
                End If
            Next
        Next
        Dim dtmunicipio As New DataTable

        ' Filtered by the province combo's SelectedValue, with single quotes doubled for the SQL
        ' literal. A copy of the result is kept in the form's municipio field.
        dtmunicipio = consulta_datatable("SELECT poblacion FROM poblaciones2 WHERE cod_prov = '" & Convert.ToString(cbh_provincia.SelectedValue).Replace("'", "''") & "'")
        municipio = dtmunicipio.Copy

        ' Reattached only after all fields, including tbh_poblacion and municipio, have been set.
        AddHandler tbh_poblacion.TextChanged, AddressOf tbh_poblacion_TextChanged
    End Sub
End Class
