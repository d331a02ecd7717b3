' Handles a hotel-reservation form: it loads a reservation into the controls, queues a
' confirmation message for sending, builds and saves hotel records, filters keystrokes and sends
' HTML email. The reservation number in tbN_reserva is the shared hub: recuperar_reserva writes
' it, its TextChanged handler reloads every reservation control from the joined reservation query,
' and the message button reads it again to fill the template. The message path reads template 28
' and substitutes its placeholders. It then writes one c_remesas row and one c_destinatarios row
' per mobile number, linked by the new remesa id. All rows of a batch share a hash built from
' randomizeString and indiceAleatorio. Saving a hotel goes through crear_dt_hoteles, which returns
' a one-row table holding only the filled fields, and the Guardar handler passes that table on for
' insertion.
Imports System.Net.Mail
Imports System.Security.Cryptography

Partial Public Class Alojamientos
    Inherits System.Windows.Forms.Form

    Private Sub enviarEmail(mensaje As AlternateView, destinatario As String, asunto As String)
        ' The client is created before the Try so the Finally block can dispose it; port 587 is
        ' combined with EnableSsl below.
        Dim SmtpServer As New SmtpClient(My.Settings.ServidorSMTP, 587)

        Dim mail As New MailMessage()
        Try
            ' A malformed or Nothing destinatario makes the MailAddress constructor throw; the
            ' Finally block still disposes the message, the view and the client.
            Dim address As New System.Net.Mail.MailAddress(destinatario)
            mail.To.Add(address)
            ' The string holds two addresses separated by a comma, and MailAddressCollection.Add
            ' splits it into two CC recipients.
            mail.CC.Add("reservas.uno@empresa.example,reservas.dos@empresa.example")
            mail.From = New System.Net.Mail.MailAddress("viajes@empresa.example")
            mail.IsBodyHtml = True
            mail.Subject = asunto
            ' The body travels only as the supplied AlternateView, so the caller builds the HTML
            ' (and any linked resources) before calling.
            mail.AlternateViews.Add(mensaje)
            SmtpServer.Credentials = New Net.NetworkCredential("notificaciones@empresa.example", My.Settings.ClaveSMTP)
            SmtpServer.EnableSsl = True
            SmtpServer.Send(mail)
            mail.Attachments.Dispose()
        Finally
            mail.Dispose()
            ' The view passed in is disposed here, so a caller must not reuse it after this call.
            mensaje.Dispose()
            SmtpServer.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Doubles each backslash and each single quote so the value can sit inside a quoted SQL
    ''' literal; for example O'Neil becomes O''Neil. Nothing is returned unchanged.
    ''' </summary>
    Private Function escaparSql(ByVal valor As String) As String
        If valor Is Nothing Then Return valor
        Return valor.Replace("\", "\\").Replace("'", "''")
    End Function

    Private Sub bt_sms_reserva_hotel_Click(sender As Object, e As EventArgs) Handles bt_sms_reserva_hotel.Click
        Dim sql As String = ""
        Dim sql_str As String = ""
        Dim prev As String = ""
        Dim post As String = ""

        Dim conec As New Conexion
        If conec.isOpen = False Then
            conec.abrirConexion()
        End If
        ' If several rows came back, the loop below keeps the last one; if none came back, prev
        ' and post stay empty.
        sql_str = "SELECT * FROM c_plantillas WHERE id_plantilla = 28" 'plantilla de envio reserver hotel
        Dim reader As MySqlConnector.MySqlDataReader = conec.consulta(sql_str)

        Do While reader.Read()
            prev = reader("texto_plantilla_prev")
            post = reader("texto_plantilla_post")
        Loop
        reader.Close()
        conec.cerrarConexion()

        Dim dt As New DataTable
        Dim num_reserva As Integer
        ' Implicit conversion from the text: an empty or non-integer number raises an exception
        ' here.
        num_reserva = tbN_reserva.Text
        dt = consulta_datatable("SELECT hr.*, e.nombre_completo, h.cod_hotel, h.direccion, h.telefono, h.e_mail, r.cod_regimen_alojamiento, th.cod_tipo_habitacion_pax, c.cod_canal_reserva 
FROM cptcn_hotel_reservas as hr 
INNER JOIN empleados as e on e.cod_empleado=hr.cod_empleado 
INNER JOIN cptcn_hoteles as h on h.id_hotel=hr.id_hotel 
INNER JOIN cptcn_regimenes_alojamiento as r on r.id_regimen_alojamiento=hr.id_regimen_alojamiento 
INNER JOIN cptcn_tipos_habitacion as t on t.id_tipo_habitacion=hr.id_tipo_habitacion 
INNER JOIN cptcn_tipos_habitacion_pax as th on th.id_tipo_habitacion_pax=t.id_tipo_habitacion_pax 
INNER JOIN cptcn_canales_reserva as c on c.id_canal_reserva=hr.id_canal_reserva 
WHERE hr.id_hotel_reserva = " & num_reserva)
        Dim asunto As String = My.Resources.confirmacion_reserva.Trim()
        Dim saludo As String = valor_saludo()
        Dim empleado As String = tbEmpleado.Text
        Dim num As Integer
        Dim hotel As String = ""
        Dim observaciones As String = ""
        Dim tip_hab As String = ""
        Dim regimen As String = ""
        Dim checkin As String = ""
        Dim checkout As String = ""
        Dim direccion As String = ""
        Dim comunidad As String = ""
        Dim sql_telefono As String = ""
        Dim sql_email As String = ""

        Dim movil As String = lbr_movil.Text
        Dim email As String = "Reserva Alojamiento " & empleado
        Dim coordenadas As String = lbr_coordenadas.Text

        ' With several rows the last one wins. With none, num stays 0 and empleado keeps the name
        ' already shown in tbEmpleado.
        For Each dr As DataRow In dt.Rows
            num = dr.Item("cod_empleado")
            empleado = dr.Item("nombre_completo")
            hotel = dr.Item("cod_hotel")
            tip_hab = dr.Item("cod_tipo_habitacion_pax")
            regimen = dr.Item("cod_regimen_alojamiento")
            checkin = dr.Item("checkin")
            checkout = dr.Item("checkout")
            direccion = dr.Item("direccion")
            sql_telefono = dr.Item("telefono")
            sql_email = dr.Item("e_mail")
            ' IIf evaluates both branches, which is harmless here because both only read the row;
            ' DBNull becomes an empty string.
            observaciones = IIf(IsDBNull(dr.Item("observaciones")), "", dr.Item("observaciones"))
        Next

        ' Only prev receives placeholder values; post is stored exactly as read from the template.
        ' The integer num is converted to text by Replace.
        prev = prev.Replace("@saludo", saludo).Replace("@Nombre", empleado).Replace("@Cod_em", num).Replace("@Hotel", hotel).Replace("@Tipo_Habitación", tip_hab).Replace("@Email", sql_email)
        prev = prev.Replace("@Regimen", regimen).Replace("@Checkin", checkin).Replace("@Checkout", checkout).Replace("@Coordenadas", coordenadas).Replace("@Direccion", direccion).Replace("@Telefono", sql_telefono)
        ' The connection was closed after reading the template, so it is reopened before the
        ' inserts.
        If conec.isOpen = False Then
            conec.abrirConexion()
        End If

        'Insertar en la tabla c_remesas el mensaje
        sql = "INSERT INTO c_remesas(cod_empleado_envia, fh_creacion, id_plantilla, texto_mensaje_prev, texto_mensaje_post, notificacion_envio, fh_notificacion_envio, estado) 
VALUES(7535, NOW(), 28, '" & escaparSql(prev) & "', '" & escaparSql(post) & "', 1, NOW(), 0)"
        ' The batch row must exist before ultimo_id can return its id, which every destination row
        ' below refers to.
        conec.manipuladorDatos(sql)

        Dim id_remesa As Integer
        id_remesa = conec.ultimo_id("c_remesas")

        'recupero los moviles que quiero enviar
        Dim listMV() As String = movil.Split(";")
        'Recuperamos el id_hash para crearlo una vez y luego usarlo para todos los sms del lote.
        Dim hash As String = generarMD5(randomizeString("0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ"))

        'Insertar en la tabla c_destinatarios los casados que quiero enviar
        For Each mv As String In listMV
            ' Every destination row repeats the same text pair and the same hash, so all messages
            ' of a batch can be matched to one another and to id_remesa.
            sql = "INSERT INTO c_destinatarios(id_remesa, cod_empleado_dest, texto_mensaje_prev, texto_mensaje_post, hash, tlf_casado, fh_entrada) 
VALUES(" & id_remesa & ", " & num & ", '" & escaparSql(prev) & "', '" & escaparSql(post) & "', '" & hash & "', '" & escaparSql(mv) & "', NOW())"
            conec.manipuladorDatos(sql)
        Next
        conec.cerrarConexion()
    End Sub

    Public Function valor_saludo() As String
        Dim sql_sal As String = consulta_string("SELECT valor_pred FROM c_variables WHERE variable = '@saludo'", "valor_pred")
        Dim resultadoSaludo As String = consulta_string(sql_sal, "resultado")
        Return resultadoSaludo
    End Function

    ''' <summary>
    ''' Turns four random bytes into an unsigned 32-bit value and takes it modulo maximo, giving 0
    ''' to maximo-1; for example 10 Mod 3 gives 1. maximo must be greater than zero.
    ''' </summary>
    Private Function indiceAleatorio(ByVal generador As RandomNumberGenerator, ByVal maximo As Integer) As Integer
        Dim bytes(3) As Byte
        generador.GetBytes(bytes)
        Return CInt(BitConverter.ToUInt32(bytes, 0) Mod CUInt(maximo))
    End Function

    Private Function randomizeString(ByVal InitialString As String) As String
        Dim rnd As RandomNumberGenerator = RandomNumberGenerator.Create()
        Dim oldString As New Text.StringBuilder()
        Dim newString As New Text.StringBuilder()
        Dim intNextIdx As Integer

        ' Text after the first "name" is dropped, keeping "name" itself; for example "username=x"
        ' becomes "username".
        If InitialString.Contains("name") = True Then
            InitialString = InitialString.Substring(0, InitialString.IndexOf("name") + 4)
        End If

        oldString.Append(InitialString)

        ' Each pass moves one randomly chosen character from oldString to newString, so the result
        ' is a permutation of the input; an empty input returns an empty string.
        Do While oldString.Length > 0
            intNextIdx = indiceAleatorio(rnd, oldString.Length)
            newString.Append(oldString(intNextIdx))
            oldString.Remove(intNextIdx, 1)
        Loop

        Return newString.ToString()
    End Function

    ''' <summary>
    ''' Any key whose character IsNumeric rejects is marked handled and never reaches the box, so
    ''' only digits are typed.
    ''' </summary>
    Private Sub tbN_reserva_KeyPress(ByVal sender As TextBox, ByVal e As KeyPressEventArgs) Handles tbN_reserva.KeyPress
        If IsNumeric(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub tb_descuento_KeyPress(ByVal sender As TextBox, ByVal e As KeyPressEventArgs) Handles tb_descuento.KeyPress
        ' Accepts digits, point, comma and character code 8, the backspace; it does not limit how
        ' many separators are typed.
        Dim Caracteres As String = "1234567890." & "," & Convert.ToChar(8)
        Dim c As Char = e.KeyChar
        If Not Caracteres.Contains(c) Then
            e.Handled = True
        End If
    End Sub

    Private Sub lbr_email_TextChanged(sender As Object, e As EventArgs) Handles lbr_email.TextChanged

    End Sub

    Private Sub lbr_movil_TextChanged(sender As Object, e As EventArgs) Handles lbr_movil.TextChanged

    End Sub

    ''' <summary>
    ''' Fires for typed input and also when recuperar_reserva sets the text, so both paths reload
    ''' the form.
    ''' </summary>
    Private Sub tbN_reserva_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbN_reserva.TextChanged
        Dim raw_tb As New TextBox
        raw_tb = sender
        If raw_tb.Text.Length > 0 Then
            bt_ModificarReserva.Enabled = True
        Else
            bt_ModificarReserva.Enabled = False
        End If

        If raw_tb.Text.Length = 0 Then Exit Sub

        Dim id_reserva As Long
        ' Text that does not parse as a Long leaves the controls as they were.
        If Not Long.TryParse(raw_tb.Text, id_reserva) Then Exit Sub

        Dim ccap As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dt As New DataTable
        dt = consulta_datatable("SELECT hr.*, e.nombre_completo, h.cod_hotel, r.cod_regimen_alojamiento, th.cod_tipo_habitacion_pax, c.cod_canal_reserva 
FROM cptcn_hotel_reservas as hr 
INNER JOIN empleados as e on e.cod_empleado=hr.cod_empleado 
INNER JOIN cptcn_hoteles as h on h.id_hotel=hr.id_hotel 
INNER JOIN cptcn_regimenes_alojamiento as r on r.id_regimen_alojamiento=hr.id_regimen_alojamiento 
INNER JOIN cptcn_tipos_habitacion as t on t.id_tipo_habitacion=hr.id_tipo_habitacion 
INNER JOIN cptcn_tipos_habitacion_pax as th on th.id_tipo_habitacion_pax=t.id_tipo_habitacion_pax 
INNER JOIN cptcn_canales_reserva as c on c.id_canal_reserva=hr.id_canal_reserva 
WHERE hr.id_hotel_reserva = " & id_reserva)
        For Each dr As DataRow In dt.Rows
            tbCod_empleado.Text = dr.Item("cod_empleado")
            tbEmpleado.Text = dr.Item("nombre_completo")
            tbId_hotel.Text = dr.Item("id_hotel")
            tbHotel.Text = dr.Item("cod_hotel")

            ' The value is compared with "0" as text; only in the non-zero case are the amount and
            ' refund mode filled, so otherwise they keep earlier values.
            If dr.Item("descuento_empleado") = "0" Then
                rb_dto_empleado_no.Checked = True
                rb_dto_empleado_si.Checked = False
            Else
                rb_dto_empleado_no.Checked = False
                rb_dto_empleado_si.Checked = True
                tb_descuento.Text = dr.Item("importe")
                tb_modo_devolucion.Text = dr.Item("modo_devolucion")
            End If
            tb_destino_obra.Text = IIf(IsDBNull(dr.Item("destino")), "", dr.Item("destino"))

            ' The subject list is loaded only when the reservation has a subject, and it must be
            ' bound before SelectedValue can find the id.
            If IsDBNull(dr.Item("id_asunto")) = False Then
                Dim dtAsuntos As New DataTable
                dtAsuntos = consulta_datatable("SELECT asunto AS nombre, id_asunto AS codigo FROM asuntos WHERE estado_asunto_libro ='Abierto' or estado_asunto_libro ='Gastos Delegación' 
or estado_asunto_libro='Gastos Generales';")
                cargar_combobox(cb_asunto_reserva, dtAsuntos, "nombre", "codigo")
                cb_asunto_reserva.SelectedValue = dr.Item("id_asunto")
            End If

            Dim dt1 As New DataTable
            ' Only room types of this reservation's hotel that have no f_eliminar date are
            ' offered.
            dt1 = consulta_datatable("SELECT th.cod_tipo_habitacion_pax as cod_tipo_habitacion, t.id_tipo_habitacion FROM cptcn_tipos_habitacion as t 
LEFT JOIN cptcn_tipos_habitacion_pax as th ON th.id_tipo_habitacion_pax=t.id_tipo_habitacion_pax WHERE t.f_eliminar IS NULL AND t.id_hotel = " & dr.Item("id_hotel"))
            cargar_combobox(cb_tipo_habitacion, dt1, "cod_tipo_habitacion", "id_tipo_habitacion")

            dtp_checkin.Format = DateTimePickerFormat.Short
            dtp_checkin.Value = dr.Item("checkin")

            dtp_checkout.Format = DateTimePickerFormat.Short
            dtp_checkout.Value = dr.Item("checkout")

            Dim tabla_solicitante As New DataTable
            tabla_solicitante = ccap.GetEmpleadosAlta(Now.ToString("yyyy-MM-dd"))
            cargar_combobox(cb_solicitante, tabla_solicitante, "nombre", "codigo")
            ' A missing requester selects -1 in the combo box.
            cb_solicitante.SelectedValue = IIf(IsDBNull(dr.Item("solicitante")), -1, dr.Item("solicitante"))

            dtp_f_solicitud.Format = DateTimePickerFormat.Short
            ' A missing request date falls back to the current moment.
            dtp_f_solicitud.Value = IIf(IsDBNull(dr.Item("f_solicitud")), Now, dr.Item("f_solicitud"))
            tbObservaciones_hotel.Text = IIf(IsDBNull(dr.Item("observaciones")), "", dr.Item("observaciones"))

            'datos de codigo postal y donde se aloja el empleado
            datos_empleado(dr.Item("cod_empleado"))
            ' The employee and hotel details are refreshed from the reservation's own ids.
            datos_hotel(dr.Item("id_hotel"))
        Next
    End Sub

    Public Sub recuperar_reserva(ByVal sender As DataGridView, ByVal e As DataGridViewCellEventArgs)
        Dim raw_dg As New DataGridView
        raw_dg = sender
        ' Clicks on the header row arrive with RowIndex -1 and are ignored.
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        Dim num As Integer
        num = raw_dg.Rows(e.RowIndex).Cells("Numero").Value

        'buscamos la pestaña destino para movernos a ella
        tbN_reserva.Text = num
        For Each page As TabPage In TcAlojamientos.TabPages
            If page.Name = "TpReservas" Then
                TcAlojamientos.SelectedTab = page
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds a one-row table whose columns exist only for non-empty fields; for example, with just
    ''' a code of H1 filled, the columns are cod_hotel, e_crear and f_crear.
    ''' </summary>
    Public Function crear_dt_hoteles(ByVal tabla As String) As DataTable
        'insertar los datos relativos al empleado en la tabla hoteles
        Dim cod_hotel As String = IIf(tbh_cod_hotel.Text = "", "", tbh_cod_hotel.Text)
        ' An empty box gives 0; non-numeric text makes the conversion throw.
        Dim id_hotel As Integer = IIf(tbh_id_hotel.Text = "", 0, tbh_id_hotel.Text)
        Dim direccion As String = IIf(tbh_direccion.Text = "", "", tbh_direccion.Text)
        Dim poblacion As String = IIf(tbh_poblacion.Text = "", "", tbh_poblacion.Text)
        Dim cpostal As String = IIf(tbh_cpostal.Text = "", "", tbh_cpostal.Text)
        ' Here the test is against a single space, so a province box holding one space counts as
        ' empty.
        Dim provincia As String = IIf(cbh_provincia.Text = " ", "", cbh_provincia.Text)
        Dim comunidad As String = IIf(tbh_comAutonoma.Text = "", "", tbh_comAutonoma.Text)
        Dim pais As String = IIf(tbh_pais.Text = "", "", tbh_pais.Text)
        Dim destino As String = IIf(tbh_destino.Text = "", "", tbh_destino.Text)
        Dim telefono As String = IIf(tbh_telefono.Text = "", "", tbh_telefono.Text)
        Dim email As String = IIf(tbh_email.Text = "", "", tbh_email.Text)
        Dim contacto As String = IIf(tbh_contacto.Text = "", "", tbh_contacto.Text)
        Dim coordenadas As String = IIf(tbh_coordenadas.Text = "", "", tbh_coordenadas.Text)
        Dim observaciones As String = IIf(tbh_observaciones.Text = "", "", tbh_observaciones.Text)

        Dim dt_sql_hoteles As New DataTable
        Dim row As DataRow = dt_sql_hoteles.NewRow

        If cod_hotel <> "" Then
            dt_sql_hoteles.Columns.Add("cod_hotel")
            row.Item("cod_hotel") = cod_hotel
        End If

        ' For an Integer, comparing with Nothing means comparing with 0, so an id of 0 adds no
        ' column.
        If id_hotel <> Nothing Then
            dt_sql_hoteles.Columns.Add("id_hotel")
            row.Item("id_hotel") = id_hotel
        End If

        If direccion <> "" Then
            dt_sql_hoteles.Columns.Add("direccion")
            row.Item("direccion") = direccion
        End If

        If poblacion <> "" Then
            dt_sql_hoteles.Columns.Add("poblacion")
            row.Item("poblacion") = poblacion
        End If

        If cpostal <> "" Then
            dt_sql_hoteles.Columns.Add("codigo_postal")
            row.Item("codigo_postal") = cpostal
        End If

        If provincia <> "" Then
            dt_sql_hoteles.Columns.Add("provincia")
            row.Item("provincia") = provincia
        End If

        If comunidad <> "" Then
            dt_sql_hoteles.Columns.Add("comunidad_autonoma")
            row.Item("comunidad_autonoma") = comunidad
        End If

        If pais <> "" Then
            dt_sql_hoteles.Columns.Add("pais")
            row.Item("pais") = pais
        End If

        If destino <> "" Then
            dt_sql_hoteles.Columns.Add("destino")
            row.Item("destino") = destino
        End If

        If telefono <> "" Then
            dt_sql_hoteles.Columns.Add("telefono")
            row.Item("telefono") = telefono
        End If

        If email <> "" Then
            dt_sql_hoteles.Columns.Add("e_mail")
            row.Item("e_mail") = email
        End If

        If contacto <> "" Then
            dt_sql_hoteles.Columns.Add("contacto")
            row.Item("contacto") = contacto
        End If

        If coordenadas <> "" Then
            dt_sql_hoteles.Columns.Add("coordenadas")
            row.Item("coordenadas") = coordenadas
        End If

        If observaciones <> "" Then
            dt_sql_hoteles.Columns.Add("observaciones")
            row.Item("observaciones") = observaciones
        End If
        ' The creator and creation time columns are added on every call, whatever else is filled.
        dt_sql_hoteles.Columns.Add("e_crear")
        row.Item("e_crear") = _auth_id
        dt_sql_hoteles.Columns.Add("f_crear")
        row.Item("f_crear") = Now

        dt_sql_hoteles.Rows.Add(row)

        Return dt_sql_hoteles
    End Function

    Private Sub bth_Guardar_Click(sender As Object, e As EventArgs) Handles bth_Guardar.Click

        Dim ccap As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dt_sql_hoteles As New DataTable
        dt_sql_hoteles = crear_dt_hoteles("cptcn_hoteles")

        'comprobartres posibilidades: 1. columna id_hotel existe en el dt_sql a y eliminarlo, 2. Que exista cod_hotel, en tal caso se va a actualizar,
        'comprobar que existe si existe entonces hacemos update en otro caso, insert .

        For Each c As DataColumn In dt_sql_hoteles.Columns
            ' Exit For is needed because removing a column while enumerating Columns would
            ' invalidate the loop.
            If c.ColumnName = "id_hotel" Then
                dt_sql_hoteles.Columns.Remove("id_hotel")
                Exit For
            End If
        Next

        Dim actualizar As Boolean = False
        For Each c As DataColumn In dt_sql_hoteles.Columns
            ' The flag is set only when a hotel code was filled in, since crear_dt_hoteles omits
            ' empty fields.
            If c.ColumnName = "cod_hotel" Then
                actualizar = True
            End If
        Next

        If actualizar Then
            'Comprobamos que no existe primero antes de insertar
            tbh_id_hotel.Text = ccap.insert_tabla(dt_sql_hoteles, "cptcn_hoteles")
            Dim mensaje As String = "Se hacreado el hotel con los datos indicados"
            MsgBox(mensaje)
        End If

    End Sub
End Class
