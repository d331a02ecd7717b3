Imports ClosedXML.Excel

''' <summary>
''' Altas: solicitudes de alta de la creación a la tramitación, a través de los handlers
''' del propio formulario Alta abierto desde el menú (abrir_altas), contra MariaDB, el buzón del
''' SMTP local y el SFTP. Empleados de db/seed_altas.sql: 96001 y 96002 con código; el usuario 3
''' de db/seed.sql es administrativo de delegación (sin "Gestor Central"); DEMO tiene "Gestor Central".
''' </summary>
Public Class AltasTests

    ''' <summary>
    ''' User id that the tests open as the delegation administrative user; one test checks that this
    ''' user lacks the "Gestor Central" permission, and the visibility checks rely on that.
    ''' </summary>
    Private Const ADMIN As Integer = 3
    ''' <summary>
    ''' Maildir root of the local SMTP server's mailbox; LeerBuzon reads the "new" and "cur" folders
    ''' under it.
    ''' </summary>
    Private Const MAILDIR As String = "/var/mail/buzon"

#Region "Ayudas de esta clase"
    ''' <summary>
    ''' Cierra las ventanas y devuelve al servidor las conexiones que el programa deja abiertas
    ''' (Panel_Inicio, Enviar_email... nunca las cierran): recogidas por el GC, ClearAllPools las
    ''' recupera del pool y las cierra. Sin esto, el MariaDB compartido llega a max_connections.
    ''' </summary>
    Private Sub Cerrar()
        ' Windows are closed before Liberar so the objects that hold the open connections become
        ' unreachable and can be finalized by the collections that follow.
        CerrarVentanas()
        Liberar()
    End Sub

    ''' <summary>
    ''' Runs a full collection, waits for finalizers, then collects again, so objects released by
    ''' finalizers are reclaimed too; after that ClearAllPools closes the pooled MariaDB
    ''' connections. Respondiendo also calls this before every action, so connections do not pile up
    ''' within a long test.
    ''' </summary>
    Private Sub Liberar()
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        MySqlConnector.MySqlConnection.ClearAllPools()
    End Sub

    ''' <summary>Opción que se elige en el diálogo Autorizacion_direccion (0 = Cancelar).</summary>
    Private autorizacion_elegida As Integer = 1

    ''' <summary>Abre la ventana principal del usuario y pulsa el botón de menú abrir_altas.</summary>
    Private Function AbrirAltas(Optional usuario As Integer = DEMO, Optional ByRef textos As List(Of String) = Nothing) As Alta
        ' _auth_id is set before Show so the window's load code sees the right user; Show runs
        ' inside Contestando because opening the window can raise dialogs of its own.
        Dim p As New SeleccionPersonal With {._auth_id = usuario}
        Contestando(Sub() p.Show())
        ' textos is passed through by reference, so the caller receives the dialog texts shown
        ' while the Altas menu button was being handled.
        Return AltasDe(p, textos)
    End Function

    ''' <summary>En la ventana principal ya abierta, pulsa el botón de menú abrir_altas.</summary>
    Private Function AltasDe(p As SeleccionPersonal, Optional ByRef textos As List(Of String) = Nothing) As Alta
        ' Finds the menu tab by looking for a button named abrir_altas among each tab's controls;
        ' First throws if no tab holds it.
        Dim pestaña = p.TCmenus.TabPages.Cast(Of TabPage).First(Function(t) ControlesDe(Of Button)(t).Any(Function(b) b.Name = "abrir_altas"))
        ' The tab is made the selected one before the button is used, as a user would have to do
        ' to reach it.
        p.TCmenus.SelectedTab = pestaña
        Dim boton = ControlesDe(Of Button)(pestaña).First(Function(b) b.Name = "abrir_altas")
        ' The menu button's handler is called directly with a single left click, and dialogs are
        ' answered through Respondiendo; their texts go back to the caller in textos.
        textos = Respondiendo(Sub() p.asignar_evento_dinamico_button_name(boton, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        ' The Altas form is found among the window's child controls; the result is Nothing when
        ' the handler refused to open it, which the access test asserts.
        Return ControlesDe(Of Alta)(p).FirstOrDefault
    End Function

    ''' <summary>
    ''' Como Contestando, pero pulsa en cada ventana modal el botón de la respuesta indicada, en
    ''' orden (sin respuestas pendientes, Aceptar o Sí). En Autorizacion_direccion elige la opción
    ''' autorizacion_elegida. Devuelve los textos mostrados.
    ''' </summary>
    Private Function Respondiendo(accion As Action, ParamArray respuestas As DialogResult()) As List(Of String)
        ' The connection pools are cleared before each action, so every simulated click starts
        ' without the connections left over by earlier steps.
        Liberar()
        ' The queued answers are used in order, and only by dialogs that offer more than one
        ' button.
        Dim cola As New Queue(Of DialogResult)(respuestas)
        Dim textos As New List(Of String)
        Atendiendo(accion, Sub(f As Form)
            ' The Tag marks a form that has already been handled, so if the same form is reported
            ' again it is neither recorded nor answered a second time.
            If "contestado".Equals(f.Tag) Then Exit Sub
            f.Tag = "contestado"
            ' The direction authorization dialog gets its own handling: value 1 keeps the option
            ' it shows by default, 2 and 3 tick the other two radio buttons, and 0 cancels. Its
            ' text is recorded with the form name first, which the tests check with StartsWith.
            If TypeOf f Is Autorizacion_direccion Then
                Dim dialogo = CType(f, Autorizacion_direccion)
                If autorizacion_elegida = 2 Then dialogo.rb_no_requiere_aut.Checked = True
                If autorizacion_elegida = 3 Then dialogo.rb_aut_telefonica.Checked = True
                textos.Add(f.Name & ": " & dialogo.lb_autorizacion.Text)
                If autorizacion_elegida = 0 Then dialogo.bt_cancelar.PerformClick() Else dialogo.bt_solicitar.PerformClick()
                Exit Sub
            End If
            ' The recorded text is the window title, then the private msgbox_text field if the
            ' form's type declares it, then every label text, so a test can search one string for
            ' any message.
            Dim texto = f.Text & ":"
            ' msgbox_text is read by reflection on the form's own type; GetField returns Nothing
            ' when that type has no such field, and then only the title and the labels are used.
            Dim campo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If campo IsNot Nothing Then texto &= " " & CStr(campo.GetValue(f))
            For Each c As Control In ControlesDe(Of Label)(f) : texto &= " " & c.Text : Next
            textos.Add(texto)
            ' Las respuestas son para las preguntas (más de un botón); los avisos se aceptan.
            ' Sin respuesta pendiente: Sí si la ventana lo ofrece, si no Aceptar
            Dim botones = ControlesDe(Of Button)(f)
            ' The "&" mnemonic marker is removed before comparing, so a button captioned "&Yes"
            ' still counts as a Yes button.
            Dim hay_si = botones.Any(Function(b) b.Text.Replace("&", "") = "Yes")
            ' With respuestas {No}, the first Yes/No question gets No, a one-button notice shown
            ' later gets OK, and any question that comes after the queue is empty gets Yes if it
            ' offers it, otherwise OK. Setting DialogResult closes the modal form.
            f.DialogResult = If(botones.Count > 1 AndAlso cola.Count > 0, cola.Dequeue(), If(hay_si, DialogResult.Yes, DialogResult.OK))
        End Sub)
        Return textos
    End Function

    ''' <summary>
    ''' Joins the texts of every message control in the form's log panel with " | ", so the tests
    ''' can check for a message with a single Contains.
    ''' </summary>
    Private Function Log(alta As Alta) As String
        Return String.Join(" | ", alta.flp_log.Controls.Cast(Of Control).Select(Function(c) c.Text))
    End Function

    ''' <summary>Doble clic en una celda de la rejilla: llega a los handlers unidos a ella.</summary>
    Private Function DobleClic(dgv As DataGridView, fila As Integer, Optional columna As Integer = 0) As List(Of String)
        ' OnCellDoubleClick is protected, so reflection is used to raise CellDoubleClick the way
        ' the grid itself would, which runs every handler attached to it. Note that
        ' DataGridViewCellEventArgs takes the column first and the row second.
        Dim m = GetType(DataGridView).GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return Respondiendo(Sub() m.Invoke(dgv, {New DataGridViewCellEventArgs(columna, fila)}))
    End Function

    Private Function Reabrir(alta As Alta, id As Integer) As List(Of String)
        ' The list is refreshed first so a request created in another window is listed; First
        ' throws if the id is still not in the grid.
        alta.bt_actualizar_solicitud.PerformClick()
        Dim fila = alta.dtg_solicitudes.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("id").Value) = id)
        Return DobleClic(alta.dtg_solicitudes, fila.Index)
    End Function

    Private Function Fila(dgv As DataGridView, columna As String, valor As String) As DataGridViewRow
        ' Compares each cell as text, with DBNull read as "". Employee codes show zero-padded
        ' ("096001"), so callers pass them formatted that way; Integer ids passed here are turned
        ' into their plain digits.
        Return dgv.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(If(IsDBNull(r.Cells(columna).Value), "", r.Cells(columna).Value)) = valor)
    End Function

    Private Sub Seleccionar(dgv As DataGridView, fila As DataGridViewRow)
        ' The selection is cleared so that the button handlers, which act on the selected rows,
        ' see only this row.
        dgv.ClearSelection()
        fila.Selected = True
    End Sub

    ''' <summary>Elige un centro por su nombre en el buscador y crea la solicitud; devuelve su id.</summary>
    Private Function NuevaSolicitud(alta As Alta, Optional centro As String = "MADRID") As Integer
        ' The centre name is typed into the search box; the form completes it (for example to "(1)
        ' MADRID CENTRO") before the request is created.
        alta.tb_centro_cotizacion.Text = centro
        Respondiendo(Sub() alta.bt_nueva_solicitud.PerformClick())
        ' The id of the new request is read from the Tag that the form stores on tb_codigo.
        Return CInt(alta.tb_codigo.Tag)
    End Function

    Private Sub DatosAlta(alta As Alta, puesto As String, tc As String, observaciones As String)
        alta.tb_puestos.Text = puesto
        ' The start date is three days ahead; Libro builds the expected workbook name from the
        ' same Today.AddDays(3), so both must change together.
        alta.dtp_f_alta.Value = Today.AddDays(3)
        alta.tb_tc.Text = tc
        ' Two months of contract; the stored duration ends the day before start plus two months,
        ' which one test checks as text.
        alta.nud_meses.Value = 2
        alta.tb_condiciones.Text = "Jornada completa"
        alta.tb_observaciones.Text = observaciones
    End Sub

    ''' <summary>Busca un empleado con código en el buscador, lo selecciona, rellena el alta y pulsa Añadir.</summary>
    Private Function AñadirConCodigo(alta As Alta, cod As Integer, puesto As String, Optional observaciones As String = "", Optional respuesta As DialogResult = DialogResult.Yes) As List(Of String)
        ' Focus goes to the search box before typing so that its own completion runs: typing
        ' "096001" turns into "(096001) ALTAS PRUEBA, PRIMERO".
        alta.tb_buscar_empleado.Focus()
        ' Codes are written with six digits, so 96001 becomes "096001".
        alta.tb_buscar_empleado.Text = cod.ToString("000000")
        alta.bt_seleccionar_empleado.PerformClick()
        DatosAlta(alta, puesto, "401", observaciones)
        ' By default the category confirmation question is answered Yes; passing No lets a test
        ' check that the line is then not added.
        Return Respondiendo(Sub() alta.bt_añadir_empleado.PerformClick(), respuesta)
    End Function

    ''' <summary>Empleado sin código: NIF (solo cifras), NAF, nombre y nacimiento, saliendo de cada casilla como con el tabulador.</summary>
    Private Function AñadirSinCodigo(alta As Alta, cifras As String, nombre As String, puesto As String) As List(Of String)
        ' Switches the form to entering an employee without a code, which clears the employee and
        ' start fields first.
        alta.bt_empleado_sin_codigo.PerformClick()
        alta.tb_nif.Text = cifras
        alta.tb_condiciones.Focus()   ' el foco sale del NIF: calcula la letra y pasa al NAF
        ' The NAF is "28", the digits and "55": digits 97123456 give "289712345655", twelve
        ' characters in all.
        alta.tb_naf.Text = "28" & cifras & "55"
        alta.tb_condiciones.Focus()   ' sale del NAF: se habilitan nombre y fecha de nacimiento
        alta.tb_nombre_empleado.Text = nombre
        ' Fixed birth date, which the tests later read back from the empleados table.
        alta.dtp_f_nacimiento.Value = New Date(1995, 5, 17)
        DatosAlta(alta, puesto, "402", "")
        Return Respondiendo(Sub() alta.bt_añadir_empleado.PerformClick(), DialogResult.Yes)
    End Function

    Private Function CifrasNuevas() As String
        ' Next(999999) returns 0 to 999998, so the result runs from 97000000 to 97999998: eight
        ' digits, random so that an employee created on an earlier run is not met again.
        Return (97000000 + New Random().Next(999999)).ToString
    End Function

    Private Function Estado(id As Integer) As Integer
        ' Reads the current, non-deleted state of the request. The tests expect 1 while the
        ' request is being prepared, 2 once the VºBº is requested, 3 when it is confirmed or back
        ' at central, 4 when authorization is requested, 5 when authorized, 6 when processed and 7
        ' when cancelled.
        Return CInt(Escalar("SELECT id_tipodeestado FROM cptcn_altasbajas_solicitud_estados WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id))
    End Function

    Private Function Revision(id As Integer) As Integer
        ' Current revision number: 0 on creation, and one more each time a wrong code reopens the
        ' request.
        Return CInt(Escalar("SELECT revision FROM cptcn_altasbajas_solicitud_revisiones WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id))
    End Function

    Private Function Autorizacion(id As Integer) As DataRow
        ' Latest non-deleted authorization row by id; Rows(0) throws if the request has none yet.
        Return Consulta("SELECT * FROM cptcn_altasbajas_solicitud_autorizacion WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id & " ORDER BY id_autorizacion_solicitud_altabaja DESC").Rows(0)
    End Function

    Private Function Lineas(id As Integer) As DataTable
        ' Non-deleted lines ordered by employee code, so the tests can compare the list of codes
        ' as a fixed array.
        Return Consulta("SELECT * FROM cptcn_altasbajas_solicitud_datos WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id & " ORDER BY cod_empleado")
    End Function

    ''' <summary>Solicitud con 96001 (soldador, con observaciones) y 96002 (ayudante).</summary>
    Private Function SolicitudConDos(alta As Alta) As Integer
        ' Both lines use employees from the altas seed, whose registered categories match the
        ' positions given, so no confirmation changes the outcome.
        Dim id = NuevaSolicitud(alta)
        AñadirConCodigo(alta, 96001, "soldador", "Primera línea")
        AñadirConCodigo(alta, 96002, "ayudante")
        Return id
    End Function

    ''' <summary>Pide el VºBº y lo confirma con el código que trae el correo 1: queda en estado 3.</summary>
    Private Function SolicitudConVB(alta As Alta) As Integer
        ' The mailbox snapshot is taken before anything is sent, so only mail generated from here
        ' on is considered.
        Dim previos = YaRecibidos()
        Dim id = SolicitudConDos(alta)
        Respondiendo(Sub() alta.bt_solicitar_vb.PerformClick())
        ' The code comes from the single new mail for this request; Single throws if none or more
        ' than one arrived.
        alta.tb_codigo_vb.Text = CodigoDelCorreo(Correos(previos, id, 1).Single())
        ' Confirming with the mailed code moves the request from state 2 to state 3.
        Respondiendo(Sub() alta.bt_codigo_vb.PerformClick())
        Return id
    End Function

    Private Function Libro(id As Integer) As String
        ' The workbook path joins a fixed folder, the centre, the start date as dd-MM-yyyy and the
        ' id. One test replaces the date part with "VARIOS" for a request whose lines do not share
        ' a start date.
        Return "C:\Solvirel_SeleccionPersonal\Altas\A_ MADRID CENTRO_ " & Today.AddDays(3).ToString("dd-MM-yyyy") & "_" & id & ".xlsx"
    End Function
#End Region

#Region "Buzón (Maildir del SMTP local)"
    ''' <summary>
    ''' One parsed mail message. The text fields start as "" so the filters and asserts never call
    ''' methods on Nothing.
    ''' </summary>
    Private Class Correo
        Public Id As String = ""
        Public Asunto As String = ""
        Public Para As String = ""
        Public Cc As String = ""
        Public Cuerpo As String = ""
        Public Adjuntos As New List(Of String)
    End Class

    ''' <summary>
    ''' Correos llegados después de los previos cuyo asunto es el de la solicitud (el nombre del libro
    ''' "..._id" o "Solicitud id ..."), uno por mensaje. Espera hasta tener al menos los pedidos.
    ''' </summary>
    Private Function Correos(previos As HashSet(Of String), id As Integer, Optional cuantos As Integer = 1) As List(Of Correo)
        ' Polls up to 40 times with 250 ms between reads, about ten seconds in all, and returns
        ' whatever it has even if fewer than asked for, leaving the count check to the caller. A
        ' call that expects no mail therefore always waits the full time.
        Dim lista As New List(Of Correo)
        For intento = 1 To 40
            ' A subject ending in "_" plus the id matches the mails named after the workbook;
            ' "Solicitud " plus the id plus a space matches the others. The underscore and the
            ' trailing space keep request 4 from matching request 14 or 42.
            lista = LeerBuzon().Where(Function(c) Not previos.Contains(c.Id) AndAlso (c.Asunto.EndsWith("_" & id) OrElse c.Asunto.StartsWith("Solicitud " & id & " "))).ToList
            If lista.Count >= cuantos Then Exit For
            Threading.Thread.Sleep(250)
        Next
        Return lista
    End Function

    ''' <summary>Los mensajes que ya hay en el buzón, para quedarse luego con los nuevos.</summary>
    Private Function YaRecibidos() As HashSet(Of String)
        ' Only the Message-Id values are kept, which is all Correos needs to tell new mail apart.
        Return New HashSet(Of String)(LeerBuzon().Select(Function(c) c.Id))
    End Function

    Private Function LeerBuzon() As List(Of Correo)
        ' Only files written in the last ten minutes are read, which keeps each read short in a
        ' mailbox that fills up across runs.
        Dim desde = Now.AddMinutes(-10)
        Dim vistos As New HashSet(Of String)
        Dim lista As New List(Of Correo)
        ' Maildir delivers new messages to "new", and a client moves the ones it has seen to
        ' "cur"; both are read.
        For Each carpeta In {"new", "cur"}
            Dim ruta = IO.Path.Combine(MAILDIR, carpeta)
            If Not IO.Directory.Exists(ruta) Then Continue For
            For Each fichero In New IO.DirectoryInfo(ruta).GetFiles().Where(Function(f) f.LastWriteTime >= desde).OrderBy(Function(f) f.LastWriteTime)
                Dim texto = IO.File.ReadAllText(fichero.FullName)
                ' The headers end at the first blank line; LF line ends are tried first, then
                ' CRLF.
                Dim corte = texto.IndexOf(vbLf & vbLf)
                If corte < 0 Then corte = texto.IndexOf(vbCrLf & vbCrLf)
                ' Folded headers (a line break followed by spaces or tabs) are joined into one
                ' line, so each header can be matched on a single line.
                Dim cabeceras = Text.RegularExpressions.Regex.Replace(texto.Substring(0, corte), "\r?\n[ \t]+", " ")
                Dim cabecera = Function(nombre As String) As String
                                   ' Matches "Name:" at the start of any line, ignoring case, and
                                   ' returns the decoded value, or "" if the header is absent.
                                   Dim m = Text.RegularExpressions.Regex.Match(cabeceras, "^" & nombre & ":[ \t]*(.*)$", Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.IgnoreCase)
                                   Return If(m.Success, Decodificar(m.Groups(1).Value.Trim), "")
                               End Function
                ' Messages are deduplicated by Message-Id, so one seen in both "new" and "cur"
                ' during the same read is counted once.
                If Not vistos.Add(cabecera("Message-Id")) Then Continue For
                Dim c As New Correo With {.Id = cabecera("Message-Id"), .Asunto = cabecera("Subject"), .Para = cabecera("To"), .Cc = cabecera("Cc")}
                ' Splits the raw message at MIME boundary lines ("--" at the start of a line) and
                ' keeps only the parts declared text/html as the body.
                For Each parte In Text.RegularExpressions.Regex.Split(texto, "\r?\n--[^\r\n]*\r?\n")
                    Dim fin = parte.IndexOf(vbLf & vbLf)
                    If fin < 0 OrElse Not parte.ToLower.Contains("content-type: text/html") Then Continue For
                    ' Skipping fin + 2 passes the blank line after the part headers; Trim removes
                    ' the rest of a CRLF pair and any surrounding white space.
                    Dim contenido = parte.Substring(fin + 2).Trim
                    ' Base64 bodies are wrapped over several lines, so the line breaks are removed
                    ' before decoding as UTF-8.
                    If parte.ToLower.Contains("content-transfer-encoding: base64") Then contenido = Text.Encoding.UTF8.GetString(Convert.FromBase64String(contenido.Replace(vbCr, "").Replace(vbLf, "")))
                    c.Cuerpo &= contenido
                Next
                ' Every quoted filename parameter in the message counts as an attachment; escaped
                ' double backslashes are turned back into single ones before the name is decoded.
                For Each adjunto As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(texto, "filename=""((?:[^""\\]|\\.)*)""", Text.RegularExpressions.RegexOptions.IgnoreCase)
                    c.Adjuntos.Add(Decodificar(adjunto.Groups(1).Value.Replace("\\", "\")))
                Next
                lista.Add(c)
            Next
        Next
        Return lista
    End Function

    ''' <summary>Palabras codificadas de las cabeceras (=?utf-8?B?...?= y =?utf-8?Q?...?=).</summary>
    Private Shared Function Decodificar(valor As String) As String
        ' Decodes MIME encoded words: group 1 is the charset, group 2 B or Q, group 3 the encoded
        ' text. The trailing white space is consumed as well, so adjacent encoded words join
        ' without a space.
        Return Text.RegularExpressions.Regex.Replace(valor, "=\?([^?]+)\?([BbQq])\?([^?]*)\?=\s*",
            Function(m)
                Dim codificacion = Text.Encoding.GetEncoding(m.Groups(1).Value)
                If m.Groups(2).Value.ToUpper = "B" Then Return codificacion.GetString(Convert.FromBase64String(m.Groups(3).Value))
                Dim bytes As New List(Of Byte)
                ' Q encoding: "_" stands for a space, "=" plus two hex digits for one byte, and
                ' any other character for itself; for example "=41" becomes byte 65, "A" in ASCII.
                Dim q = m.Groups(3).Value.Replace("_", " ")
                Dim i = 0
                While i < q.Length
                    If q(i) = "="c AndAlso i + 2 < q.Length Then
                        bytes.Add(Convert.ToByte(q.Substring(i + 1, 2), 16)) : i += 3
                    Else
                        bytes.Add(CByte(AscW(q(i)))) : i += 1
                    End If
                End While
                Return codificacion.GetString(bytes.ToArray)
            End Function)
    End Function

    Private Function CodigoDelCorreo(c As Correo) As String
        ' Takes the digits that follow either "Código: " or "La solicitud " in the HTML body; the
        ' result is "" if neither appears.
        Return Text.RegularExpressions.Regex.Match(c.Cuerpo, "(?:Código: |La solicitud )(\d+)").Groups(1).Value
    End Function
#End Region

    <Fact>
    Public Sub Nueva_solicitud_desde_el_menu_se_lista_se_reabre_y_vacia_se_elimina()
        ' Each test starts by closing any windows and connections left by the previous one, since
        ' they all share the same database.
        Cerrar()
        ' Sin el permiso "Altas y Bajas" el menú no abre la pestaña
        Dim textos As List(Of String) = Nothing
        ' User 96004 lacks the permission, so no Altas form is created and AbrirAltas returns
        ' Nothing; the refusal is found in the dialog texts.
        Assert.Null(AbrirAltas(96004, textos))
        Assert.Contains(textos, Function(t) t.Contains("No tiene acceso a Altas y Bajas"))
        Cerrar()

        Dim alta = AbrirAltas()
        Assert.Equal("Altas", CType(alta.Parent, TabPage).Text)
        ' Sin centro elegido no se crea nada
        Dim antes = CInt(Escalar("SELECT MAX(id_solicitud_altabaja) FROM cptcn_altasbajas_solicitud"))
        Respondiendo(Sub() alta.bt_nueva_solicitud.PerformClick())
        Assert.Contains("No ha introducido centro de cotizacion", Log(alta))
        ' COUNT(*) comes back as a 64-bit value, hence the Long comparison.
        Assert.Equal(0L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_altasbajas_solicitud WHERE tipo = 'A' AND e_crear = 1 AND id_centro_cotizacion IS NULL AND id_solicitud_altabaja > " & antes)))

        ' El buscador del centro completa "(1) MADRID CENTRO" y su cuenta de cotización
        Dim id = NuevaSolicitud(alta)
        Assert.Equal("(1) MADRID CENTRO", alta.tb_centro_cotizacion.Text)
        ' Contribution account of centre 1 in the seed data, filled in by the centre search.
        Assert.Equal("28/1234567/01", alta.tb_ccc.Text)
        Dim s = Consulta("SELECT tipo, id_centro_cotizacion, id_delegacion, e_crear FROM cptcn_altasbajas_solicitud WHERE id_solicitud_altabaja = " & id).Rows(0)
        Assert.Equal("A", s("tipo"))
        Assert.Equal(1, CInt(s("id_centro_cotizacion")))
        Assert.Equal(1, CInt(s("id_delegacion")))
        ' e_crear holds the id of the user who created the request.
        Assert.Equal(DEMO, CInt(s("e_crear")))
        Assert.Equal(1, Estado(id))
        Assert.Equal(0, Revision(id))
        ' The request code is the id padded to five digits, a dash, the year and the revision: id
        ' 42 shows as "00042-", the year and " Rev 0".
        Assert.Equal(Format(id, "00000") & "-" & Year(Now) & " Rev 0", alta.tb_codigo.Text)
        Assert.True(alta.bt_solicitar_vb.Enabled And alta.bt_añadir_empleado.Enabled)
        Assert.Contains(alta.dtg_solicitudes.Rows.Cast(Of DataGridViewRow), Function(r) CInt(r.Cells("id").Value) = id)

        ' Reabierta con doble clic desde otra pestaña de Altas recién abierta
        Cerrar()
        alta = AbrirAltas()
        Reabrir(alta, id)
        Assert.Equal(id, CInt(alta.tb_codigo.Tag))
        Assert.Equal(Format(id, "00000") & "-" & Year(Now) & " Rev 0", alta.tb_codigo.Text)
        Assert.Equal(1, CInt(alta.tb_estado.Tag))
        Assert.Equal("(1) MADRID CENTRO", alta.tb_centro_cotizacion.Text)
        Assert.Equal("1", alta.tb_id_centro_cotizacion.Text)
        Assert.Equal("DEMO USUARIO, ANA", alta.tb_empleado.Text)
        Assert.Equal("MADRID", alta.tb_delegacion.Text)
        ' Y otra vez: el buscador del centro vuelve a elegir con la lista ya vaciada
        Reabrir(alta, id)
        Assert.Equal("(1) MADRID CENTRO", alta.tb_centro_cotizacion.Text)

        ' Con líneas no se elimina; vacía sí (borrado lógico) y deja de listarse
        Dim llena = NuevaSolicitud(alta)
        AñadirConCodigo(alta, 96001, "soldador")
        ' The list is refreshed so both new requests have rows to select.
        alta.bt_actualizar_solicitud.PerformClick()
        Seleccionar(alta.dtg_solicitudes, Fila(alta.dtg_solicitudes, "id", llena))
        Respondiendo(Sub() alta.bt_eliminar_solicitud.PerformClick())
        ' f_eliminar still null: the request with a line was not deleted.
        Assert.True(IsDBNull(Escalar("SELECT f_eliminar FROM cptcn_altasbajas_solicitud WHERE id_solicitud_altabaja = " & llena)))
        Seleccionar(alta.dtg_solicitudes, Fila(alta.dtg_solicitudes, "id", id))
        Respondiendo(Sub() alta.bt_eliminar_solicitud.PerformClick())
        ' The empty request is deleted logically: its row stays, with f_eliminar set.
        Assert.False(IsDBNull(Escalar("SELECT f_eliminar FROM cptcn_altasbajas_solicitud WHERE id_solicitud_altabaja = " & id)))
        Assert.DoesNotContain(alta.dtg_solicitudes.Rows.Cast(Of DataGridViewRow), Function(r) CInt(r.Cells("id").Value) = id)
        Cerrar()
    End Sub

    <Fact>
    Public Sub Lineas_con_y_sin_codigo_se_añaden_una_vez_se_actualizan_con_historia_y_se_eliminan()
        Cerrar()
        Dim alta = AbrirAltas()
        Dim id = NuevaSolicitud(alta)

        ' Una categoría distinta de la registrada pide confirmación; con No no entra
        Dim textos = AñadirConCodigo(alta, 96001, "tubero", respuesta:=DialogResult.No)
        Assert.Contains(textos, Function(t) t.Contains("no coincide con la última categoria registrada"))
        Assert.Equal(0, Lineas(id).Rows.Count)

        ' Sin fecha de alta elegida (la casilla en blanco) o sin puesto de la lista, no entra
        alta.bt_empleado_sin_codigo.PerformClick()   ' limpia los datos del empleado y del alta
        alta.tb_buscar_empleado.Text = "096002"
        alta.bt_seleccionar_empleado.PerformClick()
        alta.tb_puestos.Text = "ayudante"
        ' The start date was blanked by the previous button, so the line is rejected with a log
        ' message.
        Respondiendo(Sub() alta.bt_añadir_empleado.PerformClick())
        Assert.Contains("Los datos del empleado relativos al alta no son correctos", Log(alta))
        ' The log is cleared so the next Contains can only match a message from the following
        ' attempt.
        alta.flp_log.Controls.Clear()
        alta.dtp_f_alta.Value = Today.AddDays(3)
        ' "zz" matches no position in the list, so the position check rejects the line.
        alta.tb_puestos.Text = "zz"
        Respondiendo(Sub() alta.bt_añadir_empleado.PerformClick())
        Assert.Contains("Los datos del empleado relativos al alta no son correctos", Log(alta))
        Assert.Equal(0, Lineas(id).Rows.Count)

        ' Con código, por el buscador: sin GC (casilla oculta) la línea entra
        alta.tb_buscar_empleado.Focus()
        alta.tb_buscar_empleado.Text = "096001"
        ' The search box has completed the code to the employee's code and name.
        Assert.Equal("(096001) ALTAS PRUEBA, PRIMERO", alta.tb_buscar_empleado.Text)
        alta.bt_seleccionar_empleado.PerformClick()
        Assert.Equal("096001", alta.tb_codigo_empleado.Text)
        ' NIF and NAF come from the employee record in the altas seed.
        Assert.Equal("96000001W", alta.tb_nif.Text)
        Assert.Equal("289600000101", alta.tb_naf.Text)
        DatosAlta(alta, "soldador", "401", "Primera línea")
        ' Typing "soldador" is completed to the full position text of position 1.
        Assert.Equal("(001) OFICIAL 1ª SOLDADOR {MECANICA, SOLDADURA, GRUPO 2}", alta.tb_puestos.Text)
        ' No dialog at all: the position matches the registered category, so no confirmation is
        ' asked.
        Assert.Empty(Respondiendo(Sub() alta.bt_añadir_empleado.PerformClick()))
        Dim l = Lineas(id).Rows(0)
        Assert.Equal(96001, CInt(l("cod_empleado")))
        Assert.Equal("OFICIAL 1ª SOLDADOR (001)", l("categoria"))
        Assert.Equal(1, CInt(l("id_puesto")))
        Assert.Equal(Today.AddDays(3), CDate(l("f_alta_baja")))
        ' With the start date three days ahead and two months, the duration runs to the day before
        ' start plus two months: a start on the 10th gives "HASTA EL" and the 9th of two months
        ' later.
        Assert.Equal("HASTA EL " & Today.AddDays(3).AddMonths(2).AddDays(-1).ToString("dd/MM/yyyy"), l("duracion"))
        ' The line is tied to the request's current revision row.
        Assert.Equal(CInt(Escalar("SELECT id_revision_solicitud_altabaja FROM cptcn_altasbajas_solicitud_revisiones WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id)), CInt(l("id_revision_solicitud_altabaja")))

        ' El mismo empleado otra vez no entra
        AñadirConCodigo(alta, 96001, "soldador")
        ' Adding the same employee again is rejected with a log message, and the count stays at
        ' one.
        Assert.Contains("ya se encuentra en el listado", Log(alta))
        Assert.Equal(1, Lineas(id).Rows.Count)

        ' Sin código: NIF con su letra, NAF, nombre; se crea el empleado y su puesto
        Dim cifras = CifrasNuevas()
        Dim nombre = "NUEVO ALTAS " & cifras & ", PERSONA"
        textos = AñadirSinCodigo(alta, cifras, nombre, "ayudante")
        ' The expected NIF letter is the character of the table at position digits Mod 23.
        Dim letra = "TRWAGMYFPDXBNJZSQVHLCKE"(CInt(cifras) Mod 23)
        Assert.Contains(textos, Function(t) t.Contains("Está seguro de la categoria"))
        ' The employee is found by the surname part of the name, the text before the comma.
        Dim nuevo = Consulta("SELECT cod_empleado, dni_sf, num_seg_soc, f_nacimiento, id_origen, cod_empleado_creacion FROM empleados WHERE apellidos = 'NUEVO ALTAS " & cifras & "'").Rows(0)
        Assert.Equal(cifras & letra, nuevo("dni_sf"))
        Assert.Equal("28" & cifras & "55", nuevo("num_seg_soc"))
        Assert.Equal(New Date(1995, 5, 17), CDate(nuevo("f_nacimiento")))
        Assert.Equal(6, CInt(nuevo("id_origen")))
        Dim cod_nuevo = CInt(nuevo("cod_empleado"))
        ' Creating the employee also creates its position row.
        Assert.Equal(3, CInt(Escalar("SELECT id_puesto FROM fr_puestos WHERE id_empleado = " & cod_nuevo)))
        Assert.Equal({96001, cod_nuevo}, Lineas(id).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("cod_empleado"))).ToArray)
        ' The grid shows both lines.
        Assert.Equal(2, alta.dtg_empleados.Rows.Count)

        ' El mismo NIF ya no pasa: avisa del código existente
        alta.bt_empleado_sin_codigo.PerformClick()
        alta.tb_nif.Text = cifras
        alta.tb_condiciones.Focus()
        ' On leaving the NIF box the form finds the existing employee and logs the code to use
        ' instead.
        Assert.Contains("Existe un empleado con el mismo DNI, introduzca el siguiente codigo de empleado " & cod_nuevo, Log(alta))

        ' Actualizar: doble clic en la línea, cambio, y queda la copia histórica borrada
        Dim f = Fila(alta.dtg_empleados, "cod_empleado", "096001")
        Dim id_dato = CInt(f.Cells("id_dato_solicitud_altabaja").Value)
        ' The double click loads the line back into the form fields for editing.
        DobleClic(alta.dtg_empleados, f.Index, 5)
        Assert.Equal("096001", alta.tb_codigo_empleado.Text)
        Assert.Equal("Primera línea", alta.tb_observaciones.Text)
        Assert.Equal("(001) OFICIAL 1ª SOLDADOR {MECANICA, SOLDADURA, GRUPO 2}", alta.tb_puestos.Text)
        alta.tb_observaciones.Text = "Cambiada"
        alta.tb_tc.Text = "410"
        ' The row is selected again, since the update button acts on the selected line.
        Seleccionar(alta.dtg_empleados, Fila(alta.dtg_empleados, "cod_empleado", "096001"))
        Respondiendo(Sub() alta.bt_actualizar_empleado.PerformClick())
        Assert.Contains("Se ha modificado el empleado indicado", Log(alta))
        Dim cambiada = Consulta("SELECT tipo_contrato, observaciones FROM cptcn_altasbajas_solicitud_datos WHERE id_dato_solicitud_altabaja = " & id_dato).Rows(0)
        Assert.Equal("410", cambiada("tipo_contrato"))
        Assert.Equal("Cambiada", cambiada("observaciones"))
        ' The update keeps the earlier version as a logically deleted copy with the old
        ' observations, alongside the updated line.
        Assert.Equal(1L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_altasbajas_solicitud_datos WHERE f_eliminar IS NOT NULL AND id_solicitud_altabaja = " & id & " AND cod_empleado = 96001 AND observaciones = 'Primera línea'")))

        ' Eliminar la línea nueva (borrado lógico) tras confirmarlo
        Seleccionar(alta.dtg_empleados, Fila(alta.dtg_empleados, "cod_empleado", cod_nuevo.ToString("000000")))
        ' The deletion question is answered Yes.
        textos = Respondiendo(Sub() alta.bt_eliminar_empleado.PerformClick(), DialogResult.Yes)
        Assert.Contains(textos, Function(t) t.Contains("¿Quiere eliminar al empleado seleccionado"))
        ' The deleted line no longer counts among the non-deleted lines, and the grid loses it
        ' too.
        Assert.Equal({96001}, Lineas(id).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("cod_empleado"))).ToArray)
        Assert.Equal(1, alta.dtg_empleados.Rows.Count)
        Cerrar()
    End Sub

    <Fact>
    Public Sub Elegido_despues_un_empleado_sin_categoria_registrada_no_se_queda_con_la_del_anterior()
        Cerrar()
        Dim alta = AbrirAltas()
        Dim id = NuevaSolicitud(alta)
        ' 96001 tiene registrada la categoría de soldador; 96002, ninguna: se pide confirmación
        alta.tb_buscar_empleado.Focus()
        alta.tb_buscar_empleado.Text = "096001"
        alta.bt_seleccionar_empleado.PerformClick()
        Dim textos = AñadirConCodigo(alta, 96002, "soldador", respuesta:=DialogResult.No)
        Assert.Contains(textos, Function(t) t.Contains("Está seguro de la categoria"))
        ' Answering No leaves the request without lines.
        Assert.Equal(0, Lineas(id).Rows.Count)
        Cerrar()
    End Sub

    <Fact>
    Public Sub Sin_gestor_central_solo_se_ven_las_propias_y_pedido_el_VB_ya_no_se_modifican()
        Cerrar()
        ' A request created by the central manager user, which the administrative user must not
        ' see.
        Dim del_gestor = NuevaSolicitud(AbrirAltas())
        Cerrar()

        Dim alta = AbrirAltas(ADMIN)
        ' The central manager box is hidden for a user without that permission.
        Assert.False(alta.gb_gestor_central.Visible)
        Dim id = SolicitudConDos(alta)
        alta.bt_actualizar_solicitud.PerformClick()
        Dim ids = alta.dtg_solicitudes.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("id").Value)).ToList
        Assert.Contains(id, ids)
        ' The administrative user's list holds their own request but not the manager's.
        Assert.DoesNotContain(del_gestor, ids)

        ' La misma solicitud abierta en otra ventana, todavía en elaboración
        Dim otra = AbrirAltas(ADMIN)
        Reabrir(otra, id)
        Assert.True(otra.bt_añadir_empleado.Enabled)

        Respondiendo(Sub() alta.bt_solicitar_vb.PerformClick())
        Assert.Equal(2, Estado(id))
        ' Or does not short-circuit, so the assertion needs both conditions False: Add is disabled
        ' and the show-code button is hidden for this user.
        Assert.False(alta.bt_añadir_empleado.Enabled Or alta.bt_ver_codigo.Visible)
        ' Pedido el VºBº, solo la modifica quien tiene "Gestor Central"
        AñadirConCodigo(otra, 96001, "soldador")
        Assert.Contains("El estado de la solicitud no permite su modificación", Log(otra))
        ' Still the two original lines.
        Assert.Equal(2, Lineas(id).Rows.Count)
        Cerrar()
    End Sub

    <Fact>
    Public Sub Pedir_el_VB_escribe_el_libro_ALTAS_lo_manda_y_el_codigo_del_correo_lo_confirma()
        Cerrar()
        Dim alta = AbrirAltas()
        ' Snapshot taken before creating the request so the VB mail counts as new.
        Dim previos = YaRecibidos()
        Dim id = SolicitudConDos(alta)
        Dim textos = Respondiendo(Sub() alta.bt_solicitar_vb.PerformClick())
        Assert.Contains(textos, Function(t) t.Contains("Excel generado correctamente"))
        ' No dialog text mentions an exception.
        Assert.DoesNotContain(textos, Function(t) t.Contains("Excepcion"))
        Assert.Equal(2, Estado(id))
        Assert.Equal(2, CInt(alta.tb_estado.Tag))
        Dim aut = Autorizacion(id)
        Assert.Equal(DEMO, CInt(aut("administrativa")))
        ' The VB code is stored as four digits.
        Assert.Matches("^\d{4}$", CStr(aut("codigo_vb")))

        ' El libro ALTAS: cabecera del centro y una fila por empleado (columna J, GC, quitada)
        Using libro As New XLWorkbook(Me.Libro(id))
            Dim hoja = libro.Worksheet("Altas")
            Assert.Equal("(1) MADRID CENTRO", hoja.Cell("K3").GetString())
            Assert.Equal("28/1234567/01", hoja.Cell("K4").GetString())
            Assert.Equal("1", hoja.Cell("L4").GetString())
            ' Row 7 holds 96002 and row 8 holds 96001; column A numbers the rows, so row 8 carries
            ' 2.
            Assert.Equal({"96002", "96001"}, {hoja.Cell("E7").GetString(), hoja.Cell("E8").GetString()})
            Assert.Equal(2, hoja.Cell("A8").GetDouble())
            Assert.Equal("289600000101", hoja.Cell("B8").GetString())
            Assert.Equal("96000001W", hoja.Cell("C8").GetString())
            Assert.Equal(New Date(1988, 2, 10), hoja.Cell("D8").GetDateTime())
            Assert.Equal("ALTAS PRUEBA, PRIMERO", hoja.Cell("F8").GetString())
            Assert.Equal(Today.AddDays(3), hoja.Cell("G8").GetDateTime())
            Assert.Equal("OFICIAL 1ª", hoja.Cell("H8").GetString())
            Assert.Equal("SOLDADOR", hoja.Cell("I8").GetString())
            Assert.Equal("401", hoja.Cell("J8").GetString())
            Assert.Equal("Jornada completa", hoja.Cell("L8").GetString())
            Assert.Equal("Primera línea", hoja.Cell("M8").GetString())
            ' The generated sheet is protected.
            Assert.True(hoja.IsProtected)
        End Using

        ' Correo 1 al responsable con el libro y el código
        Dim correo = Correos(previos, id).Single()
        Assert.Equal("demo@empresa.example", correo.Para)
        ' Slashes are normalised and only the file name is compared, since the attachment may be
        ' named with a Windows path.
        Assert.Contains(IO.Path.GetFileName(Libro(id).Replace("\", "/")), correo.Adjuntos.Single().Replace("\", "/"))
        ' The mail's code is the same one stored for the authorization.
        Assert.Equal(CStr(aut("codigo_vb")), CodigoDelCorreo(correo))

        ' El gestor central puede ver el código
        Assert.True(alta.bt_ver_codigo.Visible)
        alta.bt_ver_codigo.PerformClick()
        Assert.Equal(CStr(aut("codigo_vb")), alta.tb_codigo_vb.Text)

        ' Confirmado con el código del correo: VºBº y estado 3, y correo 4 de control
        previos = YaRecibidos()
        alta.tb_codigo_vb.Text = CodigoDelCorreo(correo)
        textos = Respondiendo(Sub() alta.bt_codigo_vb.PerformClick())
        Assert.DoesNotContain(textos, Function(t) t.Contains("Excepcion"))
        Assert.Equal(3, Estado(id))
        aut = Autorizacion(id)
        Assert.Equal(1, CInt(aut("ok_vb")))
        Assert.False(IsDBNull(aut("f_ok_vb")))
        Assert.Single(Correos(previos, id))
        ' Once the VºBº is confirmed, the authorization request button becomes available.
        Assert.True(alta.bt_solicitar_autorizacion.Enabled)
        Cerrar()
    End Sub

    <Fact>
    Public Sub Pedir_el_VB_con_una_linea_sin_fecha_de_nacimiento_ni_de_alta_escribe_el_libro()
        Cerrar()
        Dim alta = AbrirAltas()
        Dim id = NuevaSolicitud(alta)
        AñadirConCodigo(alta, 96001, "soldador")
        Dim cifras = CifrasNuevas()
        AñadirSinCodigo(alta, cifras, "NUEVO ALTAS " & cifras & ", PERSONA", "ayudante")
        ' El empleado nuevo queda sin fecha de nacimiento y su línea sin ella ni fecha de alta
        Consulta("UPDATE empleados SET f_nacimiento = NULL WHERE apellidos = 'NUEVO ALTAS " & cifras & "'")
        Consulta("UPDATE cptcn_altasbajas_solicitud_datos SET f_nacimiento = NULL, f_alta_baja = NULL WHERE id_solicitud_altabaja = " & id & " AND cod_empleado <> 96001")
        Dim textos = Respondiendo(Sub() alta.bt_solicitar_vb.PerformClick())
        Assert.Contains(textos, Function(t) t.Contains("Excel generado correctamente"))
        ' With a line lacking a start date, the workbook name carries "VARIOS" in place of the
        ' date.
        Using libro As New XLWorkbook(Me.Libro(id).Replace(Today.AddDays(3).ToString("dd-MM-yyyy"), "VARIOS"))
            Dim hoja = libro.Worksheet("Altas")
            Assert.Contains("NUEVO ALTAS " & cifras, hoja.Cell("F7").GetString())
            ' Both cells are empty for the line without dates.
            Assert.Equal("", hoja.Cell("D7").GetString() & hoja.Cell("G7").GetString())
            Assert.Equal(Today.AddDays(3), hoja.Cell("G8").GetDateTime())
        End Using
        ' Doble clic en la línea sin fecha de alta: se abre sin fallar
        Reabrir(alta, id)
        ' The line that is not 96001 is the one without a start date.
        Dim f = alta.dtg_empleados.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("cod_empleado").Value) <> "096001")
        DobleClic(alta.dtg_empleados, f.Index)
        ' Opening the line still loads its code into the form.
        Assert.Equal(CStr(f.Cells("cod_empleado").Value), alta.tb_codigo_empleado.Text)
        Cerrar()
    End Sub

    <Fact>
    Public Sub Pulsar_el_punto_con_el_porcentaje_de_jornada_vacio_no_falla()
        Cerrar()
        Dim alta = AbrirAltas()
        alta.tb_porcentaje_jornada.Text = ""
        ' OnKeyPress is protected; reflection raises KeyPress with "." on an empty box, and the
        ' test checks that this neither throws nor changes the text.
        Dim m = GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        m.Invoke(alta.tb_porcentaje_jornada, {New KeyPressEventArgs("."c)})
        Assert.Equal("", alta.tb_porcentaje_jornada.Text)
        Cerrar()
    End Sub

    <Fact>
    Public Sub Con_el_aviso_del_VB_por_SMS_pedirlo_no_manda_correo_y_sigue()
        Cerrar()
        ' The VB notice is switched to SMS in the shared configuration; the Finally block puts
        ' Email back even if an assertion fails.
        Consulta("UPDATE cptcn_altasbajas_configurar_email SET modo_envio = 'SMS' WHERE id_tipodeautorizacion = 1")
        Try
            Dim alta = AbrirAltas()
            Dim previos = YaRecibidos()
            Dim id = SolicitudConDos(alta)
            Dim textos = Respondiendo(Sub() alta.bt_solicitar_vb.PerformClick())
            Assert.DoesNotContain(textos, Function(t) t.Contains("Excepcion"))
            Assert.Equal(2, Estado(id))
            ' No mail arrives; this check waits the full polling time of Correos.
            Assert.Empty(Correos(previos, id))
        Finally
            Consulta("UPDATE cptcn_altasbajas_configurar_email SET modo_envio = 'Email' WHERE id_tipodeautorizacion = 1")
            Cerrar()
        End Try
    End Sub

    <Fact>
    Public Sub Gestor_central_autoriza_con_el_codigo_del_correo_la_manda_a_la_gestoria_y_la_tramita()
        Cerrar()
        Dim alta = AbrirAltas()
        ' The request already has its VºBº confirmed (state 3).
        Dim id = SolicitudConVB(alta)
        Assert.Equal(3, Estado(id))

        ' Autorizacion_direccion: autorización de dirección, correos 2 y 4 con el código, estado 4
        Dim previos = YaRecibidos()
        ' The direction authorization dialog is answered with the default option and Request.
        Dim textos = Respondiendo(Sub() alta.bt_solicitar_autorizacion.PerformClick())
        Assert.Contains(textos, Function(t) t.StartsWith("Autorizacion_direccion"))
        Assert.DoesNotContain(textos, Function(t) t.Contains("Excepcion"))
        Assert.Equal(4, Estado(id))
        Dim aut = Autorizacion(id)
        Assert.Equal(DEMO, CInt(aut("gestor_central")))
        Assert.False(IsDBNull(aut("f_modificar")))
        ' Waits for the two mails, which must both carry the same code.
        Dim recibidos = Correos(previos, id, 2)
        Assert.Equal(2, recibidos.Count)
        ' One of them copies the altas manager.
        Assert.Contains(recibidos, Function(c) c.Cc.Contains("responsable.altas@empresa.example"))
        Dim codigo = CodigoDelCorreo(recibidos(0))
        Assert.Equal(codigo, CodigoDelCorreo(recibidos(1)))
        Assert.True(alta.bt_codigo_autorizacion.Enabled)

        ' Con el código del correo: autorizada (5) y mandada a la gestoría con el libro
        previos = YaRecibidos()
        ' The code from the mail confirms the authorization.
        alta.tb_codigo_autorizacion.Text = codigo
        textos = Respondiendo(Sub() alta.bt_codigo_autorizacion.PerformClick())
        Assert.DoesNotContain(textos, Function(t) t.Contains("Excepcion"))
        Assert.Equal(5, Estado(id))
        aut = Autorizacion(id)
        Assert.Equal(1, CInt(aut("ok_direccion")))
        ' The single new mail goes to the agency's address with the workbook attached.
        Dim gestoria = Correos(previos, id).Single()
        Assert.Equal("altas@cliente.example", gestoria.Para)
        Assert.Single(gestoria.Adjuntos)

        ' La gestoría la ha tramitado: estado 6
        Assert.True(alta.bt_solicitud_tramitada.Enabled)
        ' The processing question is answered Yes.
        textos = Respondiendo(Sub() alta.bt_solicitud_tramitada.PerformClick(), DialogResult.Yes)
        Assert.Contains(textos, Function(t) t.Contains("¿ha tramitado correctamente la solicitud?"))
        Assert.Equal(6, Estado(id))
        Assert.Equal(6, CInt(alta.tb_estado.Tag))
        Assert.Equal("Tramitada", alta.tb_estado.Text)
        Cerrar()
    End Sub

    <Fact>
    Public Sub Sin_el_correo_a_direccion_la_autorizacion_no_se_da_por_pedida()
        Cerrar()
        Dim alta = AbrirAltas()
        Dim id = SolicitudConVB(alta)
        ' Sin responsable de dirección (tipo 2) su correo no sale; el de control (4) sí
        Consulta("UPDATE cptcn_altasbajas_responsables SET f_eliminar = '2000-01-01' WHERE f_eliminar IS NULL AND id_tipodeautorizacion = 2; SELECT 1")
        Try
            Respondiendo(Sub() alta.bt_solicitar_autorizacion.PerformClick())
        Finally
            Consulta("UPDATE cptcn_altasbajas_responsables SET f_eliminar = NULL WHERE f_eliminar = '2000-01-01' AND id_tipodeautorizacion = 2; SELECT 1")
        End Try
        ' Without that mail the request stays in state 3.
        Assert.Contains("No se ha podido enviar la comunicación por email", Log(alta))
        Assert.Equal(3, Estado(id))
        Cerrar()
    End Sub

    <Fact>
    Public Sub Codigos_erroneos_se_rechazan_y_abren_una_revision()
        Cerrar()
        Dim alta = AbrirAltas()
        Dim id = SolicitudConDos(alta)
        Respondiendo(Sub() alta.bt_solicitar_vb.PerformClick())
        Dim bueno = CStr(Autorizacion(id)("codigo_vb"))
        ' Picks a code that must differ from the right one: 4321 if the right one is 1234,
        ' otherwise 1234.
        alta.tb_codigo_vb.Text = If(bueno = "1234", "4321", "1234")
        Respondiendo(Sub() alta.bt_codigo_vb.PerformClick())
        Assert.Contains("no es correcta, se ha generado una revisión", Log(alta))
        Assert.Equal(1, Estado(id))
        Assert.Equal(1, Revision(id))
        ' The wrong code leaves ok_vb at 0 and opens revision 1, back in state 1.
        Assert.Equal(0, CInt(Autorizacion(id)("ok_vb")))
        Assert.EndsWith(" Rev 1", alta.tb_codigo.Text)
        Assert.True(alta.bt_solicitar_vb.Enabled)

        ' Vuelta a pedir y a confirmar con el código del nuevo correo
        Dim previos = YaRecibidos()
        Respondiendo(Sub() alta.bt_solicitar_vb.PerformClick())
        alta.tb_codigo_vb.Text = CodigoDelCorreo(Correos(previos, id).Single())
        Respondiendo(Sub() alta.bt_codigo_vb.PerformClick())
        Assert.Equal(3, Estado(id))

        ' Código de dirección erróneo: "No" la deja en central (3) con la autorización por volver a pedir
        Respondiendo(Sub() alta.bt_solicitar_autorizacion.PerformClick())
        Assert.Equal(4, Estado(id))
        ' Wrong direction code: the same pick-a-different-code rule as above.
        Dim codigo = CStr(Autorizacion(id)("codigo_direccion"))
        alta.tb_codigo_autorizacion.Text = If(codigo = "1234", "4321", "1234")
        ' Answering No keeps the request at central, in state 3.
        Dim textos = Respondiendo(Sub() alta.bt_codigo_autorizacion.PerformClick(), DialogResult.No)
        Assert.Contains(textos, Function(t) t.Contains("para modificar la solicitud desde central pulse NO"))
        Assert.Equal(3, Estado(id))
        Assert.Equal(2, Revision(id))
        ' The stored direction code is cleared, so authorization must be requested again.
        Assert.Equal("", Autorizacion(id)("codigo_direccion").ToString)
        Assert.True(alta.bt_solicitar_autorizacion.Enabled)

        ' Pedida otra vez y con código erróneo, "Sí" la devuelve a la delegación (1) y anula la autorización
        Respondiendo(Sub() alta.bt_solicitar_autorizacion.PerformClick())
        Assert.Equal(4, Estado(id))
        ' The authorization id is kept now, because after cancellation Autorizacion would no
        ' longer return this row.
        Dim id_aut = CInt(Autorizacion(id)("id_autorizacion_solicitud_altabaja"))
        alta.tb_codigo_autorizacion.Text = If(CStr(Autorizacion(id)("codigo_direccion")) = "1234", "4321", "1234")
        ' Answering Yes sends it back to the delegation (state 1) and opens revision 3.
        Respondiendo(Sub() alta.bt_codigo_autorizacion.PerformClick(), DialogResult.Yes)
        Assert.Equal(1, Estado(id))
        Assert.Equal(3, Revision(id))
        Dim anulada = Consulta("SELECT ok_direccion, f_eliminar FROM cptcn_altasbajas_solicitud_autorizacion WHERE id_autorizacion_solicitud_altabaja = " & id_aut).Rows(0)
        Assert.Equal(0, CInt(anulada("ok_direccion")))
        ' The cancelled authorization is read by its id, since Autorizacion skips deleted rows.
        Assert.False(IsDBNull(anulada("f_eliminar")))
        Cerrar()
    End Sub

    <Fact>
    Public Sub El_codigo_de_direccion_se_guarda_con_sus_ceros_a_la_izquierda()
        Cerrar()
        Dim alta = AbrirAltas()
        Dim id = SolicitudConVB(alta)
        Dim id_aut = CInt(Autorizacion(id)("id_autorizacion_solicitud_altabaja"))
        ' Hasta sacar un código que empiece por 0 (uno de cada diez)
        Dim codigo = ""
        ' About one code in ten starts with 0, so the chance of 300 tries without one is 0.9 to
        ' the power 300, practically nil. f_modificar is cleared before each call on the same
        ' authorization row.
        For intento = 1 To 300
            Consulta("UPDATE cptcn_altasbajas_solicitud_autorizacion SET f_modificar = NULL WHERE id_autorizacion_solicitud_altabaja = " & id_aut & "; SELECT 1")
            codigo = alta.solicitar_codigo_autorizacion(1, -1, id)
            If codigo.StartsWith("0") Then Exit For
        Next
        Assert.StartsWith("0", codigo)
        ' The stored code is kept as text with its leading zero.
        Assert.Equal(codigo, CStr(Autorizacion(id)("codigo_direccion")))
        Cerrar()
    End Sub

    <Fact>
    Public Sub Administrativo_anula_una_linea_tramitada_y_lo_comunica()
        Cerrar()
        ' Entra por la ventana de acceso con su usuario de LDAP
        Dim acceso As New Panel_Inicio
        acceso.Show()
        acceso.email.Text = "administrativo@empresa.example"
        acceso.password.Text = "administrativo1234"
        Respondiendo(Sub() acceso.btn_autenticar.PerformClick())
        ' The main window opened by the login.
        Dim p = Ventana(Of SeleccionPersonal)()
        Assert.Equal(ADMIN, CInt(p._auth_id))
        Assert.DoesNotContain("Gestor Central", p._permisos_cptcn.Cast(Of String))
        Dim alta = AltasDe(p)
        ' The administrative user requests and confirms the VºBº.
        Dim id = SolicitudConVB(alta)
        Cerrar()
        Dim gestor = AbrirAltas()
        ' The central manager authorizes the request and marks it processed, reaching state 6.
        Reabrir(gestor, id)
        Respondiendo(Sub() gestor.bt_solicitar_autorizacion.PerformClick())
        gestor.tb_codigo_autorizacion.Text = CStr(Autorizacion(id)("codigo_direccion"))
        Respondiendo(Sub() gestor.bt_codigo_autorizacion.PerformClick())
        Respondiendo(Sub() gestor.bt_solicitud_tramitada.PerformClick(), DialogResult.Yes)
        Assert.Equal(6, Estado(id))
        Cerrar()

        alta = AbrirAltas(ADMIN)
        Reabrir(alta, id)
        ' On a processed request, the administrative user can cancel a line.
        Assert.True(alta.bt_anular_alta.Enabled)
        ' La línea de 96002 no tiene observaciones
        Dim f = Fila(alta.dtg_empleados, "cod_empleado", "096002")
        Dim id_dato = CInt(f.Cells("id_dato_solicitud_altabaja").Value)
        Seleccionar(alta.dtg_empleados, f)
        Dim previos = YaRecibidos()
        ' Cancels the selected line.
        Dim textos = Respondiendo(Sub() alta.bt_anular_alta.PerformClick())
        Assert.DoesNotContain(textos, Function(t) t.Contains("Excepcion"))
        Assert.Contains("su solicitud de anulación se ha generado con éxito", Log(alta))
        Dim anulada = Consulta("SELECT e_anular, f_eliminar, observaciones FROM cptcn_altasbajas_solicitud_datos WHERE id_dato_solicitud_altabaja = " & id_dato).Rows(0)
        Assert.Equal(ADMIN, CInt(anulada("e_anular")))
        Assert.False(IsDBNull(anulada("f_eliminar")))
        ' The cancellation is written into the line's observations together with the user's code.
        Assert.Contains("ANULACION por Empleado con cod_empleado: " & ADMIN, CStr(anulada("observaciones")))
        ' The request becomes state 7, shown as "Anulada".
        Assert.Equal(7, Estado(id))
        Assert.Equal("Anulada", alta.tb_estado.Text)
        Assert.Equal({96001}, Lineas(id).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("cod_empleado"))).ToArray)
        ' The notice is picked up through the "Solicitud id " subject branch of Correos and
        ' carries no attachments.
        Dim aviso = Correos(previos, id).Single()
        Assert.Equal("Solicitud " & id & " tramitada", aviso.Asunto)
        Assert.Empty(aviso.Adjuntos)
        Cerrar()
    End Sub

    <Fact>
    Public Sub Urgente_por_la_tarde_salta_la_revision_central_y_no_rompe_al_confirmar()
        Cerrar()
        Dim alta = AbrirAltas()
        Dim previos = YaRecibidos()
        Dim id = SolicitudConDos(alta)
        Respondiendo(Sub() alta.bt_solicitar_vb.PerformClick())
        ' De 15 a 22 h el temporizador habilita Urgente; pulsarlo lo marca
        alta.bt_urgente.Enabled = True
        alta.bt_urgente.PerformClick()
        ' The Tag holds 1 while urgent is set.
        Assert.Equal(1, CInt(alta.bt_urgente.Tag))
        Assert.Equal(Color.PaleGreen, alta.bt_urgente.BackColor)
        alta.tb_codigo_vb.Text = CStr(Autorizacion(id)("codigo_vb"))
        Dim textos = Respondiendo(Sub() alta.bt_codigo_vb.PerformClick())
        Assert.DoesNotContain(textos, Function(t) t.Contains("Excepcion"))
        ' Urgente: correos 2, 4 y 3 y autorizada directamente; el botón queda desmarcado
        Assert.Equal(5, Estado(id))
        ' Four new mails since the snapshot: the VB mail plus the three sent on confirmation, one
        ' of them to the agency.
        Assert.Contains(Correos(previos, id, 4), Function(c) c.Para = "altas@cliente.example")
        ' The urgent flag is reset after use.
        Assert.Equal(0, CInt(alta.bt_urgente.Tag))
        Cerrar()
    End Sub

    <Fact>
    Public Sub Sin_pasar_por_gestor_central_el_VB_la_autoriza_y_al_abrir_se_puede_reactivar()
        Cerrar()
        Dim alta = AbrirAltas()
        ' Id of the latest still-open skip period, or DBNull if none is open.
        Dim abierta = Function() Escalar("SELECT MAX(id_tramitar) FROM cptcn_altasbajas_tramitar_gestor_central WHERE f_fin IS NULL")
        Try
            ' Ticking the box opens a skip period, recorded in the table.
            alta.ck_tramitar_gestor_central.Checked = True
            Dim id_tramitar = abierta()
            Assert.False(IsDBNull(id_tramitar))
            Dim id = SolicitudConDos(alta)
            Respondiendo(Sub() alta.bt_solicitar_vb.PerformClick())
            alta.tb_codigo_vb.Text = CStr(Autorizacion(id)("codigo_vb"))
            Respondiendo(Sub() alta.bt_codigo_vb.PerformClick())
            ' Confirming the VºBº during the skip period jumps straight to state 5.
            Assert.Equal(5, Estado(id))

            ' Al abrir Altas, el gestor central acepta volver a pasar por él
            Cerrar()
            Dim textos As List(Of String) = Nothing
            ' Opening Altas again asks whether to go back through the central manager; the default
            ' answer Yes closes the open period.
            AbrirAltas(DEMO, textos)
            Assert.Contains(textos, Function(t) t.Contains("activar de nuevo el paso por gestor central"))
            Assert.True(IsDBNull(abierta()))
            Assert.Equal(DEMO, CInt(Escalar("SELECT e_fin FROM cptcn_altasbajas_tramitar_gestor_central WHERE id_tramitar = " & id_tramitar)))
        Finally
            ' Closes any period this user left open, so later tests go through the central manager
            ' again.
            Consulta("UPDATE cptcn_altasbajas_tramitar_gestor_central SET f_fin = Now(), e_fin = " & DEMO & " WHERE f_fin IS NULL AND e_inicio = " & DEMO & "; SELECT 1")
            Cerrar()
        End Try
    End Sub

    <Fact>
    Public Sub Documentos_de_una_linea_se_suben_por_SFTP_se_adjuntan_viajan_en_el_correo_y_se_ven()
        Cerrar()
        Dim alta = AbrirAltas()
        ' Finds the attachments group box by name anywhere in the form; Single throws if it is not
        ' found exactly once.
        Dim botones = ControlesDe(Of Button)(alta.Controls.Find("gb_documentos_adjuntos", True).Single())
        ' The document buttons' Tags, sorted.
        Assert.Equal({90, 91, 97}, botones.Select(Function(b) CInt(b.Tag)).OrderBy(Function(x) x).ToArray)
        Dim id = NuevaSolicitud(alta)
        AñadirConCodigo(alta, 96001, "soldador")

        ' Extranjero sin código: NIE con la letra de extranjero
        Dim cifras = (1000000 + New Random().Next(8999999)).ToString
        alta.bt_empleado_sin_codigo.PerformClick()
        alta.ck_extranjero.Checked = True
        alta.tb_letra_ext.Text = "X"
        alta.tb_nif.Text = cifras
        alta.tb_condiciones.Focus()
        ' The NIE is X, the seven digits and the letter from digits Mod 23; PadLeft only matters
        ' if fewer than seven digits were given.
        Dim nie = "X" & cifras.PadLeft(7, "0"c) & "TRWAGMYFPDXBNJZSQVHLCKE"(CInt(cifras) Mod 23)
        Assert.Equal(nie, alta.tb_nif.Text)
        alta.tb_naf.Text = "28" & cifras & "777"
        alta.tb_condiciones.Focus()
        alta.tb_nombre_empleado.Text = "EXTRANJERO ALTAS " & cifras & ", PERSONA"
        alta.dtp_f_nacimiento.Value = New Date(1990, 1, 2)
        DatosAlta(alta, "ayudante", "402", "")
        Respondiendo(Sub() alta.bt_añadir_empleado.PerformClick())
        Dim cod_ext = CInt(Escalar("SELECT cod_empleado FROM empleados WHERE dni_sf = '" & nie & "'"))
        Assert.Equal(2, Lineas(id).Rows.Count)

        ' Sin permiso de trabajo adjunto no se pide el VºBº
        Respondiendo(Sub() alta.bt_solicitar_vb.PerformClick())
        ' A foreign employee without a work permit attached blocks the VºBº request.
        Assert.Contains("Falta permiso de trabajo de algún trabajador extranjero", Log(alta))
        Assert.Equal(1, Estado(id))

        ' Doble clic en su línea, "Subir Documento" del permiso (97) y "Adjuntar Documento"
        Dim carpeta = IO.Path.Combine(IO.Path.GetTempPath(), "altas_docs")
        IO.Directory.CreateDirectory(carpeta)
        Dim pdf = IO.Path.Combine(carpeta, "permiso_" & id & ".pdf")
        ' A minimal PDF ending with the request id, so its content is unique and can be compared
        ' after the round trip.
        Dim contenido = "%PDF-1.4" & vbLf & "1 0 obj<</Type/Catalog/Pages 2 0 R>>endobj 2 0 obj<</Type/Pages/Kids[]/Count 0>>endobj" & vbLf & "trailer<</Root 1 0 R>>" & vbLf & "%%EOF " & id
        IO.File.WriteAllText(pdf, contenido)
        Dim f = Fila(alta.dtg_empleados, "cod_empleado", cod_ext.ToString("000000"))
        Dim id_dato = CInt(f.Cells("id_dato_solicitud_altabaja").Value)
        ' Opens the foreign employee's line before using the document options.
        DobleClic(alta.dtg_empleados, f.Index, 5)
        Dim textos = Opcion(alta, "Subir Documento", "subir_documento", 97, pdf)
        Assert.Contains(textos, Function(t) t.Contains("Documento subido al servidor"))
        Dim subido = Consulta("SELECT id_upload_documento_altabaja, id_upload FROM documentos_altasbajas_uploads WHERE f_eliminar IS NULL AND id_tipo_fichero = 97 AND id_dato_solicitud_altabaja = " & id_dato).Rows(0)
        Dim id_upload = CInt(subido("id_upload"))
        ' The uploaded file is stored on the server under its upload id with a .pdf extension.
        Assert.Equal(contenido, IO.File.ReadAllText("/srv/documentos/documentos_altasbajas/" & id_upload & ".pdf"))
        textos = Opcion(alta, "Adjuntar Documento", "adjuntar_documento", 97)
        Assert.Contains(textos, Function(t) t.Contains("Documento listo para adjuntar"))
        ' Attaching adds one row that links the upload to the request.
        Assert.Equal(1L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_altasbajas_solicitud_documentos_adjuntos WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id & " AND id_upload_documento_altabaja = " & subido("id_upload_documento_altabaja"))))

        ' La rejilla marca el documento adjunto de la línea
        Reabrir(alta, id)
        f = Fila(alta.dtg_empleados, "cod_empleado", cod_ext.ToString("000000"))
        Assert.Equal("adjunto", CStr(f.Cells("Permiso de trabajo").Value))
        ' The permit cell is marked as attached with a coloured background.
        Assert.Equal(Color.PaleGoldenrod, f.Cells("Permiso de trabajo").Style.BackColor)

        ' Ahora sí: el correo 1 lleva el libro y el PDF bajado por SFTP
        Dim previos = YaRecibidos()
        Respondiendo(Sub() alta.bt_solicitar_vb.PerformClick())
        Assert.Equal(2, Estado(id))
        Dim correo = Correos(previos, id).Single()
        ' The workbook plus the permit PDF.
        Assert.Equal(2, correo.Adjuntos.Count)
        Assert.Contains("Permiso de trabajo_EXTRANJERO ALTAS " & cifras & ", PERSONA.pdf", correo.Adjuntos)

        ' "Ver Documento" abre el visor, que lo baja por SFTP
        f = Fila(alta.dtg_empleados, "cod_empleado", cod_ext.ToString("000000"))
        DobleClic(alta.dtg_empleados, f.Index, 5)
        ' Any earlier download is removed so that the content check reads this download.
        Dim descargado = IO.Path.Combine("C:\Gestor_Documental\Descargas\", id_upload & ".pdf")
        If IO.File.Exists(descargado) Then IO.File.Delete(descargado)
        Opcion(alta, "Ver Documento", "ver_documento", 97)
        Assert.NotNull(Ventana(Of Visor)())
        Assert.Equal(contenido, IO.File.ReadAllText(descargado))
        Cerrar()
    End Sub

    <Fact>
    Public Sub Destinatarios_en_copia_se_guardan_se_quitan_y_reciben_el_correo()
        Cerrar()
        Dim alta = AbrirAltas()
        Dim id = SolicitudConDos(alta)
        ' Non-deleted copy addresses of the request in insertion order.
        Dim guardados = Function() Consulta("SELECT cod_email_concopia FROM cptcn_altasbajas_email_concopia WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id & " ORDER BY id_email_concopia").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray
        ' One invalid address, two valid ones and a repeat of the first: only the two distinct
        ' valid ones are stored.
        For Each direccion In {"sin-arroba.example", "uno@empresa.example", "dos@empresa.example", "uno@empresa.example"}
            alta.tb_concopia.Text = direccion
            alta.bt_anadir_concopia.PerformClick()
        Next
        Assert.Contains("no tiene el formato correcto", Log(alta))
        Assert.Contains("El destinatario ya está introducido", Log(alta))
        Assert.Equal({"uno@empresa.example", "dos@empresa.example"}, guardados())

        ' Reabierta, la lista se recarga; doble clic en una etiqueta la quita
        Cerrar()
        alta = AbrirAltas()
        Reabrir(alta, id)
        ' The header label lb_concopia is left out; the rest are the addresses.
        Dim etiquetas = alta.tlp_concopia.Controls.OfType(Of Label).Where(Function(e) e.Name <> "lb_concopia").ToList
        Assert.Equal({"uno@empresa.example", "dos@empresa.example"}, etiquetas.Select(Function(e) e.Text).ToArray)
        ' OnDoubleClick is protected; invoking it on the second label removes that address.
        GetType(Label).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(etiquetas(1), {EventArgs.Empty})
        Assert.Equal({"uno@empresa.example"}, guardados())

        Dim previos = YaRecibidos()
        Respondiendo(Sub() alta.bt_solicitar_vb.PerformClick())
        Dim correo = Correos(previos, id).Single()
        Assert.Contains("uno@empresa.example", correo.Cc)
        ' Only the remaining copy address receives the mail.
        Assert.DoesNotContain("dos@empresa.example", correo.Cc)
        Cerrar()
    End Sub

    <Fact>
    Public Sub La_fecha_de_subrogacion_cambiada_dos_veces_deja_un_solo_bloque()
        Cerrar()
        Dim alta = AbrirAltas()
        Dim id = NuevaSolicitud(alta)
        alta.tb_buscar_empleado.Focus()
        alta.tb_buscar_empleado.Text = "096001"
        alta.bt_seleccionar_empleado.PerformClick()
        DatosAlta(alta, "soldador", "401", "Texto libre")
        alta.ck_subrogado.Checked = True
        alta.dtp_f_subrogacion.Value = New Date(2020, 3, 1)
        ' Changing the date twice must replace the subrogation block in the observations rather
        ' than add a second one.
        alta.dtp_f_subrogacion.Value = New Date(2021, 4, 2)
        Dim esperado = "[Trabajador Subrogado en , con fecha de antiguedad 02/04/2021] Texto libre"
        Assert.Equal(esperado, alta.tb_observaciones.Text)
        Respondiendo(Sub() alta.bt_añadir_empleado.PerformClick())
        Assert.Equal(esperado, Lineas(id).Rows(0)("observaciones"))
        Cerrar()
    End Sub

    <Fact>
    Public Sub NIE_con_prefijo_Y_se_guarda_con_su_letra()
        Cerrar()
        ' Removes any employee left from an earlier run, positions first and then the employee; it
        ' runs again at the end.
        Dim borrar = "DELETE FROM fr_puestos WHERE id_empleado IN (SELECT cod_empleado FROM empleados WHERE dni_x = 'Y' AND dni_num = '7654321'); DELETE FROM empleados WHERE dni_x = 'Y' AND dni_num = '7654321'; SELECT 1"
        Consulta(borrar)
        Dim alta = AbrirAltas()
        NuevaSolicitud(alta)
        alta.bt_empleado_sin_codigo.PerformClick()
        alta.ck_extranjero.Checked = True
        alta.tb_letra_ext.Text = "Y"
        alta.tb_nif.Text = "7654321"
        alta.tb_condiciones.Focus()   ' sale del NIE: calcula la letra y pasa al NAF
        ' Leaving the field completes the NIE with its letter.
        Assert.Equal("Y7654321G", alta.tb_nif.Text)
        alta.tb_naf.Text = "287654321055"
        alta.tb_condiciones.Focus()
        alta.tb_nombre_empleado.Text = "PRUEBA NIE, YOLANDA"
        alta.dtp_f_nacimiento.Value = New Date(1990, 1, 2)
        DatosAlta(alta, "ayudante", "402", "")
        Respondiendo(Sub() alta.bt_añadir_empleado.PerformClick(), DialogResult.Yes)
        ' Found by the prefix and the digits as stored separately.
        Dim nuevo = Consulta("SELECT dni_letra, dni_sf FROM empleados WHERE dni_x = 'Y' AND dni_num = '7654321'").Rows(0)
        Assert.Equal("G", nuevo("dni_letra"))
        Assert.Equal("Y7654321G", nuevo("dni_sf"))
        Consulta(borrar)
        Cerrar()
    End Sub

    <Fact>
    Public Sub Dos_solicitudes_seleccionadas_se_eliminan_las_dos()
        Cerrar()
        Dim alta = AbrirAltas()
        ' Two empty requests, created one after the other.
        Dim ids = {NuevaSolicitud(alta), NuevaSolicitud(alta)}
        alta.bt_actualizar_solicitud.PerformClick()
        ' La de abajo y luego, con Ctrl, la de arriba: la de arriba se trata primero
        alta.dtg_solicitudes.ClearSelection()
        ' ToList fixes the rows before selection changes; selecting in descending index order
        ' selects the upper row last.
        For Each f In alta.dtg_solicitudes.Rows.Cast(Of DataGridViewRow).Where(Function(r) ids.Contains(CInt(r.Cells("id").Value))).OrderByDescending(Function(r) r.Index).ToList
            f.Selected = True
        Next
        Respondiendo(Sub() alta.bt_eliminar_solicitud.PerformClick())
        ' No error message in the log while deleting.
        Assert.DoesNotContain("Error numero", Log(alta))
        ' Neither request remains undeleted.
        Assert.Equal(0L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_altasbajas_solicitud WHERE f_eliminar IS NULL AND id_solicitud_altabaja IN (" & String.Join(",", ids) & ")")))
        Cerrar()
    End Sub

    <Fact>
    Public Sub Nueva_solicitud_empieza_sin_copias_y_el_responsable_va_en_copia_una_vez()
        Cerrar()
        Dim alta = AbrirAltas()
        NuevaSolicitud(alta)
        For Each direccion In {"uno@empresa.example", "dos@empresa.example"}
            alta.tb_concopia.Text = direccion
            alta.bt_anadir_concopia.PerformClick()
        Next
        Dim etiquetas = Function() alta.tlp_concopia.Controls.OfType(Of Label).Count(Function(e) e.Name <> "lb_concopia")
        Assert.Equal(2, etiquetas())
        ' La solicitud siguiente (VºBº pedido y confirmado) no lleva las copias de la anterior
        Dim previos = YaRecibidos()
        ' Creating the next request in the same form must drop the copy addresses of the previous
        ' one.
        Dim id = SolicitudConVB(alta)
        Assert.Equal(0, etiquetas())
        ' Neither the VB mail nor the control mail copies the previous request's address.
        Assert.All(Correos(previos, id, 2), Sub(c) Assert.DoesNotContain("uno@empresa.example", c.Cc))

        ' Autorización pedida, código erróneo con "No" y pedida otra vez: el responsable va una vez
        Respondiendo(Sub() alta.bt_solicitar_autorizacion.PerformClick())
        alta.tb_codigo_autorizacion.Text = If(CStr(Autorizacion(id)("codigo_direccion")) = "1234", "4321", "1234")
        ' Answering No sends the request back to central (state 3) for a new authorization
        ' request.
        Respondiendo(Sub() alta.bt_codigo_autorizacion.PerformClick(), DialogResult.No)
        Assert.Equal(3, Estado(id))
        previos = YaRecibidos()
        Respondiendo(Sub() alta.bt_solicitar_autorizacion.PerformClick())
        ' After the second request, each of the two mails names the responsable exactly once in
        ' Cc.
        Assert.All(Correos(previos, id, 2), Sub(c) Assert.Equal(1, Text.RegularExpressions.Regex.Matches(c.Cc, "responsable\.altas@empresa\.example").Count))
        Cerrar()
    End Sub
End Class
