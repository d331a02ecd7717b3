' Lists accommodation bookings on the Alojamientos form, acts on the bookings selected in the
' list, and emails booking confirmations and hotel requests. The three list handlers query
' bookings through a ConsultasCaptador built from id_asunto_, _auth_id and id_cliente_. Each one
' then rebuilds a paginated grid inside the TableLayoutPanel two parent levels above the control
' that raised the event, so the layout must keep that nesting. The action handler applies the
' operation chosen by the button's Tag to every selected row and then reloads the grid. Shared
' helpers run single-value MySQL queries, build LIKE filters and hash strings, and the email
' handlers fill HTML resource templates from a booking looked up by the number in tbN_reserva.
Imports DataGridViewAutoFilter
Imports MySqlConnector
Imports System.Security.Cryptography
Imports System.Text
Imports System.Net.Mail
Imports Renci.SshNet
Imports System.Net.Mime
Imports System.Drawing.Printing
Imports System.Data.Odbc
Imports System.Data.SqlClient


Partial Public Class Alojamientos
    Inherits System.Windows.Forms.Form

#Region "LISTADO RESERVAS"

    ''' <summary>
    ''' Reloads the bookings list with all three filter arguments empty, replacing any paginated
    ''' grid already in the layout.
    ''' </summary>
    Public Sub restaurar_listado_reservas(sender As Button, e As EventArgs)
        Dim oConsultas As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dt_empleados As DataTable = New DataTable
        dt_empleados = oConsultas.GetEmpleados_Reservas_alojamiento("", "", "")
        Dim tbl As New TableLayoutPanel
        ' The button must sit two levels below the target TableLayoutPanel; any other nesting
        ' makes this assignment fail or pick the wrong container.
        tbl = sender.Parent.Parent

        ' Drops the previous dgv_paginado so that only one list occupies the cell filled below.
        For Each oControl As Control In tbl.Controls
            If TypeOf oControl Is dgv_paginado Then
                tbl.Controls.Remove(oControl)
            End If
        Next

        Dim dgv_listado = New dgv_paginado(dt_empleados, 5, 1)
        dgv_listado.Dock = DockStyle.Fill
        dgv_listado.Location = New Point(1, 1)

        ' The DataGridView sits inside a TableLayoutPanel within the dgv_paginado, so the search
        ' goes two levels deep to reach it for formatting.
        For Each control As Control In dgv_listado.Controls
            If TypeOf control Is TableLayoutPanel Then
                Dim tbl_dgv As TableLayoutPanel = CType(control, TableLayoutPanel)

                For Each contr As Control In tbl_dgv.Controls
                    If TypeOf contr Is DataGridView Then
                        Dim dgv As DataGridView = CType(contr, DataGridView)
                        formato_dtg(4, dgv)
                    End If
                Next
            End If
        Next

        ' The list goes into column 0, row 1, and spans two columns, under whatever the row-0
        ' controls are.
        tbl.Controls.Add(dgv_listado, 0, 1)
        tbl.SetColumnSpan(dgv_listado, 2)
    End Sub

    ''' <summary>
    ''' Rebuilds the list filtered to the month and year shown in the picker. Any day in March gives
    ''' mes = 3 with that day's year, so the day itself plays no part.
    ''' </summary>
    Public Sub filtro_mensual_listado_reservas(sender As DateTimePicker, e As EventArgs)
        Dim oConsultas As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dt_empleados As DataTable = New DataTable
        Dim dtp As New DateTimePicker
        dtp = sender

        Dim mes, anyo As Integer
        mes = dtp.Value.Month
        anyo = dtp.Value.Year
        ' The month and year are passed as integers, and the third filter argument is left empty.
        dt_empleados = oConsultas.GetEmpleados_Reservas_alojamiento(mes, anyo, "")
        Dim tbl As New TableLayoutPanel
        tbl = dtp.Parent.Parent

        For Each oControl As Control In tbl.Controls
            If TypeOf oControl Is dgv_paginado Then
                tbl.Controls.Remove(oControl)
            End If
        Next

        Dim dgv_listado = New dgv_paginado(dt_empleados, 5, 1)
        dgv_listado.Dock = DockStyle.Fill
        dgv_listado.Location = New Point(1, 1)

        For Each control As Control In dgv_listado.Controls
            If TypeOf control Is TableLayoutPanel Then
                Dim tbl_dgv As TableLayoutPanel = CType(control, TableLayoutPanel)

                For Each contr As Control In tbl_dgv.Controls
                    If TypeOf contr Is DataGridView Then
                        Dim dgv As DataGridView = CType(contr, DataGridView)
                        formato_dtg(4, dgv)
                    End If
                Next
            End If
        Next

        tbl.Controls.Add(dgv_listado, 0, 1)
        tbl.SetColumnSpan(dgv_listado, 2)
    End Sub

    ''' <summary>
    ''' Same rebuild as restaurar_listado_reservas, but the third argument carries the text " LIMIT
    ''' 500" instead of an empty string.
    ''' </summary>
    Public Sub actualizar_listado_reservas(sender As Button, e As EventArgs)
        Dim oConsultas As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim bt As New Button
        bt = sender
        Dim tbl As New TableLayoutPanel
        tbl = bt.Parent.Parent
        Dim dt_empleados As DataTable = New DataTable
        dt_empleados = oConsultas.GetEmpleados_Reservas_alojamiento("", "", " LIMIT 500")

        For Each oControl As Control In tbl.Controls
            If TypeOf oControl Is dgv_paginado Then
                tbl.Controls.Remove(oControl)
            End If
        Next

        Dim dgv_listado = New dgv_paginado(dt_empleados, 5, 1)
        dgv_listado.Dock = DockStyle.Fill
        dgv_listado.Location = New Point(1, 1)

        For Each control As Control In dgv_listado.Controls
            If TypeOf control Is TableLayoutPanel Then
                Dim tbl_dgv As TableLayoutPanel = CType(control, TableLayoutPanel)

                For Each contr As Control In tbl_dgv.Controls
                    If TypeOf contr Is DataGridView Then
                        Dim dgv As DataGridView = CType(contr, DataGridView)
                        formato_dtg(4, dgv)
                    End If
                Next
            End If
        Next

        tbl.Controls.Add(dgv_listado, 0, 1)
        tbl.SetColumnSpan(dgv_listado, 2)
    End Sub

    ''' <summary>
    ''' Applies the action chosen by the button's Tag to each selected booking, then clears the
    ''' search box and reloads the grid. Tag 1 marks the booking as anulado, 2 rewrites dates and
    ''' notes, 4 stamps it as deleted, and 5 stores the employee's delegation in
    ''' cptcn_categorias_jr.
    ''' </summary>
    Public Sub eventos_listado_reservas(sender As Button, e As EventArgs)
        Dim oConsultas As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim bt As New Button
        bt = sender

        Dim dgv As New DataGridView
        ' Keeps the last DataGridView returned from the container two levels up, and the loop
        ' below keeps the last TextBox from the button's own parent.
        For Each dgv_ In ObtenerControles(Of DataGridView)(bt.Parent.Parent)
            dgv = dgv_
        Next

        Dim tb_searh As New TextBox
        For Each tb In ObtenerControles(Of TextBox)(bt.Parent)
            tb_searh = tb
        Next

        ' Nothing is touched unless at least one row is selected.
        If dgv.SelectedRows.Count < 1 Then
            MsgBox("Debe seleccionar una reserva para modificar")
            Return
        End If

        ' This outer pass runs only once, and it builds dt_reservas from all currently
        ' selected grid rows.
        For Each row In dgv.SelectedRows
            Dim dt_reservas As New DataTable
            Dim dt As New DataTable
            dt = dgv.DataSource
            ' Clone copies only the schema, so dt_reservas starts empty with the same columns. The
            ' cast needs the grid's DataSource to be a DataTable.
            dt_reservas = dt.Clone

            For I As Integer = 0 To dgv.Rows.Count - 1
                If dgv.Rows(I).Selected = True Then
                    Dim dr = dt_reservas.NewRow()
                    For J As Integer = 0 To dgv.ColumnCount - 1
                        ' Cells are copied by position, so the grid's column order must match the
                        ' DataTable's column order.
                        dr(J) = dgv(J, I).Value
                    Next
                    dt_reservas.Rows.Add(dr)
                End If
            Next

            ' Holds the single row of values written back for Tag 2, with the current user and
            ' time as creation stamps.
            Dim dt_vacio As New DataTable
            dt_vacio.Columns.Add("checkin")
            dt_vacio.Columns.Add("checkout")
            dt_vacio.Columns.Add("observaciones")
            dt_vacio.Columns.Add("e_crear")
            dt_vacio.Columns.Add("f_crear")

            For Each row_ In dt_reservas.Rows
                dt_vacio.Rows.Clear()
                dt_vacio.Rows.Add(row_("checkin"), row_("checkout"), row_("observaciones"), _auth_id, Now)
                Dim n_habitacion, cod_empleado As Integer
                Dim checkin, checkout As String
                ' The "Numero" column is used as the id_hotel_reserva key in every statement
                ' below.
                n_habitacion = row_("Numero")
                cod_empleado = row_("cod_empleado")
                ' The parsed dates are stored in String variables, so they become date strings
                ' formatted by the current culture.
                checkin = DateTime.Parse(row_("checkin"))
                checkout = DateTime.Parse(row_("checkout"))

                Select Case bt.Tag
                    ' Anulment records the user and the time. An error is shown and the loop moves
                    ' on to the next row.
                    Case 1
                        Try
                            oConsultas.ejecutar_update("UPDATE cptcn_hotel_reservas SET anulado = 'anulado', f_anular = Now(), e_anular = " & _auth_id & " WHERE id_hotel_reserva = " & n_habitacion)
                        Catch ex As Exception
                            MsgBox(ex.Message)

                        End Try
                    Case 2
                        Try
                            ' The overlap check runs before the update.
                            Dim tiene_reserva As Boolean = tiene_reserva_hotel(cod_empleado, n_habitacion, checkin, checkout)

                            If tiene_reserva = True Then
                                MsgBox("El empleado tiene una reserva activa en las fechas indicadas. Proceso cancelado")
                                ' Return ends the whole handler, so later selected rows are
                                ' skipped and the grid is not reloaded.
                                Return
                            End If

                            ' Writes checkin, checkout, observaciones and the creation stamps to
                            ' the booking whose id_hotel_reserva equals n_habitacion.
                            oConsultas.update_insert_select_tabla(dt_vacio, "cptcn_hotel_reservas", "id_hotel_reserva", n_habitacion)
                            MsgBox("Se han modificado los datos indicados")
                        Catch ex As Exception
                            MsgBox(ex.Message)

                        End Try
                    ' A soft delete: the row stays and gets f_eliminar and e_eliminar set.
                    Case 4
                        Try
                            oConsultas.ejecutar_update("UPDATE cptcn_hotel_reservas SET f_eliminar = Now(), e_eliminar = " & _auth_id & " WHERE id_hotel_reserva = " & n_habitacion)
                            MsgBox("Se ha eliminado la reserva seleccionada")
                        Catch ex As Exception
                            MsgBox(ex.Message)

                        End Try
                    Case 5
                        Try
                            Dim id_delegacion As String = ""
                            ' Takes the SelectedValue of the last ComboBox among the button's
                            ' siblings, or leaves it empty if there is none.
                            For Each control_ As Control In sender.Parent.Controls
                                If TypeOf control_ Is ComboBox Then
                                    Dim cmb As ComboBox = CType(control_, ComboBox)
                                    id_delegacion = cmb.SelectedValue
                                End If
                            Next
                            Dim dt_ As New DataTable
                            dt_.Columns.Add("id_delegacion")
                            dt_.Columns.Add("e_crear")
                            dt_.Columns.Add("f_crear")
                            dt_.Columns.Add("cod_empleado")
                            dt_.Rows.Add(id_delegacion, _auth_id, Now, cod_empleado)
                            Dim id_candidato_jr As String = oConsultas.consulta_string("SELECT id_categoria_jr FROM cptcn_categorias_jr WHERE f_eliminar IS NULL AND cod_empleado = " & cod_empleado, "id_categoria_jr")

                            ' An empty lookup result inserts a new category row; otherwise the
                            ' existing id_categoria_jr row is updated with the same values.
                            If id_candidato_jr = "" Then
                                id_candidato_jr = oConsultas.insert_tabla(dt_, "cptcn_categorias_jr")
                            Else
                                id_candidato_jr = oConsultas.update_insert_select_tabla(dt_, "cptcn_categorias_jr", "id_categoria_jr", id_candidato_jr)
                            End If

                            MsgBox("Se ha guardado delegación de empleado en seleccion de personal")
                        Catch ex As Exception
                            MsgBox(ex.Message)

                        End Try
                End Select
            Next

            tb_searh.ResetText()

            Dim dt_empleados As New DataTable
            ' The reload always uses the 500-row limit, whatever filter produced the list before.
            dt_empleados = oConsultas.GetEmpleados_Reservas_alojamiento("", "", " LIMIT 500")
            Dim bs As New BindingSource

            bs.DataSource = dt_empleados
            dgv.DataSource = dt_empleados
            Exit For
        Next
    End Sub

#End Region

#Region "SERVICIOS POST VENTA"

#End Region

#Region "FUNCIONES COMUNES"

    ''' <summary>
    ''' Runs the query on a new Conexion and returns the value of campo from the last row read that
    ''' is not DBNull. It returns "" when there are no rows or every value is null. The connection
    ''' is closed before returning.
    ''' </summary>
    Public Function consulta_string(sql As String, campo As String) As String
        Dim id As String = ""
        Dim oConexion As New Conexion
        If oConexion.isOpen = False Then oConexion.abrirConexion()
        Dim da As New MySqlDataAdapter(sql, oConexion.conexion)
        Dim reader As MySqlDataReader
        reader = oConexion.consulta(sql)

        ' The reader is closed on both branches before the connection closes.
        If Not reader.HasRows() Then
            reader.Close()
        Else
            While reader.Read()

                If Not IsDBNull(reader(campo)) Then
                    id = reader(campo)
                End If

            End While
            reader.Close()
        End If

        oConexion.cerrarConexion()
        Return id
    End Function

    ''' <summary>
    ''' Builds a WHERE fragment in which every space-separated word of tb must appear in campo. For
    ''' tb "ana lopez" and campo "nombre" it gives "(nombre like '%ana%')and (nombre like
    ''' '%lopez%')". An empty tb gives "(nombre like '%%')".
    ''' </summary>
    Public Function Get_Filtro_consulta(tb As String, campo As String) As String
        ' Splitting on a single space means consecutive spaces yield empty words, and each empty
        ' word adds a like '%%' term.
        Dim total_palabras_buscar As Integer = tb.Split(" ").Count
        Dim where_ As String = ""
        Dim l_where As String = ""

        For i As Integer = 0 To total_palabras_buscar - 1
            ' Each word is escaped before it goes inside the quoted pattern.
            Dim txt_search = escapar_literal(tb.Split(" ")(i).Trim())

            If i = 0 Then
                Dim j As Integer = 0

                If j = 0 Then
                    l_where = campo & " like '%" & txt_search & "%'"
                Else
                    l_where = l_where & " or " & campo & " like '%" & txt_search & "%'"
                End If

                j += 1
                ' The first word starts the fragment and each later word is appended with "and",
                ' so all words must match.
                where_ = "(" & l_where & ")"

            Else 'operacion "AND"
                Dim j As Integer = 0

                If j = 0 Then
                    l_where = campo & " like '%" & txt_search & "%'"
                Else
                    l_where = l_where & " or " & campo & " like '%" & txt_search & "%'"
                End If

                j += 1
                where_ = where_ & "and (" & l_where & ")"

            End If
        Next

        Return where_
    End Function

    ''' <summary>
    ''' Doubles backslashes and single quotes so the value can sit inside a single-quoted SQL
    ''' literal. O'Neil becomes O''Neil.
    ''' </summary>
    Private Function escapar_literal(valor As String) As String
        Return valor.Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Hashes the UTF-16 little-endian bytes of the string, so the result differs from an MD5 of
    ''' the UTF-8 or ASCII bytes of the same text.
    ''' </summary>
    Public Function generarMD5(ByVal sCadena As String) As String
        Dim UnicodeCode As UnicodeEncoding = New UnicodeEncoding()
        Dim MD5 As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()
        Dim Buffer() As Byte = MD5.ComputeHash(UnicodeCode.GetBytes(sCadena))
        ' The 16-byte digest always encodes to 24 Base64 characters ending in "==".
        Return Convert.ToBase64String(Buffer)
    End Function

#End Region

#Region "DESCARGA EMAILS/TELEFONOS DE LISTADO PARA PERSONAL DE SELECCION PARA ENVIAR MENSAJES"

    ''' <summary>
    ''' Enables the booking email button only while the label's text contains an "@".
    ''' </summary>
    Private Sub lbr_email_TextChanged(sender As Label, e As EventArgs) Handles lbr_email.TextChanged
        If sender.Text.Contains("@") Then
            bt_email_reserva_hotel.Enabled = True
        Else
            bt_email_reserva_hotel.Enabled = False
        End If
    End Sub

    Private Sub lbr_movil_TextChanged(sender As Label, e As EventArgs) Handles lbr_movil.TextChanged
        ' Enables the SMS button only for exactly nine characters starting with "6". "612345678"
        ' qualifies, while "+34612345678" and "912345678" do not.
        If sender.Text.Length = 9 AndAlso sender.Text.Substring(0, 1) = "6" Then
            bt_sms_reserva_hotel.Enabled = True
        Else
            bt_sms_reserva_hotel.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Loads the booking numbered in tbN_reserva with its employee, hotel, board, room-type and
    ''' channel codes. It fills the confirmation template and emails it to the address in lbr_email.
    ''' </summary>
    Private Sub bt_email_reserva_hotel_Click(sender As Object, e As EventArgs)
        Dim dt_solicitud As New DataTable
        ' Implicit conversion from the text box throws if the text is not a whole number.
        Dim id_solicitud As Integer = tbN_reserva.Text
        dt_solicitud = consulta_datatable("SELECT hr.*, e.nombre_completo, h.cod_hotel, r.cod_regimen_alojamiento, th.cod_tipo_habitacion_pax, c.cod_canal_reserva 
FROM cptcn_hotel_reservas as hr 
INNER JOIN empleados as e on e.cod_empleado=hr.cod_empleado 
INNER JOIN cptcn_hoteles as h on h.id_hotel=hr.id_hotel 
INNER JOIN cptcn_regimenes_alojamiento as r on r.id_regimen_alojamiento=hr.id_regimen_alojamiento 
INNER JOIN cptcn_tipos_habitacion as t on t.id_tipo_habitacion=hr.id_tipo_habitacion 
INNER JOIN cptcn_tipos_habitacion_pax as th on th.id_tipo_habitacion_pax=t.id_tipo_habitacion_pax 
INNER JOIN cptcn_canales_reserva as c on c.id_canal_reserva=hr.id_canal_reserva 
WHERE hr.id_hotel_reserva = " & id_solicitud)

        Dim confirmacion As String = My.Resources.confirmacion_reserva.Trim()
        Dim saludo As String = valor_saludo()
        Dim nombre_empleado As String = tbEmpleado.Text
        Dim cod_empleado As Integer
        Dim hotel As String = ""
        Dim hotel_direccion As String = ""
        Dim tipo_habitacion As String = ""
        Dim regimen As String = ""
        Dim checkin As String = ""
        Dim checkout As String = ""
        Dim observaciones As String = ""
        Dim email As String = lbr_email.Text
        ' The subject is built from tbEmpleado before the query, so it keeps the text box name
        ' even when the loop below replaces nombre_empleado.
        Dim asunto As String = "Reserva Alojamiento " & nombre_empleado
        Dim Coordenadas As String = lbr_coordenadas.Text

        ' The inner joins return no row if any linked record is missing. The placeholders then get
        ' the defaults: 0 for cod_empleado, empty strings elsewhere, and the text box name.
        For Each row_ In dt_solicitud.Rows
            cod_empleado = row_("cod_empleado")
            nombre_empleado = row_("nombre_completo")
            hotel = row_("cod_hotel")
            tipo_habitacion = row_("cod_tipo_habitacion_pax")
            regimen = row_("cod_regimen_alojamiento")
            checkin = row_("checkin")
            checkout = row_("checkout")
        Next

        ' Placeholders are replaced literally and are case-sensitive, so the template must use
        ' exactly these tokens, including the accented @Tipo_Habitación.
        confirmacion = confirmacion.Replace("@saludo", saludo).Replace("@Nombre", nombre_empleado).Replace("@Cod_em", cod_empleado).Replace("@Hotel", hotel).Replace("@Tipo_Habitación", tipo_habitacion)
        confirmacion = confirmacion.Replace("@Regimen", regimen).Replace("@Checkin", checkin).Replace("@Checkout", checkout).Replace("@Coordenadas", Coordenadas)
        ' The body is sent as an HTML alternate view encoded in UTF-8.
        Dim av As AlternateView = AlternateView.CreateAlternateViewFromString(confirmacion, Encoding.UTF8, MediaTypeNames.Text.Html)

        enviarEmail(av, email, asunto)
    End Sub

    Private Sub bt_solicitar_reserva_a_hotel_Click(sender As Object, e As EventArgs) Handles bt_solicitar_reserva_a_hotel.Click
        Dim dt_solicitud As New DataTable
        Dim id_solicitud As Integer = tbN_reserva.Text
        dt_solicitud = consulta_datatable("SELECT hr.*, e.nombre_completo, h.cod_hotel, r.cod_regimen_alojamiento, th.cod_tipo_habitacion_pax, c.cod_canal_reserva 
FROM cptcn_hotel_reservas as hr 
INNER JOIN empleados as e on e.cod_empleado=hr.cod_empleado 
INNER JOIN cptcn_hoteles as h on h.id_hotel=hr.id_hotel 
INNER JOIN cptcn_regimenes_alojamiento as r on r.id_regimen_alojamiento=hr.id_regimen_alojamiento 
INNER JOIN cptcn_tipos_habitacion as t on t.id_tipo_habitacion=hr.id_tipo_habitacion 
INNER JOIN cptcn_tipos_habitacion_pax as th on th.id_tipo_habitacion_pax=t.id_tipo_habitacion_pax 
INNER JOIN cptcn_canales_reserva as c on c.id_canal_reserva=hr.id_canal_reserva 
WHERE hr.id_hotel_reserva = " & id_solicitud)

        Dim confirmacion As String = My.Resources.mail_hoteles_para_reservar.Trim()
        Dim saludo As String = valor_saludo()
        Dim nombre_empleado As String = tbEmpleado.Text
        Dim cod_empleado As Integer
        Dim hotel As String = ""
        Dim hotel_direccion As String = ""
        Dim tipo_habitacion As String = ""
        Dim regimen As String = ""
        Dim checkin As String = ""
        Dim checkout As String = ""
        Dim observaciones As String = ""
        Dim email As String = ""
        Dim email_hotel As String = lbr_email_hotel.Text
        Dim asunto As String = "Reserva Alojamiento SOLVIREL (" & nombre_empleado & ")"

        For Each row_ In dt_solicitud.Rows
            cod_empleado = row_("cod_empleado")
            nombre_empleado = row_("nombre_completo")
            hotel = row_("cod_hotel")
            tipo_habitacion = row_("cod_tipo_habitacion_pax")
            regimen = row_("cod_regimen_alojamiento")
            checkin = row_("checkin")
            checkout = row_("checkout")
            ' A null observaciones becomes an empty string instead of raising on assignment.
            observaciones = IIf(IsDBNull(row_("observaciones")), "", row_("observaciones"))
        Next

        confirmacion = confirmacion.Replace("@saludo", saludo).Replace("@Nombre", nombre_empleado).Replace("@Cod_em", cod_empleado).Replace("@Hotel", hotel).Replace("@Tipo_Habitación", tipo_habitacion)
        confirmacion = confirmacion.Replace("@Regimen", regimen).Replace("@Checkin", checkin).Replace("@Checkout", checkout)
        Dim av As AlternateView = AlternateView.CreateAlternateViewFromString(confirmacion, Encoding.UTF8, MediaTypeNames.Text.Html)

        ' The recipient is the hotel address label, not the employee's email.
        enviarEmail(av, email_hotel, asunto)
    End Sub

#End Region

End Class
