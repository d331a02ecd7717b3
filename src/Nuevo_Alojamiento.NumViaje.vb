' Fills and resets the travel fields of the accommodation form, working on whichever group of
' controls the triggering control belongs to. Every handler first asks ConsultasCaptador.gb_padre
' for the GroupBox around the sender and then finds sibling controls by name through
' ObtenerControles, so the same code serves any copy of the group. Typing a trip number loads that
' reservation and its employees from the database into the sibling groups. One button clears all
' sibling groups, and another swaps the group's grid for a freshly built one filled with
' reservation or trip data.
Partial Public Class Nuevo_Alojamiento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads one travel reservation into the form when its number is typed. Empty or non-numeric
    ''' text leaves every field as it is. Each target control is found by name in its group; if a
    ''' name is not found, the variable keeps a new unattached control, so that field's value is
    ''' simply not shown.
    ''' </summary>
    Private Sub tb_num_viaje_TextChanged(sender As Object, e As EventArgs)

        Dim conn As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tb As New TextBox
        tb = sender
        If tb.Text.Length = 0 Then
            Exit Sub
        End If


        Dim gb_padre As New GroupBox
        gb_padre = conn.gb_padre(tb)

        Dim id_viaje_reserva As Long
        ' TryParse keeps the query to a whole number, so "12a" or a half-typed value exits without
        ' querying.
        If Not Long.TryParse(tb.Text, id_viaje_reserva) Then
            Exit Sub
        End If

        Dim dt As New DataTable
        ' The alias cod_solicitante holds the requester's full name from the second join, while
        ' vr.solicitante holds the requester's code; the row loop below relies on this swap of
        ' meanings.
        dt = conn.consulta_datatable("SELECT vr.*, e.nombre_completo, e1.nombre_completo as cod_solicitante 
FROM cptcn_viajes_reservas as vr 
LEFT JOIN empleados as e on e.cod_empleado=vr.cod_empleado 
LEFT JOIN empleados as e1 on e1.cod_empleado=vr.solicitante 
WHERE vr.id_viaje_reserva = " & id_viaje_reserva)

        Dim gb_observaciones As New GroupBox
        ' The observations, transport, hotel data and requester groups are siblings of gb_padre,
        ' so they are searched under gb_padre.Parent, while the leg fields further down are
        ' searched inside gb_padre itself.
        For Each c As GroupBox In conn.ObtenerControles(Of GroupBox)(gb_padre.Parent)
            If c.Name = "gb_observaciones" Then gb_observaciones = c : Exit For
        Next

        Dim tb_observaciones_transporte As New TextBox
        For Each c As TextBox In conn.ObtenerControles(Of TextBox)(gb_observaciones)
            If c.Name = "tb_observaciones_transporte" Then tb_observaciones_transporte = c : Exit For
        Next

        Dim tb_observaciones_internas As New TextBox
        For Each c As TextBox In conn.ObtenerControles(Of TextBox)(gb_observaciones)
            If c.Name = "tb_observaciones_internas" Then tb_observaciones_internas = c : Exit For
        Next


        Dim gb_transporte As New GroupBox
        For Each c As GroupBox In conn.ObtenerControles(Of GroupBox)(gb_padre.Parent)
            If c.Name = "gb_transporte" Then gb_transporte = c : Exit For
        Next

        Dim tb_medio_transporte As New TextBox
        For Each c As TextBox In conn.ObtenerControles(Of TextBox)(gb_transporte)
            If c.Name = "tb_medio_transporte" Then tb_medio_transporte = c : Exit For
        Next

        Dim tb_compañia As New TextBox
        For Each c As TextBox In conn.ObtenerControles(Of TextBox)(gb_transporte)
            If c.Name = "tb_compañia" Then tb_compañia = c : Exit For
        Next


        Dim gb_datos_reserva_hotel As New GroupBox
        For Each c As GroupBox In conn.ObtenerControles(Of GroupBox)(gb_padre.Parent)
            If c.Name = "gb_datos_reserva_hotel" Then gb_datos_reserva_hotel = c : Exit For
        Next

        Dim tb_empleado_seleccionado As New TextBox
        For Each c As TextBox In conn.ObtenerControles(Of TextBox)(gb_datos_reserva_hotel)
            If c.Name = "tb_empleado_seleccionado" Then tb_empleado_seleccionado = c : Exit For
        Next

        Dim tb_cod_empleado_seleccionado As New TextBox
        For Each c As TextBox In conn.ObtenerControles(Of TextBox)(gb_datos_reserva_hotel)
            If c.Name = "tb_cod_empleado_seleccionado" Then tb_cod_empleado_seleccionado = c : Exit For
        Next

        Dim tb_destino_obra As New TextBox
        For Each c As TextBox In conn.ObtenerControles(Of TextBox)(gb_datos_reserva_hotel)
            If c.Name = "tb_destino_obra" Then tb_destino_obra = c : Exit For
        Next


        Dim gb_Solicitante As New GroupBox
        For Each c As GroupBox In conn.ObtenerControles(Of GroupBox)(gb_padre.Parent)
            If c.Name = "gb_Solicitante" Then gb_Solicitante = c : Exit For
        Next

        Dim tb_solicitante As New TextBox
        For Each c As TextBox In conn.ObtenerControles(Of TextBox)(gb_Solicitante)
            If c.Name = "tb_solicitante" Then tb_solicitante = c : Exit For
        Next
        Dim tb_cod_solicitante As New TextBox
        For Each c As TextBox In conn.ObtenerControles(Of TextBox)(gb_Solicitante)
            If c.Name = "tb_cod_solicitante" Then tb_cod_solicitante = c : Exit For
        Next

        Dim cb_asunto As New ComboBox
        For Each c As ComboBox In conn.ObtenerControles(Of ComboBox)(gb_Solicitante)
            If c.Name = "cb_asunto" Then cb_asunto = c : Exit For
        Next

        Dim dtp_f_solicitud As New DateTimePicker
        For Each c As DateTimePicker In conn.ObtenerControles(Of DateTimePicker)(gb_Solicitante)
            If c.Name = "dtp_f_solicitud" Then dtp_f_solicitud = c : Exit For
        Next

        Dim tb_origen_ida As New TextBox
        For Each c As TextBox In conn.ObtenerControles(Of TextBox)(gb_padre)
            If c.Name = "tb_origen_ida" Then tb_origen_ida = c : Exit For
        Next

        Dim tb_destino_ida As New TextBox
        For Each c As TextBox In conn.ObtenerControles(Of TextBox)(gb_padre)
            If c.Name = "tb_destino_ida" Then tb_destino_ida = c : Exit For
        Next

        Dim tb_origen_vuelta As New TextBox
        For Each c As TextBox In conn.ObtenerControles(Of TextBox)(gb_padre)
            If c.Name = "tb_origen_vuelta" Then tb_origen_vuelta = c : Exit For
        Next
        Dim tb_destino_vuelta As New TextBox
        For Each c As TextBox In conn.ObtenerControles(Of TextBox)(gb_padre)
            If c.Name = "tb_destino_vuelta" Then tb_destino_vuelta = c : Exit For
        Next
        Dim ck_ida_vuelta As New CheckBox
        For Each c As CheckBox In conn.ObtenerControles(Of CheckBox)(gb_padre)
            If c.Name = "ck_ida_vuelta" Then ck_ida_vuelta = c : Exit For
        Next
        Dim dtp_ida As New DateTimePicker
        For Each c As DateTimePicker In conn.ObtenerControles(Of DateTimePicker)(gb_padre)
            If c.Name = "dtp_ida" Then dtp_ida = c : Exit For
        Next
        Dim dtp_vuelta As New DateTimePicker
        For Each c As DateTimePicker In conn.ObtenerControles(Of DateTimePicker)(gb_padre)
            If c.Name = "dtp_vuelta" Then dtp_vuelta = c : Exit For
        Next

        ' The WHERE matches a single id, so normally there is at most one row. If no row matches,
        ' nothing is changed, and if several match, the last one wins.
        For Each row In dt.Rows


            tb_empleado_seleccionado.Text = IIf(IsDBNull(row("nombre_completo")), "", row("nombre_completo"))
            ' Unlike most columns, cod_employee, origen, ida, ida_vuelta and vuelta are read
            ' without a DBNull check, so a null there fails the conversion.
            tb_cod_empleado_seleccionado.Text = row("cod_empleado")

            tb_destino_obra.Text = IIf(IsDBNull(row("destino_obra")), "", row("destino_obra"))
            tb_solicitante.Text = IIf(IsDBNull(row("cod_solicitante")), "", row("cod_solicitante"))
            tb_cod_solicitante.Text = IIf(IsDBNull(row("solicitante")), "", row("solicitante"))
            dtp_f_solicitud.Format = DateTimePickerFormat.Short
            ' A missing request date falls back to the current date and time rather than leaving
            ' the picker unchanged.
            dtp_f_solicitud.Value = IIf(IsDBNull(row("f_solicitud")), Now, row("f_solicitud"))

            If Not IsDBNull(row("id_asunto")) Then cb_asunto.SelectedValue = row("id_asunto")

            ' Only the ids are shown, wrapped in brackets: id_medio_transporte 3 becomes "(3)".
            tb_medio_transporte.Text = "(" & row("id_medio_transporte") & ")"
            tb_compañia.Text = "(" & row("id_agencia") & ")"

            tb_origen_ida.Text = row("origen")
            tb_destino_ida.Text = IIf(IsDBNull(row("destino")), "", row("destino"))
            dtp_ida.Format = DateTimePickerFormat.Short
            dtp_ida.Value = row("ida")

            ' Only the exact text "ida-vuelta" counts as a return trip. Any other value, such as
            ' "ida", takes the one-way branch.
            If row("ida_vuelta") = "ida-vuelta" Then
                ck_ida_vuelta.Checked = True
                tb_origen_vuelta.Visible = True
                tb_destino_vuelta.Visible = True
                dtp_vuelta.Visible = True

                dtp_vuelta.Format = DateTimePickerFormat.Short
                ' The return leg mirrors the outbound leg. An outbound trip from A to B gives a
                ' return trip from B to A, dated by the vuelta column.
                tb_origen_vuelta.Text = IIf(IsDBNull(row("destino")), "", row("destino"))
                tb_destino_vuelta.Text = row("origen")
                dtp_vuelta.Value = row("vuelta")
            Else
                ck_ida_vuelta.Checked = False
                tb_origen_vuelta.Visible = False
                tb_destino_vuelta.Visible = False
                dtp_vuelta.Visible = False
                dtp_vuelta.Format = DateTimePickerFormat.Short
                ' For a one-way trip, the hidden return fields are emptied and the date is reset
                ' to now, so values from a previously loaded return trip cannot linger.
                tb_origen_vuelta.ResetText()
                tb_destino_vuelta.ResetText()
                dtp_vuelta.Value = Now
            End If


            tb_observaciones_transporte.Text = IIf(IsDBNull(row("texto_viaje")), "", row("texto_viaje"))
            tb_observaciones_internas.Text = IIf(IsDBNull(row("observaciones")), "", row("observaciones"))
        Next
    End Sub

    ''' <summary>
    ''' Walks every GroupBox that shares a parent with the button's group and passes each one to
    ''' limpiar_gb. The button's own group is one of those children, so it is cleared too.
    ''' </summary>
    Private Sub bt_limpiar_campos_Click(sender As Object, e As EventArgs) Handles bt_limpiar_campos.Click
        Dim conn As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim bt As New Button
        bt = sender
        Dim gb_padre As New GroupBox
        gb_padre = conn.gb_padre(bt)
        For Each c As GroupBox In conn.ObtenerControles(Of GroupBox)(gb_padre.Parent)
            Dim gb As New GroupBox
            gb = c
            limpiar_gb(gb)
        Next

    End Sub

    ''' <summary>
    ''' Replaces the grid inside the sender's group with a new grid built by
    ''' SeleccionPersonal.crear_datagridview and filled with up to 500 rows. The button name picks
    ''' the data: "_0" loads accommodation reservations, and "_1" loads company trips.
    ''' </summary>
    Private Sub convertir_en_autofiltro(sender As Object, e As EventArgs)

        Dim form_datagridview As New Formatos_dtg(_permisos, _auth_id)
        Dim conn As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim form_candidatos As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        Dim bt As New Button
        bt = sender

        Dim gb_padre As New GroupBox
        gb_padre = conn.gb_padre(bt)

        Dim tp_global As New TableLayoutPanel
        Dim datagrid_global As New DataGridView
        Dim nuevo_datagrid As New DataGridView
        Dim dt_global As New DataTable


        ' "_0" is tested first, so a name containing both markers loads accommodation data. A name
        ' containing neither leaves dt_global as an empty table.
        If bt.Name.Contains("_0") = True Then
            dt_global = conn.GetEmpleados_Reservas_alojamiento("", "", " LIMIT 500")
        ElseIf bt.Name.Contains("_1") = True Then
            dt_global = conn.GetEmpleados_viajes_empresa("", "", " LIMIT 500")
        End If

        ' Each grid found in the group is detached from its parent, which must be a
        ' TableLayoutPanel for the assignment to succeed. A new grid is built for every one found,
        ' and only the last one is kept and placed afterwards.
        For Each c As DataGridView In conn.ObtenerControles(Of DataGridView)(gb_padre)
            datagrid_global = c
            tp_global = datagrid_global.Parent
            tp_global.Controls.Remove(datagrid_global)
            nuevo_datagrid = form_candidatos.crear_datagridview(dt_global, "dtg_relacion_reservas", 8, 0)

        Next

        ' The grid goes into column 0, row 1 and spans 10 columns and 9 rows of the panel. If the
        ' group held no grid, tp_global is still the unattached panel created above, so the new
        ' grid does not appear on the form.
        tp_global.Controls.Add(nuevo_datagrid, 0, 1)
        tp_global.SetColumnSpan(nuevo_datagrid, 10)
        tp_global.SetRowSpan(nuevo_datagrid, 9)


    End Sub

End Class
