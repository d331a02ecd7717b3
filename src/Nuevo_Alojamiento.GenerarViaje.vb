' Saves a transport booking for a trip from the form's input. The click handler checks the dates,
' transport, company and subject, then asks crear_dt_viajes for a one-row DataTable that has
' columns only for the fields filled in, and inserts it into cptcn_viajes_reservas through
' ConsultasCaptador.insert_tabla. Each control is found by name inside its group box through
' ObtenerControles rather than referenced directly. When gb_multiple holds an employee grid, the
' same row is inserted once per grid row with only cod_empleado changed; otherwise one insert is
' made for the selected employee. After saving, the handler blanks the date display, removes the
' grid's panel and reports the outcome.
Imports System.Data.SqlClient
Imports System.Drawing.Color
Imports System.Net.Mail
Imports System.Net.Mime.MediaTypeNames
Imports System.Runtime.Remoting.Channels
Imports System.Drawing.Drawing2D
Imports System.Diagnostics.Eventing
Imports System.DirectoryServices
Imports System.Security.Policy
Imports MySqlConnector
Imports Renci.SshNet


Partial Public Class Nuevo_Alojamiento
    Inherits System.Windows.Forms.Form

    Private Sub bt_generar_viaje_Click(sender As Object, e As EventArgs)

        ' ConsultasCaptador is built from the form's subject, user and client ids, and each method
        ' in this class creates its own instance.
        Dim consulta = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim id_viaje As Integer
        Dim dt_reservas As New DataTable
        ' This first table only serves the column check below; the rows actually inserted come
        ' from a second call to crear_dt_viajes.
        dt_reservas = crear_dt_viajes()
        Dim dtg_multiple As New DataGridView
        Dim dtg_compartido As Integer
        Dim var As Integer = 0

        ' The flag becomes 1 when gb_multiple holds a grid named dtg_multiple or dtg_compartido,
        ' while dtg_multiple is left holding the last grid the loop visited, whatever its name.
        For Each ctrl As Control In consulta.ObtenerControles(Of DataGridView)(gb_multiple)
            dtg_multiple = ctrl
            If dtg_multiple.Name = "dtg_multiple" Then
                dtg_compartido = 1
            ElseIf dtg_multiple.Name = "dtg_compartido" Then
                dtg_compartido = 1
            End If
        Next

        ' Each lookup starts from a new, unattached control, so a control that is not found gives
        ' empty text or an unchecked box instead of Nothing; for the two gb_transporte boxes that
        ' empty text makes the check below cancel the process.
        Dim tb_num_viaje = New TextBox
        For Each ctrl In consulta.ObtenerControles(Of TextBox)(gb_datos_transporte)

            If ctrl.Name = "tb_num_viaje" Then
                tb_num_viaje = ctrl
                Exit For

            End If

        Next
        Dim tb_medio_transporte = New TextBox
        For Each ctrl In consulta.ObtenerControles(Of TextBox)(gb_transporte)

            If ctrl.Name = "tb_medio_transporte" Then
                tb_medio_transporte = ctrl
                Exit For

            End If

        Next

        Dim tb_compañia = New TextBox
        For Each ctrl In consulta.ObtenerControles(Of TextBox)(gb_transporte)

            If ctrl.Name = "tb_compañia" Then
                tb_compañia = ctrl
                Exit For

            End If

        Next

        Dim ck_ida_vuelta = New CheckBox
        For Each ctrl In consulta.ObtenerControles(Of CheckBox)(gb_datos_transporte)

            If ctrl.Name = "ck_ida_vuelta" Then
                ck_ida_vuelta = ctrl
                Exit For

            End If

        Next

        Dim dtp_ida = New DateTimePicker
        For Each ctrl In consulta.ObtenerControles(Of DateTimePicker)(gb_datos_transporte)

            If ctrl.Name = "dtp_ida" Then
                dtp_ida = ctrl
                Exit For

            End If

        Next

        Dim dtp_vuelta = New DateTimePicker
        For Each ctrl In consulta.ObtenerControles(Of DateTimePicker)(gb_datos_transporte)

            If ctrl.Name = "dtp_vuelta" Then
                dtp_vuelta = ctrl
                Exit For

            End If
        Next


        ' For a round trip the return may not come before the outbound date. For a one-way trip
        ' only the outbound text is checked, and after a previous save that text is a single
        ' space, which Trim turns into "".
        If ck_ida_vuelta.Checked = True Then
            If dtp_vuelta.Value < dtp_ida.Value Then
                MsgBox("fechas no validas, revisar ida/vuelta. Proceso cancelado")
                Exit Sub
            End If
        ElseIf dtp_ida.Text.Trim = "" Then
            MsgBox("Revisa la fecha de ida. Proceso cancelado")
            Exit Sub
        End If

        ' Or evaluates both sides, and either empty box cancels before anything is built or saved.
        If tb_medio_transporte.Text = "" Or tb_compañia.Text = "" Then
            MsgBox("Revisa medio de transporte y compañia. Proceso cancelado")
            Exit Sub
        End If


        If cb_asunto.Text = "" Then
            MsgBox("No ha introducido asunto. Proceso cancelado")
            Exit Sub
        End If

        ' crear_dt_viajes adds a column only for a non-zero id or non-empty text, so a missing
        ' column means that field was blank or resolved to 0. Example: a blank tb_origen_ida gives
        ' no origen column, and the process stops here.
        If Not {"id_medio_transporte", "id_agencia", "origen", "destino"}.All(AddressOf dt_reservas.Columns.Contains) Then
            MsgBox("Datos incompletos")
            Exit Sub
        End If

        Dim reservas_pendientes As New List(Of String)
        Dim columnExists As Boolean

        Dim dt_reservas_1 As New DataTable
        ' A fresh one-row table is built, and it is the one whose row gets inserted on both paths.
        dt_reservas_1 = crear_dt_viajes()

        If dtg_compartido = 1 Then

            ' Every grid row reuses row 0 of the same table and overwrites only cod_empleado with
            ' the row's codigo cell, so each insert repeats the shared trip data for another
            ' employee.
            For Each fila As DataGridViewRow In dtg_multiple.Rows
                columnExists = False

                ' Verificar si la columna ya existe
                For Each col As DataColumn In dt_reservas_1.Columns
                    ' The column is absent when no single employee was selected, because
                    ' crear_dt_viajes drops a zero code; the check lets it be added only on the
                    ' first pass.
                    If col.ColumnName = "cod_empleado" Then
                        columnExists = True

                    End If

                Next

                ' Si la columna no existe, agregarla
                If Not columnExists Then
                    dt_reservas_1.Columns.Add("cod_empleado")
                End If

                ' Asignar el valor si la fila tiene datos
                dt_reservas_1.Rows(0).Item("cod_empleado") = fila.Cells("codigo").Value

                Dim nombre As String = fila.Cells("Nombre").Value
                Dim reserva_preexistente As Boolean = False

                If Not reserva_preexistente Then
                    ' insert_tabla returns an id on each call, and the variable is overwritten
                    ' each time, so only the id from the last grid row reaches tb_num_viaje.
                    id_viaje = consulta.insert_tabla(dt_reservas_1, "cptcn_viajes_reservas")

                Else
                    reservas_pendientes.Add(nombre)
                End If
            Next
            tb_num_viaje.Text = id_viaje
        Else

            ' The single path needs an employee code; an empty tb_cod_empleado_seleccionado
            ' becomes 0 in crear_dt_viajes, which leaves this column out.
            If Not dt_reservas_1.Columns.Contains("cod_empleado") Then
                MsgBox("Datos incompletos")
                Exit Sub
            End If

            Dim resultado As Boolean = False
            Dim nombre_completo As String
            ' The employee code is concatenated straight into the SQL text, and the returned name
            ' is only used if the booking is put on the pending list.
            nombre_completo = consulta.consulta_string("SELECT nombre_completo FROM empleados WHERE cod_empleado = " & dt_reservas_1.Rows(0).Item("cod_empleado"), "nombre_completo")

            If Not resultado Then
                id_viaje = consulta.insert_tabla(dt_reservas_1, "cptcn_viajes_reservas")
                tb_num_viaje.Text = id_viaje


                ' A blank custom format hides the dates on screen only. Value keeps the last date,
                ' but the text is a space, so a one-way trip asks for the date again.
                dtp_ida.Format = DateTimePickerFormat.Custom
                dtp_ida.CustomFormat = " "
                dtp_vuelta.Format = DateTimePickerFormat.Custom
                dtp_vuelta.CustomFormat = " "
            Else

                reservas_pendientes.Add(nombre_completo)

            End If

        End If

        ' The employee list in gb_multiple is removed after saving, so the next click no longer
        ' finds its grid and takes the single-employee path.
        For Each ctrl In consulta.ObtenerControles(Of TableLayoutPanel)(gb_multiple)
            gb_multiple.Text = "Multiple / Compartido"
            gb_multiple.Controls.Remove(ctrl)

        Next

        ' Both transport text boxes are switched back on here after either path.
        tb_medio_transporte.Enabled = True
        tb_compañia.Enabled = True

        ' Mostrar los empleados con reservas pendientes
        Dim nombres = ""
        If reservas_pendientes.Count > 0 Then

            For Each reserva In reservas_pendientes
                ' Each name is put in front of the text gathered so far, so the order reverses and
                ' a trailing ", " remains for Substring to cut. Example: A then B gives "A, ",
                ' then "B, A, ", then "B, A".
                nombres = reserva & ", " & nombres
            Next
            nombres = nombres.Substring(0, nombres.Length - 2)

            MsgBox("Los siguientes empleados: " & nombres & " tienen una reserva activa en las fechas indicadas. " _
                    & "No se ha generado la reserva actual para los empleados relacionados. El resto se han generado corrrectamente")
            reservas_pendientes = Nothing
        Else
            MsgBox("Reserva guardada")
        End If



    End Sub

    ''' <summary>
    ''' Builds the one-row reservation table by looking up each named control in its group box and
    ''' reading its value. A field whose control is not found keeps its default of 0 or "". Only the
    ''' ids and texts that are set become columns, plus the fixed compartida, e_crear and f_crear.
    ''' </summary>
    Function crear_dt_viajes() As DataTable
        Dim consulta = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim cod_empleado As Integer = 0
        Dim destino_obra As String = ""
        Dim medio_transporte As Integer = 0
        Dim agencia As Integer = 0
        Dim solicitante As Integer = 0
        Dim f_solicitud As String = ""
        Dim asunto As Integer = 0
        Dim ida_vuelta As String = ""
        Dim ida As String = ""
        Dim vuelta As String = ""
        Dim precio As String = ""
        Dim origen As String = ""
        Dim destino As String = ""
        Dim observaciones As String = ""
        Dim observaciones_ As String = ""
        Dim compartida As String = "0"

        For Each ctrl In consulta.ObtenerControles(Of TextBox)(gb_datos_reserva_hotel)
            Dim tb_cod_empleado_seleccionado = New TextBox
            If ctrl.Name = "tb_cod_empleado_seleccionado" Then
                tb_cod_empleado_seleccionado = ctrl
                ' IIf returns Object, so the text is converted to Integer on assignment:
                ' non-numeric text raises an error, and empty text gives 0, which later leaves
                ' cod_empleado out of the table.
                cod_empleado = IIf(tb_cod_empleado_seleccionado.Text = "", 0, tb_cod_empleado_seleccionado.Text)
                Exit For
            End If
        Next

        For Each ctrl In consulta.ObtenerControles(Of TextBox)(gb_datos_reserva_hotel)
            Dim tb_destino_obra = New TextBox
            If ctrl.Name = "tb_destino_obra" Then
                tb_destino_obra = ctrl
                destino_obra = IIf(tb_destino_obra.Text = "", "", tb_destino_obra.Text)
                Exit For
            End If
        Next

        For Each ctrl In consulta.ObtenerControles(Of TextBox)(gb_transporte)
            Dim tb_medio_transporte = New TextBox
            If ctrl.Name = "tb_medio_transporte" Then
                tb_medio_transporte = ctrl
                ' IIf evaluates both branches, so id_dato runs even when the box is empty, though
                ' its result is only used when text is present; a 0 from either case drops
                ' id_medio_transporte.
                medio_transporte = IIf(tb_medio_transporte.Text = "", 0, consulta.id_dato(tb_medio_transporte.Text))
                Exit For
            End If
        Next

        For Each ctrl In consulta.ObtenerControles(Of TextBox)(gb_transporte)
            Dim tb_compañia = New TextBox
            If ctrl.Name = "tb_compañia" Then
                tb_compañia = ctrl
                agencia = IIf(tb_compañia.Text = "", 0, consulta.id_dato(tb_compañia.Text))
                Exit For
            End If
        Next

        For Each ctrl In consulta.ObtenerControles(Of TextBox)(gb_Solicitante)
            Dim tb_cod_solicitante = New TextBox
            If ctrl.Name = "tb_cod_solicitante" Then
                tb_cod_solicitante = ctrl
                solicitante = IIf(tb_cod_solicitante.Text = "", 0, tb_cod_solicitante.Text)
                Exit For
            End If
        Next

        For Each ctrl In consulta.ObtenerControles(Of ComboBox)(gb_Solicitante)
            Dim cb_asunto = New ComboBox
            If ctrl.Name = "cb_asunto" Then
                cb_asunto = ctrl
                ' The combo's SelectedValue becomes the subject id only when the combo shows text;
                ' otherwise 0 leaves id_asunto out.
                asunto = IIf(cb_asunto.Text = "", 0, cb_asunto.SelectedValue)
                Exit For
            End If
        Next

        For Each ctrl In consulta.ObtenerControles(Of DateTimePicker)(gb_Solicitante)
            Dim dtp_f_solicitud = New DateTimePicker
            If ctrl.Name = "dtp_f_solicitud" Then
                dtp_f_solicitud = ctrl
                ' Dates are stored as yyyy-MM-dd text, independent of the machine's regional
                ' format.
                f_solicitud = dtp_f_solicitud.Value.ToString("yyyy-MM-dd")
                Exit For
            End If
        Next

        For Each ctrl In consulta.ObtenerControles(Of TextBox)(gb_observaciones)
            Dim tb_observaciones_internas = New TextBox
            If ctrl.Name = "tb_observaciones_internas" Then
                tb_observaciones_internas = ctrl
                ' An empty box gives "", so this column, texto_viaje, origen and destino are left
                ' out when nothing was typed.
                observaciones = tb_observaciones_internas.Text
                Exit For
            End If
        Next

        For Each ctrl In consulta.ObtenerControles(Of TextBox)(gb_observaciones)
            Dim tb_observaciones_transporte = New TextBox
            If ctrl.Name = "tb_observaciones_transporte" Then
                tb_observaciones_transporte = ctrl
                observaciones_ = tb_observaciones_transporte.Text
                Exit For
            End If
        Next

        For Each ctrl In consulta.ObtenerControles(Of DateTimePicker)(gb_datos_transporte)
            Dim dtp_ida = New DateTimePicker
            If ctrl.Name = "dtp_ida" Then
                dtp_ida = ctrl
                ' DateTimePicker.Value always holds a date, so ida and vuelta are never empty and
                ' both columns are always added, vuelta included for a one-way trip.
                ida = dtp_ida.Value.ToString("yyyy-MM-dd")
                Exit For
            End If
        Next

        For Each ctrl In consulta.ObtenerControles(Of DateTimePicker)(gb_datos_transporte)
            Dim dtp_vuelta = New DateTimePicker
            If ctrl.Name = "dtp_vuelta" Then
                dtp_vuelta = ctrl
                vuelta = dtp_vuelta.Value.ToString("yyyy-MM-dd")
                Exit For
            End If
        Next

        For Each ctrl In consulta.ObtenerControles(Of CheckBox)(gb_datos_transporte)
            Dim ck_ida_vuelta = New CheckBox
            If ctrl.Name = "ck_ida_vuelta" Then
                ck_ida_vuelta = ctrl
                ' The checkbox decides the trip type text, "ida-vuelta" when checked and "ida"
                ' otherwise, so this column is always present.
                ida_vuelta = IIf(ck_ida_vuelta.Checked, "ida-vuelta", "ida")
                Exit For
            End If
        Next

        For Each ctrl In consulta.ObtenerControles(Of TextBox)(gb_datos_transporte)
            Dim tb_precio = New TextBox
            If ctrl.Name = "tb_precio" Then
                tb_precio = ctrl
                ' A decimal comma is turned into a point, so "12,5" becomes "12.5"; an empty box
                ' gives 0, which is stored in the String variable as "0".
                precio = IIf(tb_precio.Text = "", 0, tb_precio.Text.Replace(",", "."))
                Exit For
            End If
        Next

        For Each ctrl In consulta.ObtenerControles(Of TextBox)(gb_datos_transporte)
            Dim tb_origen_ida = New TextBox
            If ctrl.Name = "tb_origen_ida" Then
                tb_origen_ida = ctrl
                origen = tb_origen_ida.Text
                Exit For
            End If
        Next

        For Each ctrl In consulta.ObtenerControles(Of TextBox)(gb_datos_transporte)
            Dim tb_destino_ida = New TextBox
            If ctrl.Name = "tb_destino_ida" Then
                tb_destino_ida = ctrl
                destino = tb_destino_ida.Text
                Exit For
            End If
        Next

        Dim dt_reservas As New DataTable
        ' The row is created before any column exists; each column is added to the table and its
        ' value set on the row immediately after.
        Dim dr_reservas As DataRow = dt_reservas.NewRow
        ' These conditional columns are what the click handler checks by name, so any change to a
        ' condition here changes which input it accepts.
        If cod_empleado <> 0 Then
            dt_reservas.Columns.Add("cod_empleado")
            dr_reservas("cod_empleado") = cod_empleado
        End If
        If medio_transporte <> 0 Then
            dt_reservas.Columns.Add("id_medio_transporte")
            dr_reservas("id_medio_transporte") = medio_transporte
        End If
        If asunto <> 0 Then
            dt_reservas.Columns.Add("id_asunto")
            dr_reservas("id_asunto") = asunto
        End If
        If agencia <> 0 Then
            dt_reservas.Columns.Add("id_agencia")
            dr_reservas("id_agencia") = agencia
        End If
        If ida_vuelta <> "" Then
            dt_reservas.Columns.Add("ida_vuelta")
            dr_reservas("ida_vuelta") = ida_vuelta
        End If
        If ida <> "" Then
            dt_reservas.Columns.Add("ida")
            dr_reservas("ida") = ida
        End If
        If vuelta <> "" Then
            dt_reservas.Columns.Add("vuelta")
            dr_reservas("vuelta") = vuelta
        End If
        If solicitante <> 0 Then
            dt_reservas.Columns.Add("solicitante")
            dr_reservas("solicitante") = solicitante
        End If
        If f_solicitud <> "" Then
            dt_reservas.Columns.Add("f_solicitud")
            dr_reservas("f_solicitud") = f_solicitud
        End If
        If observaciones <> "" Then
            dt_reservas.Columns.Add("observaciones")
            dr_reservas("observaciones") = observaciones
        End If
        If observaciones_ <> "" Then
            dt_reservas.Columns.Add("texto_viaje")
            dr_reservas("texto_viaje") = observaciones_
        End If
        If destino_obra <> "" Then
            dt_reservas.Columns.Add("destino_obra")
            dr_reservas("destino_obra") = destino_obra
        End If
        If origen <> "" Then
            dt_reservas.Columns.Add("origen")
            dr_reservas("origen") = origen
        End If
        If destino <> "" Then
            dt_reservas.Columns.Add("destino")
            dr_reservas("destino") = destino
        End If
        ' compartida is always "0" on both paths, and e_crear and f_crear record the current user
        ' id and the time the table was built.
        dt_reservas.Columns.Add("compartida")
        dr_reservas("compartida") = compartida

        dt_reservas.Columns.Add("e_crear")
        dr_reservas("e_crear") = _auth_id
        dt_reservas.Columns.Add("f_crear")
        dr_reservas("f_crear") = Now()
        dt_reservas.Rows.Add(dr_reservas)

        Return dt_reservas
    End Function

End Class
