Partial Public Class Nuevo_Alojamiento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates the dates and the built table, then inserts one booking per employee. The
    ''' employees come from a grid in gb_multiple when one exists, otherwise from the single
    ''' employee in the built table. Any failed check shows a message and stops before anything is
    ''' saved, and employees that tiene_reserva_hotel reports are skipped and listed at the end.
    ''' </summary>
    Private Sub btGenerar_alojamiento_Click(sender As Object, e As EventArgs)

        Dim cptcn As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim nueva_reserva As Integer

        Dim dt As New Data.DataTable
        dt = crear_dt_alojamientos()
        ' A builder that returns Nothing ends the click here, before any control lookup or
        ' message.
        If dt Is Nothing Then Exit Sub

        Dim dtg As New DataGridView

        Dim encontrado As Integer = 0
        Dim encontrado_compartido As Integer = 0
        Dim contador As Integer = 0

        ' dtg takes every grid found, so the last one enumerated is the one saved from. A
        ' dtg_compartido seen after dtg_multiple resets encontrado to 0, which sends the save
        ' through the shared path.
        For Each prueba As Control In cptcn.ObtenerControles(Of DataGridView)(Me.gb_multiple)

            dtg = prueba

            If dtg.Name = "dtg_multiple" Then
                encontrado = 1

            ElseIf dtg.Name = "dtg_compartido" Then
                encontrado = 0
                encontrado_compartido = 1

            End If

        Next

        ' Each lookup keeps a new, unattached control when no control has that name, so its
        ' default text and value are used below.
        Dim tb_num_reserva As New TextBox

        For Each num_reserva As Control In cptcn.ObtenerControles(Of TextBox)(Me.gb_regimen_alojamiento)

            If num_reserva.Name = "tb_num_reserva" Then

                tb_num_reserva = num_reserva
                Exit For

            End If
        Next

        Dim tb_id_hotel_requerido As New TextBox

        For Each id_hotel_requerido As Control In cptcn.ObtenerControles(Of TextBox)(Me.gb_regimen_alojamiento)

            If id_hotel_requerido.Name = "tb_id_hotel_requerido" Then

                tb_id_hotel_requerido = id_hotel_requerido
                Exit For

            End If
        Next

        Dim dtp_checkin As New DateTimePicker

        For Each objeto_checkin As Control In cptcn.ObtenerControles(Of DateTimePicker)(Me.gb_regimen_alojamiento)

            If objeto_checkin.Name = "dtp_chekin" Then

                dtp_checkin = objeto_checkin
                Exit For

            End If

        Next

        Dim dtp_checkout As New DateTimePicker

        For Each objeto_checkout As Control In cptcn.ObtenerControles(Of DateTimePicker)(Me.gb_regimen_alojamiento)

            If objeto_checkout.Name = "dtp_chekout" Then

                dtp_checkout = objeto_checkout
                Exit For

            End If

        Next


        ' Checkout must be strictly later than checkin, and Value includes the time of day. Two
        ' equal values, for example the same day and time, cancel the save.
        If dtp_checkout.Value <= dtp_checkin.Value Then
            MsgBox("fechas no validas, revisar checkin/checkout. Proceso cancelado")
            Exit Sub

        ElseIf Not {"id_hotel", "id_tipo_habitacion", "id_regimen_alojamiento", "id_canal_reserva"}.All(AddressOf dt.Columns.Contains) Then

            ' The built table gets these columns only from its builder, so a missing one here
            ' means that field did not reach the row.
            MsgBox("Datos incompletos")
            Exit Sub

        ElseIf dtp_checkin.Text.Trim = "" Or dtp_checkout.Text.Trim = "" Or cb_asunto.Text = "" Then

            MsgBox("No ha introducido asunto o fechas de checkin-checkout. Proceso cancelado")
            Exit Sub

        End If

        Dim _lista_empleados As New List(Of String)
        Dim nombre As String

        Dim dt_reservas As New Data.DataTable
        ' Working on a copy keeps dt unchanged for the checkin and checkout reads below, while
        ' cod_empleado and compartida are written into the copy.
        dt_reservas = dt.Copy

        Dim nombre_empleado As String
        Dim id_hotel_requerido_num As Integer


        If encontrado = 1 Then

            'guardar reserva fila por fila
            Dim pas As Boolean

            ' The copy's single row is reused for every grid row. Each pass overwrites
            ' cod_empleado and inserts again, so nueva_reserva ends holding the id of the last
            ' insert.
            For Each fila As DataGridViewRow In dtg.Rows

                pas = False
                ' The column is added on the first pass only. Later passes find it and just
                ' overwrite the value.
                For Each camps As DataColumn In dt_reservas.Columns

                    If camps.ColumnName = "cod_empleado" Then
                        pas = True
                    End If
                Next

                If pas = False Then
                    dt_reservas.Columns.Add("cod_empleado")
                End If

                dt_reservas.Rows(0)("cod_empleado") = fila.Cells("codigo").Value

                nombre = fila.Cells("Nombre").Value

                Dim tiene_reserva As Boolean

                ' A True result skips the insert for this employee and keeps the name for the
                ' closing message.
                tiene_reserva = tiene_reserva_hotel(dt_reservas.Rows(0)("cod_empleado"), -1, dt.Rows(0)("checkin"), dt.Rows(0)("checkout"))

                If Not tiene_reserva Then

                    nueva_reserva = cptcn.insert_tabla(dt_reservas, "cptcn_hotel_reservas")

                    'actualizamos el id_reserva en la tabla de hoteles_requeridos
                    If tb_id_hotel_requerido.Text <> "" AndAlso Integer.TryParse(tb_id_hotel_requerido.Text, id_hotel_requerido_num) Then
                        ' Each insert in the loop rewrites the same cptcn_hotel_requeridos row, so
                        ' it ends pointing at the last booking inserted.
                        cptcn.ejecutar_update("UPDATE cptcn_hotel_requeridos SET id_reserva = " & nueva_reserva & " WHERE id_hotel_requerido = " & id_hotel_requerido_num)
                    End If

                Else

                    _lista_empleados.Add(nombre)

                End If

            Next

            ' If every employee was skipped, no insert ran and nueva_reserva keeps its Integer
            ' default, so the box shows "0".
            tb_num_reserva.Text = nueva_reserva

            MsgBox("Reservas guardadas")

        ElseIf encontrado_compartido = 1 Then

            ' The flag is set once on the shared row before the loop, so every booking inserted
            ' from this grid carries "1".
            dt_reservas.Rows(0)("compartida") = "1"

            'guardar reserva fila por fila
            Dim pas As Boolean

            For Each fila As DataGridViewRow In dtg.Rows

                pas = False
                For Each camps As DataColumn In dt_reservas.Columns

                    If camps.ColumnName = "cod_empleado" Then
                        pas = True
                    End If
                Next

                If pas = False Then
                    dt_reservas.Columns.Add("cod_empleado")
                End If

                dt_reservas.Rows(0)("cod_empleado") = fila.Cells("codigo").Value

                nombre = fila.Cells("Nombre").Value

                Dim tiene_reserva As Boolean

                tiene_reserva = tiene_reserva_hotel(dt_reservas.Rows(0)("cod_empleado"), -1, dt.Rows(0)("checkin"), dt.Rows(0)("checkout"))

                If Not tiene_reserva Then

                    nueva_reserva = cptcn.insert_tabla(dt_reservas, "cptcn_hotel_reservas")

                    'actualizamos el id_reserva en la tabla de hoteles_requeridos
                    If tb_id_hotel_requerido.Text <> "" AndAlso Integer.TryParse(tb_id_hotel_requerido.Text, id_hotel_requerido_num) Then
                        cptcn.ejecutar_update("UPDATE cptcn_hotel_requeridos SET id_reserva = " & nueva_reserva & " WHERE id_hotel_requerido = " & id_hotel_requerido_num)
                    End If

                Else

                    _lista_empleados.Add(nombre)

                End If

            Next

            tb_num_reserva.Text = nueva_reserva

            MsgBox("Reservas guardadas")

        Else
            'insertamos la reserva
            If Not dt_reservas.Columns.Contains("cod_empleado") Then

                ' The single-employee path needs the built table to carry an employee code.
                MsgBox("Datos incompletos")
                Exit Sub

            End If

            ' The name is used only in the closing message, when this employee already has a
            ' booking.
            nombre_empleado = cptcn.consulta_string("SELECT nombre_completo FROM empleados WHERE cod_empleado = " & dt_reservas.Rows(0)("cod_empleado"), "nombre_completo")

            Dim tiene_rva As Boolean

            tiene_rva = tiene_reserva_hotel(dt_reservas.Rows(0)("cod_empleado"), -1, dt.Rows(0)("checkin"), dt.Rows(0)("checkout"))

            If Not tiene_rva Then

                nueva_reserva = cptcn.insert_tabla(dt_reservas, "cptcn_hotel_reservas")

                'actualizamos el id_reserva en la tabla de hoteles_requeridos
                If tb_id_hotel_requerido.Text <> "" AndAlso Integer.TryParse(tb_id_hotel_requerido.Text, id_hotel_requerido_num) Then
                    cptcn.ejecutar_update("UPDATE cptcn_hotel_requeridos SET id_reserva = " & nueva_reserva & " WHERE id_hotel_requerido = " & id_hotel_requerido_num)
                End If

                tb_num_reserva.Text = nueva_reserva
                ' A blank custom format hides the dates on screen only. Value keeps the last
                ' dates, so the checkout-after-checkin test still compares them on the next click.
                dtp_checkin.Format = DateTimePickerFormat.Custom
                dtp_checkin.CustomFormat = " "
                dtp_checkout.Format = DateTimePickerFormat.Custom
                dtp_checkout.CustomFormat = " "

            Else
                _lista_empleados.Add(nombre_empleado)

            End If

        End If


        ' This runs after every path that saves, including when some employees were skipped, and
        ' it relabels the group box for each panel removed.
        For Each prueba_general As TableLayoutPanel In cptcn.ObtenerControles(Of TableLayoutPanel)(Me.gb_multiple)

            gb_multiple.Text = "Multiple / Compartido"
            gb_multiple.Controls.Remove(prueba_general)

        Next

        Dim mensaje As String = ""
        If _lista_empleados.Count > 0 Then

            For Each empleado As String In _lista_empleados

                ' Each name goes in front of the earlier ones, so the list is reversed: A then B
                ' gives "B, A, ".
                mensaje = empleado & ", " & mensaje

            Next

            ' The list is non-empty here, so at least ", " is present to drop.
            mensaje = mensaje.Substring(0, mensaje.Length - 2)
            MsgBox("Los siguientes empleados: " & mensaje & " tienen una reserva activa en las fechas indicadas. No se ha generado la reserva actual para los empleados relacionados. El resto se han generado corrrectamente")

            _lista_empleados = Nothing

        Else
            MsgBox("Reserva guardada")

        End If

    End Sub

End Class
