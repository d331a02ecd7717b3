' Handles the condition controls of the hire-request form: cancelling a selected employee line,
' keeping a list of carbon-copy e-mail recipients, and keeping the observations text and the
' contract end date in step with other fields. A cancellation soft-deletes the line through
' ConsultasCaptador and sends a notice through Enviar_email with the shared list_cc. If sending
' returns 0, the line is put back; otherwise the request state is changed and the grid reloaded.
' Adding and removing recipients change both list_cc and the database, then call pintar_concopia,
' which rebuilds the recipient labels from list_cc. The subrogation check box and date picker
' rewrite a bracketed note in the observations through texto_subrogado_observaciones, and changes
' to the start date, days or months recompute the end date and its text in that order.
Partial Public Class Alta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only a single selected row is accepted. With zero or several rows it warns and stops before
    ''' any database work, so the loop below body runs for exactly one row.
    ''' </summary>
    Private Sub bt_anular_alta_Click(sender As Object, e As EventArgs) Handles bt_anular_alta.Click
        If Me.dtg_empleados.SelectedRows.Count = 1 Then
        Else
            logUI.Aviso("Solo puede anular empleados de uno en uno. Proceso cancelado")
            Exit Sub
        End If

        Dim gestor_principal_string As String = "Gestor Central"
        Dim that_can_anular As String = "Administrativo"

        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim email As New Enviar_email(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        ' The request id is carried in the Tag of tb_codigo. Integer.Parse throws if that value
        ' does not parse as an integer.
        Dim id_solicitud_altabaja = Integer.Parse(tb_codigo.Tag)
        Dim estado As String = c.consulta_string("SELECT id_tipodeestado FROM cptcn_altasbajas_solicitud_estados WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "id_tipodeestado")

        Dim id_dato_solicitud_altabaja As Integer

        For Each r As DataGridViewRow In Me.dtg_empleados.SelectedRows
            ' The line id comes from the grid column id_dato_solicitud_altabaja of the selected
            ' row and is used in every update below.
            id_dato_solicitud_altabaja = Me.dtg_empleados.Rows(r.Index).Cells("id_dato_solicitud_altabaja").Value

            ' When the user's permission list contains "Gestor Central", the role becomes "Gestor"
            ' and the administrative branch is not taken.
            If _permisos_cptcn.Contains(gestor_principal_string) Then
                that_can_anular = "Gestor"
            End If

            If that_can_anular = "Administrativo" Then
                ' A line already marked "Anulado" in the grid is not cancelled again; the warning
                ' ends the whole handler.
                If Not Me.dtg_empleados.Rows(r.Index).Cells("Anulado").Value = "Anulado" Then
                    Dim lista_adjuntos As String = c.consulta_string("SELECT DISTINCT
u.id_upload, e.nombre_completo, f.tipo_fichero, f.id_ruta 
FROM cptcn_altasbajas_solicitud_documentos_adjuntos as a
LEFT JOIN documentos_altasbajas_uploads as u on (u.id_upload_documento_altabaja=a.id_upload_documento_altabaja)
LEFT JOIN empleados as e on e.cod_empleado=u.cod_empleado
LEFT JOIN tipos_ficheros as f on f.id_tipo_fichero=u.id_tipo_fichero
WHERE a.id_solicitud_altabaja = " & id_solicitud_altabaja & " AND a.f_eliminar IS NULL HAVING id_upload IS NOT NULL", "")

                    Dim uploads_string As String = ""
                    Dim Observaciones As String = Me.dtg_empleados.Rows(r.Index).Cells("Observaciones").Value.ToString
                    ' The cancelling user's id and the current local time are appended to the
                    ' row's existing observations, so the stored note keeps the old text followed
                    ' by who cancelled and when.
                    Dim mensaje_anulado = Observaciones & " ANULACION por Empleado con cod_empleado: " & _auth_id & " en fecha y hora " & Now()
                    ' Soft-delete of the line: e_anular gets the user id and f_eliminar the
                    ' database time. Backslashes and single quotes are doubled so the note stays
                    ' inside the SQL string literal.
                    Dim anulacion As Integer = c.ejecutar_update("UPDATE cptcn_altasbajas_solicitud_datos SET e_anular = " & _auth_id & ", f_eliminar = Now(), observaciones = '" & mensaje_anulado.Replace("\", "\\").Replace("'", "''") & "' 
WHERE id_dato_solicitud_altabaja = " & id_dato_solicitud_altabaja)

                    'comunicamos la anulacion por email
                    Dim resultado_envio = email.enviar(4, 1, id_solicitud_altabaja, -1, uploads_string, 1, list_cc)

                    ' A result of 0 from enviar counts as a failed send. The error is shown and
                    ' the update is undone by clearing e_anular and f_eliminar and writing back
                    ' the original observations, so the line stays active and the request state is
                    ' not touched.
                    If resultado_envio = 0 Then
                        logUI.ErrorLog("No se ha podido enviar la comunicación por email, puede haber un problema de servidor de correo, pongase en contacto con el departamento de desarrollo. Proceso cancelado")
                        ' The update's return value overwrites id_dato_solicitud_altabaja; the
                        ' handler exits right after, so that value is not read again.
                        id_dato_solicitud_altabaja = c.ejecutar_update("UPDATE cptcn_altasbajas_solicitud_datos SET e_anular = NULL, f_eliminar = NULL, observaciones = '" & (Observaciones & "").Replace("\", "\\").Replace("'", "''") & "' 
WHERE id_dato_solicitud_altabaja = " & id_dato_solicitud_altabaja)
                        Exit Sub
                    End If

                    'Cambio el estado a Cancelado
                    estado = "7"
                    ' The state code set just above is saved through cambiar_estado_solicitud and
                    ' then shown in tb_estado, with the code in Tag and its text from
                    ' texto_estado.
                    Dim resultado = cambiar_estado_solicitud(estado)

                    tb_estado.Tag = estado
                    tb_estado.Text = c.texto_estado(estado)

                    ' The request grid is rebound to a new BindingSource filled by
                    ' actualizar_solicitud_alta for the current user.
                    Dim bind = New BindingSource
                    bind.DataSource = actualizar_solicitud_alta(CInt(_auth_id))
                    Me.dtg_solicitudes.DataSource = bind
                    logUI.Ok("Enhorabuena, su solicitud de anulación se ha generado con éxito.")

                Else
                    logUI.Aviso("El estado actual de la solicitud no permite su anulacion por el administrativo de delegación. Proceso cancelado")
                    Exit Sub
                End If
            ElseIf that_can_anular = "Gestor" Then
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds the address typed in tb_concopia to list_cc, stores it for the current request, and
    ''' then redraws the recipient labels.
    ''' </summary>
    Private Sub bt_anadir_concopia_Click(sender As Object, e As EventArgs) Handles bt_anadir_concopia.Click
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim nuevo_cc As String
        nuevo_cc = tb_concopia.Text

        Dim id_solicitud_altabaja = Integer.Parse(tb_codigo.Tag)

        ' With a request id of -1 the handler does nothing at all, not even the format checks.
        If Not id_solicitud_altabaja = -1 Then
            Dim id_email_concopia
            ' Only a rough format check: the text needs an "@" and a "." anywhere, so "a.b@c"
            ' passes even though the dot comes before the at sign.
            If nuevo_cc.Contains("@") = False Or nuevo_cc.Contains(".") = False Then
                logUI.Aviso("El texto introducido no tiene el formato correcto. Proceso cancelado")
                Exit Sub
            End If

            ' Both sides of the first "@" must be non-empty. The check above guarantees Split
            ' gives at least two parts, so index 1 exists. For example, "@x.com" has an empty part
            ' 0 and is rejected.
            If nuevo_cc.Split("@")(0).Length = 0 Or nuevo_cc.Split("@")(1).Length = 0 Then
                logUI.Aviso("El texto introducido no tiene el formato correcto. Proceso cancelado")
                Exit Sub
            End If

            ' Repeats are refused by exact, case-sensitive match. The count is checked before the
            ' add, so the list can reach four entries; a fifth address or a repeat shows the
            ' "already entered" warning.
            If Not list_cc.Contains(nuevo_cc) And list_cc.Count <= 3 Then
                list_cc.Add(nuevo_cc)

                'guardamos en la tabla
                Dim dt As New DataTable
                ' Columns are named after the table fields, and the row values below follow the
                ' same order: address, request id, creation time, creating user.
                dt.Columns.Add("cod_email_concopia")
                dt.Columns.Add("id_solicitud_altabaja")
                dt.Columns.Add("f_crear")
                dt.Columns.Add("e_crear")

                dt.Rows.Add({nuevo_cc, id_solicitud_altabaja, Now(), _auth_id})
                id_email_concopia = c.insert_tabla(dt, "cptcn_altasbajas_email_concopia")
            Else
                logUI.Aviso("El destinatario ya está introducido")
            End If

            ' The labels are redrawn whether or not a recipient was added.
            Dim resultado = pintar_concopia()


        End If
    End Sub
    ''' <summary>
    ''' Attached by pintar_concopia to each recipient label's DoubleClick. The clicked label's Text
    ''' is matched against list_cc to find the address to drop.
    ''' </summary>
    Private Sub bt_quitar_concopia(sender As Object, e As EventArgs)
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim id_solicitud_altabaja = Integer.Parse(tb_codigo.Tag)

        Dim p = New Label
        ' The Label created above is replaced at once; sender must be a Label or CType throws.
        p = CType(sender, Label)

        ' The loop runs backwards so that removing an entry does not shift the indexes still to be
        ' visited.
        For k = list_cc.Count - 1 To 0 Step -1
            Dim s = list_cc.Item(k)

            If s = p.Text Then
                list_cc.Remove(s)
                Dim id_email_concopia As Integer
                ' The stored row is found by address and request id and then soft-deleted with
                ' f_eliminar and e_eliminar. Integer.Parse throws if the lookup does not return a
                ' number.
                id_email_concopia = Integer.Parse(c.consulta_string("SELECT id_email_concopia FROM cptcn_altasbajas_email_concopia WHERE cod_email_concopia = '" & s.Replace("\", "\\").Replace("'", "''") & "' AND id_solicitud_altabaja = " & id_solicitud_altabaja, "id_email_concopia"))
                id_email_concopia = c.ejecutar_update("UPDATE cptcn_altasbajas_email_concopia SET f_eliminar = Now(), e_eliminar = " & _auth_id & " WHERE id_email_concopia = " & id_email_concopia)
            End If
        Next

        Dim resultado = pintar_concopia()

    End Sub

    ''' <summary>
    ''' Rebuilds the recipient grid tlp_concopia from list_cc and always returns -1.
    ''' </summary>
    Public Function pintar_concopia() As Integer
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim s1 As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        Dim no_pintado = -1

        'Vaciamos la tabla de destinatarios en copia para pintarla de nuevo
        Dim ctrls As List(Of Label)
        ctrls = c.ObtenerControles(Of Label)(tlp_concopia)
        ' Every label except the heading lb_concopia is removed and disposed, so repeated calls do
        ' not pile up labels.
        For Each item In ctrls
            If Not item.Name = "lb_concopia" Then
                Dim borrar = CType(item, Label)
                Me.tlp_concopia.Controls.Remove(borrar)
                borrar.Dispose()
            End If
        Next

        ' Labels fill columns 1 and 2 from row 1 downward, two per row. With three addresses they
        ' land at (1,1), (2,1) and (1,2).
        Dim f = 1
        Dim fila = 1
        For Each elemento In list_cc
            Dim l As New Label
            l = s1.crear_cuadro_herramienta(4, elemento, elemento, f & "_" & fila, 1)
            l.BorderStyle = BorderStyle.Fixed3D
            ' Each new label gets the double-click handler that removes its own address.
            AddHandler l.DoubleClick, AddressOf bt_quitar_concopia
            Me.tlp_concopia.Controls.Add(l, f, fila)

            If f = 2 Then
                f = 1
                fila += 1
            Else
                f += 1
            End If
        Next

        Return no_pintado
    End Function

    ''' <summary>
    ''' Shows the authorization code stored for the current request in tb_codigo_vb and disables the
    ''' box so it cannot be edited.
    ''' </summary>
    Private Sub bt_ver_codigo_Click(sender As Object, e As EventArgs) Handles bt_ver_codigo.Click
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim id_solicitud_altabaja As Integer = Integer.Parse(tb_codigo.Tag)
        Dim codigo_vb As String = c.consulta_string("SELECT codigo_vb FROM cptcn_altasbajas_solicitud_autorizacion WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "codigo_vb")
        Me.tb_codigo_vb.Text = codigo_vb
        Me.tb_codigo_vb.Enabled = False

    End Sub

    ''' <summary>
    ''' Enables the working-time percentage only when the sending text box holds one of the listed
    ''' contract codes, and then resets it to 100.
    ''' </summary>
    Private Sub tb_tc_cambio_jornada(sender As Object, e As EventArgs)
        Dim tb = New TextBox
        tb = CType(sender, TextBox)

        Dim origen_derecho As New List(Of String)
        origen_derecho.Add("200")   'ERE PLANTILLA ANTIGÜEDAD
        origen_derecho.Add("502")
        origen_derecho.Add("510")   'CONTRATACIÓN VALENCIA

        Dim tipo_contrato As String = tb.Text.Trim
        ' Matching is exact on the trimmed text, so " 502" enables the box but "0502" does not.
        ' When the box is disabled, its previous text stays.
        If origen_derecho.Contains(tipo_contrato) Then
            tb_porcentaje_jornada.Enabled = True
            tb_porcentaje_jornada.Text = "100"
        Else
            tb_porcentaje_jornada.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Toggles a button between selected (PaleGreen, Tag 1) and not selected (system control color,
    ''' Tag 0); only the left mouse button counts.
    ''' </summary>
    Private Sub seleccionar_boton(sender As Button, e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If sender.BackColor = Color.PaleGreen Then
                'botonpulsado
                sender.BackColor = SystemColors.Control
                sender.Tag = 0
            Else
                sender.BackColor = Color.PaleGreen
                sender.Tag = 1
            End If

        End If
    End Sub

    ''' <summary>
    ''' Finds the button named bt_urgente inside gb_adminstrativa and enables it from 15:00 to 22:59
    ''' by the local clock. Outside those hours it is disabled and its Tag reset to 0. If no button
    ''' has that name, the changes go to an unattached Button.
    ''' </summary>
    Private Sub activar_boton_urgente()
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim s1 As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        Dim bt_urgente As New Button
        Dim es_urgente As Boolean

        Dim ctrls As List(Of Button)
        ctrls = c.ObtenerControles(Of Button)(Me.gb_adminstrativa)

        For Each item In ctrls
            If item.Name = "bt_urgente" Then bt_urgente = CType(item, Button)
        Next

        es_urgente = False

        Dim hora_actual As Integer = Hour(Now)

        If hora_actual >= 15 And hora_actual <= 22 Then
            bt_urgente.Enabled = True
        Else
            bt_urgente.Enabled = False
            bt_urgente.Tag = 0
        End If
    End Sub

    ''' <summary>
    ''' Gathers the date picker, label and origin box from the check box's own container, and the
    ''' observations and name boxes from their group boxes. It then toggles the date controls and
    ''' rewrites the bracketed note.
    ''' </summary>
    Private Sub ck_subrogado_CheckedChanged(sender As Object, e As EventArgs) Handles ck_subrogado.CheckedChanged
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim s1 As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        Dim chk As New CheckBox
        chk = CType(sender, CheckBox)
        Dim dtp_f_subrogacion As New DateTimePicker
        Dim fecha_subrogada As String = ""

        ' Each lookup falls back to a new, unattached control with empty text when no control of
        ' that name exists. In that case nothing throws, but the updates to that control are not
        ' seen.
        For Each item In c.ObtenerControles(Of DateTimePicker)(chk.Parent)
            If item.Name = "dtp_f_subrogacion" Then
                dtp_f_subrogacion = item
                fecha_subrogada = dtp_f_subrogacion.Value.ToShortDateString
                Exit For
            End If
        Next
        Dim lb_subrogacion As New Label
        For Each item In c.ObtenerControles(Of Label)(chk.Parent)
            If item.Name = "lb_subrogacion" Then
                lb_subrogacion = item
                Exit For
            End If
        Next


        Dim tb_observaciones As New TextBox
        Dim texto_observaciones As String = ""
        For Each item In c.ObtenerControles(Of TextBox)(gb_datos_alta)
            If item.Name = "tb_observaciones" Then
                tb_observaciones = item
                texto_observaciones = tb_observaciones.Text
                Exit For
            End If
        Next

        Dim tb_empleado As New TextBox
        Dim nombre_empleado As String = ""
        For Each item In c.ObtenerControles(Of TextBox)(gb_datos_personales)
            If item.Name = "tb_nombre_empleado" Then
                tb_empleado = item
                nombre_empleado = tb_empleado.Text
                Exit For
            End If
        Next

        Dim tb_empresa_anterior As New TextBox
        Dim origen_subrogacion As String = ""
        For Each item In c.ObtenerControles(Of TextBox)(chk.Parent)
            If item.Name = "tb_origen" Then
                tb_empresa_anterior = item
                origen_subrogacion = tb_empresa_anterior.Text
                Exit For
            End If
        Next

        ' Unchecking passes False, which removes the bracketed note and puts nothing in its place.
        If chk.Checked Then
            dtp_f_subrogacion.Enabled = True
            lb_subrogacion.Enabled = True
            tb_observaciones.Text = texto_subrogado_observaciones(texto_observaciones, nombre_empleado, fecha_subrogada, origen_subrogacion, True)
        Else
            dtp_f_subrogacion.Enabled = False
            lb_subrogacion.Enabled = False
            tb_observaciones.Text = texto_subrogado_observaciones(texto_observaciones, nombre_empleado, fecha_subrogada, origen_subrogacion, False)
        End If
    End Sub

    ''' <summary>
    ''' Lets through only digits and backspace. Any other key, including ".", is marked handled and
    ''' is not typed.
    ''' </summary>
    Private Sub tb_porcentaje_jornada_KeyPress(sender As TextBox, e As KeyPressEventArgs) Handles tb_porcentaje_jornada.KeyPress
        Dim tb = New TextBox
        tb = sender

        Dim cadenaDeCaracteresValidos As String = "1234567890" & Convert.ToChar(Keys.Back)
        Dim caracter_pulsado As Char = e.KeyChar

        If (Not cadenaDeCaracteresValidos.Contains(caracter_pulsado)) Or e.KeyChar = Convert.ToChar(Keys.Clear) Then
            e.Handled = True
        End If
        ' The "." key itself was suppressed above. With text in the box, this branch only
        ' rewrites the text already typed, and CDec parses it with the current culture.
        If caracter_pulsado = "." And tb.TextLength > 0 Then

            Dim numero As String = tb.Text.ToString
            numero = numero.Replace(".", ",")
            Dim resultado_numerico = CDec(numero)
            tb.Text = resultado_numerico
        End If
    End Sub

    ''' <summary>
    ''' After each key the value is clamped: "250" becomes "100" and "0" becomes empty.
    ''' Decimal.Parse reads the text with the current culture.
    ''' </summary>
    Private Sub tb_porcentaje_jornada_Keyup(sender As TextBox, e As KeyEventArgs) Handles tb_porcentaje_jornada.KeyUp
        Dim tb = New TextBox
        tb = sender

        If tb.TextLength = 0 Then
        Else
            Dim numero = Decimal.Parse(tb.Text)
            If numero > 100 Then
                tb.Text = "100"
            ElseIf numero < 1 Then
                tb.Text = ""
            End If

        End If


    End Sub

    ''' <summary>
    ''' The generated note lives between "[" and "]" in the observations, and this takes that span
    ''' out and puts the new one in front of the rest. For example, in "ab [X] cd", start is 3 and
    ''' ends is 5, so "[X]" (length 3) is taken out.
    ''' </summary>
    Public Function texto_subrogado_observaciones(texto_observaciones As String, empleado As String, antiguedad As String, origen As String, subrogado As Boolean) As String
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim s1 As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        Dim observaciones As String
        Dim start As Integer = 0
        ' Without "[", start stays 0, and without "]", ends is the last index. The span therefore
        ' runs from the bracket to the end, or from the start to "]". Empty input gives ends -1
        ' and Substring(0, 0), which is an empty string.
        Dim ends As Integer = texto_observaciones.Length - 1

        If texto_observaciones.Contains("[") Then start = texto_observaciones.IndexOf("[")
        If texto_observaciones.Contains("]") Then ends = texto_observaciones.IndexOf("]")


        Dim texto_a_eliminar As String = texto_observaciones.Substring(start, ends - start + 1)
        ' Without any bracket nothing is removed. The new block (empty when subrogado is False)
        ' goes in front of the rest of the text.
        If texto_observaciones.Contains("[") = False And texto_observaciones.Contains("]") = False Then texto_a_eliminar = ""
        Dim texto_subrogado As String = ""
        ' The new block ends in a space. With origen "X" and antiguedad "D" it reads "[Trabajador
        ' Subrogado en X, con fecha de antiguedad D] ".
        If subrogado Then texto_subrogado = "[Trabajador Subrogado en " & origen & ", con fecha de antiguedad " & antiguedad & "] "

        If texto_a_eliminar.Length = 0 Then
            observaciones = texto_subrogado & texto_observaciones
        Else
            ' Replace removes every occurrence of the old block, and TrimStart drops the space it
            ' left behind. So "[B] rest" becomes the new block followed by "rest", and running
            ' again with the same values gives the same text.
            observaciones = texto_subrogado & texto_observaciones.Replace(texto_a_eliminar, "").TrimStart()
        End If


        Return observaciones

    End Function

    ''' <summary>
    ''' Runs on each date change and passes True, so the note is rewritten as subrogated with the
    ''' new date. Here the origin box is looked up in gb_subrogacion.
    ''' </summary>
    Private Sub dtp_f_subrogacion_ValueChanged(sender As Object, e As EventArgs) Handles dtp_f_subrogacion.ValueChanged
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim s1 As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        Dim dtp_f_subrogacion As New DateTimePicker
        dtp_f_subrogacion = CType(sender, DateTimePicker)

        Dim fecha_subrogada As String = ""
        fecha_subrogada = dtp_f_subrogacion.Value.ToShortDateString

        Dim tb_observaciones As New TextBox
        Dim texto_observaciones As String = ""
        For Each item In c.ObtenerControles(Of TextBox)(gb_datos_alta)
            If item.Name = "tb_observaciones" Then
                tb_observaciones = item
                texto_observaciones = tb_observaciones.Text
                Exit For
            End If
        Next

        Dim tb_empleado As New TextBox
        Dim nombre_empleado As String = ""
        For Each item In c.ObtenerControles(Of TextBox)(gb_datos_personales)
            If item.Name = "tb_nombre_empleado" Then
                tb_empleado = item
                nombre_empleado = tb_empleado.Text
                Exit For
            End If
        Next

        Dim tb_empresa_anterior As New TextBox
        Dim origen_subrogacion As String = ""
        For Each item In c.ObtenerControles(Of TextBox)(gb_subrogacion)
            If item.Name = "tb_origen" Then
                tb_empresa_anterior = item
                origen_subrogacion = tb_empresa_anterior.Text
                Exit For
            End If
        Next

        tb_observaciones.Text = texto_subrogado_observaciones(texto_observaciones, nombre_empleado, fecha_subrogada, origen_subrogacion, True)


    End Sub

    ''' <summary>
    ''' The end date is the start date plus the months, minus one day, plus the extra days. For
    ''' example, day 15 with 2 months and 3 days gives day 14 two months later, then day 17. With no
    ''' months, the end is the day before the start.
    ''' </summary>
    Public Function fecha_vencimiento_nueva_alta() As Date
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim s1 As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        Dim fecha_vencimiento As Date

        Dim dtp_f_alta As New DateTimePicker
        Dim fecha_alta_nueva As Date 'sera especifica o estimada segun el caso
        For Each item In c.ObtenerControles(Of DateTimePicker)(gb_datos_alta)
            If item.Name = "dtp_f_alta" Then
                dtp_f_alta = item
                fecha_alta_nueva = dtp_f_alta.Value
                Exit For
            End If
        Next

        Dim nud_dias_ampliacion As New NumericUpDown
        Dim valor_numerico_d As Integer = 0
        ' A missing nud_dias or nud_meses leaves its count at 0, which skips that part of the sum.
        For Each item In c.ObtenerControles(Of NumericUpDown)(gb_datos_alta)
            If item.Name = "nud_dias" Then
                nud_dias_ampliacion = item
                valor_numerico_d = Convert.ToInt32(nud_dias_ampliacion.Value)
                Exit For
            End If
        Next

        Dim nud_meses_ampliacion As New NumericUpDown
        Dim valor_numerico_m As Integer = 0
        For Each item In c.ObtenerControles(Of NumericUpDown)(gb_datos_alta)
            If item.Name = "nud_meses" Then
                nud_meses_ampliacion = item
                valor_numerico_m = Convert.ToInt32(nud_meses_ampliacion.Value)
                Exit For
            End If
        Next

        If valor_numerico_m > 0 Then
            ' DateAdd by months clamps to the last day of a shorter month before the one day is
            ' subtracted, so a start on day 31 plus one month in a 30-day month ends on day 29.
            fecha_vencimiento = DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Month, valor_numerico_m, fecha_alta_nueva))
        Else
            fecha_vencimiento = DateAdd(DateInterval.Day, -1, fecha_alta_nueva)
        End If

        If valor_numerico_d > 0 Then fecha_vencimiento = DateAdd(DateInterval.Day, valor_numerico_d, fecha_vencimiento)

        Return fecha_vencimiento

    End Function

    ''' <summary>
    ''' Formats the end-date picker as day/month/year after "HASTA EL ". If no picker of that name
    ''' is found, the text ends with an empty date.
    ''' </summary>
    Public Function fecha_vencimiento_nueva_alta_en_texto() As String
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim s1 As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        Dim fecha_vencimiento_texto As String

        Dim dtp_fin_contrato As New DateTimePicker
        Dim fecha_fin_nueva_texto As String = ""    'sera especifica o estimada segun el caso
        For Each item In c.ObtenerControles(Of DateTimePicker)(gb_datos_alta)
            If item.Name = "dtp_fin_contrato" Then
                dtp_fin_contrato = item
                fecha_fin_nueva_texto = dtp_fin_contrato.Value.ToString("dd/MM/yyyy")
                Exit For
            End If
        Next

        fecha_vencimiento_texto = "HASTA EL " & fecha_fin_nueva_texto

        Return fecha_vencimiento_texto

    End Function

    ''' <summary>
    ''' Fires on changes to the start date, days or months. The end date must be written to
    ''' dtp_fin_contrato before the text is built, because the text reads that picker's current
    ''' value.
    ''' </summary>
    Private Sub nud_dias_ValueChanged(sender As Object, e As EventArgs) Handles dtp_f_alta.ValueChanged, nud_dias.ValueChanged, nud_meses.ValueChanged
        dtp_fin_contrato.Format = DateTimePickerFormat.Short
        dtp_fin_contrato.CustomFormat = False
        dtp_fin_contrato.Value = fecha_vencimiento_nueva_alta()
        tb_duracion.Text = fecha_vencimiento_nueva_alta_en_texto()
    End Sub

End Class
