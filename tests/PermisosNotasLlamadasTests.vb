Imports System.Reflection

''' <summary>Ayudas comunes de las pruebas de Permisos, Block de notas y Consultas de llamadas.</summary>
Friend Module PermisosNotasLlamadas

    ''' <summary>Acceso como el usuario demo por Panel_Inicio; devuelve la ventana principal.</summary>
    Public Function EntrarComoDemo() As SeleccionPersonal
        ' Closing every window first means Ventana(Of SeleccionPersonal) afterwards returns the
        ' main form opened by this login, not one left over from before.
        CerrarVentanas()
        Dim acceso As New Panel_Inicio
        acceso.Show()
        acceso.email.Text = "demo@empresa.example"
        acceso.password.Text = "demo1234"
        ' The login click runs inside Contestando, which captures any messages it raises. The main
        ' form is then looked up among the open windows.
        Contestando(Sub() acceso.btn_autenticar.PerformClick())
        Return Ventana(Of SeleccionPersonal)()
    End Function

    ''' <summary>Cierra la sesión abierta (la principal sella la salida) y el resto de ventanas.</summary>
    Public Sub Salir()
        ' ToList copies the open main forms first, because closing one changes
        ' Application.OpenForms while it would still be enumerated. Each Close runs inside
        ' Contestando so its prompts are handled.
        For Each principal In Application.OpenForms.OfType(Of SeleccionPersonal).ToList
            Contestando(Sub() principal.Close())
        Next
        CerrarVentanas()
    End Sub

    ''' <summary>Abre con el método del menú y devuelve el formulario incrustado en su pestaña.</summary>
    Public Function AbrirDesdeMenu(Of T As Form)(principal As SeleccionPersonal, metodo As String) As T
        ' CallByName calls the menu handler late-bound by name, with a new Button as sender, as a
        ' menu click would. The opened form is embedded in a tab, so the last descendant of type T
        ' is taken, or Nothing if none was opened.
        Contestando(Sub() CallByName(principal, metodo, CallType.Method, New Button, EventArgs.Empty))
        Return ControlesDe(Of T)(principal).LastOrDefault
    End Function

    Public Function Control(Of T As Control)(contenedor As Control, nombre As String) As T
        ' Returns the first descendant of type T with exactly this Name. First throws when nothing
        ' matches, so a renamed control fails the test at once.
        Return ControlesDe(Of T)(contenedor).First(Function(c) c.Name = nombre)
    End Function

End Module

''' <summary>Permisos: el árbol de permisos de un empleado y su efecto en el siguiente acceso.</summary>
Public Class PermisosTests

    ''' <summary>
    ''' The permission code these tests revoke and grant; opening the Block de notas depends on it.
    ''' </summary>
    Private Const PERMISO As String = "BlockNotas"

    ''' <summary>
    ''' Both fields are read when each test instance is built. One is the permission's id; the other
    ''' is the highest existing id_permiso_empleado, 0 on an empty table through IFNULL. Restaurar
    ''' deletes only rows above that second value.
    ''' </summary>
    Private ReadOnly id_permiso As Integer = CInt(Escalar("SELECT id_permiso FROM cptcn_permisos WHERE cod_permiso = '" & PERMISO & "' AND f_eliminar IS NULL"))
    Private ReadOnly ultima_fila As Long = CLng(Escalar("SELECT IFNULL(MAX(id_permiso_empleado), 0) FROM cptcn_permisos_empleado"))

    Private Function FilasVivas(acceso As Integer) As Long
        ' Counts the demo user's live rows (f_eliminar null) for this permission with acceso 1 or
        ' 0. A granted permission is expected to leave exactly one row with acceso 1.
        Return CLng(Escalar("SELECT COUNT(*) FROM cptcn_permisos_empleado WHERE f_eliminar IS NULL AND id_permiso = " & id_permiso & " AND cod_empleado = " & DEMO & " AND acceso = '" & acceso & "'"))
    End Function

    ''' <summary>Abre Permisos desde el menú, elige al usuario demo y devuelve el árbol y el nodo del permiso.</summary>
    Private Function NodoDelPermiso(principal As SeleccionPersonal, ByRef arbol As TreeView) As TreeNode
        ' The combo selects the demo user. Then the form's trees are searched for a node named by
        ' the permission id, with Nodes.Find recursing because of True. The tree that has it is
        ' returned through arbol ByRef, and Nothing is returned if no tree has it.
        Dim permisos = AbrirDesdeMenu(Of Permisos)(principal, "abrir_permisos")
        Control(Of ComboBox)(permisos, "cb_empleados").SelectedValue = DEMO
        For Each tw In ControlesDe(Of TreeView)(permisos)
            Dim nodo = tw.Nodes.Find(id_permiso.ToString, True).FirstOrDefault
            If nodo IsNot Nothing Then
                arbol = tw
                Return nodo
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>Un clic en el nodo tal como lo lanza el TreeView (NodeMouseClick).</summary>
    Private Sub Clic(arbol As TreeView, nodo As TreeNode)
        ' OnNodeMouseClick is protected, so reflection raises NodeMouseClick as a left single
        ' click at (0,0). The tests set Checked before calling this, so the handler sees the new
        ' state.
        GetType(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(arbol, {New TreeNodeMouseClickEventArgs(nodo, MouseButtons.Left, 1, 0, 0)})
    End Sub

    ''' <summary>Deja el permiso del demo como estaba (una fila viva concedida) y quita las filas de la prueba.</summary>
    Private Sub Restaurar()
        ' Logs out first, then deletes only the rows added after ultima_fila. If no live row with
        ' acceso 1 remains, the demo user's remaining live rows are set back to '1'.
        Salir()
        Consulta("DELETE FROM cptcn_permisos_empleado WHERE id_permiso_empleado > " & ultima_fila & " AND id_permiso = " & id_permiso & " AND cod_empleado = " & DEMO)
        If FilasVivas(1) = 0 Then
            Consulta("UPDATE cptcn_permisos_empleado SET acceso = '1' WHERE f_eliminar IS NULL AND id_permiso = " & id_permiso & " AND cod_empleado = " & DEMO)
        End If
    End Sub

    <Fact>
    Public Sub Quitar_y_conceder_un_permiso_se_ve_en_el_siguiente_acceso()
        ' The Finally calls Restaurar even when an assertion fails, so the next test again starts
        ' with the permission granted.
        Try
            Dim arbol As TreeView = Nothing
            Dim nodo = NodoDelPermiso(EntrarComoDemo(), arbol)
            Assert.True(nodo.Checked)

            ' Unchecking and clicking must leave no live row with acceso 1.
            nodo.Checked = False
            Clic(arbol, nodo)
            Assert.Equal(0L, FilasVivas(1))

            ' A new login reloads _permisos_cptcn without the code. The menu handler then answers
            ' "No tiene acceso a BlockNotas" and embeds no blockNotas form.
            Dim principal = EntrarComoDemo()
            Assert.DoesNotContain(PERMISO, principal._permisos_cptcn.Cast(Of String))
            Dim textos = Contestando(Sub() principal.abrir_blockk_notas(New Button, EventArgs.Empty))
            Assert.Contains(textos, Function(t) t.Contains("No tiene acceso a " & PERMISO))
            Assert.Empty(ControlesDe(Of blockNotas)(principal))

            ' In the new session the node starts unchecked. Granting again leaves exactly one live
            ' row with acceso 1 and none with acceso 0.
            nodo = NodoDelPermiso(principal, arbol)
            Assert.False(nodo.Checked)
            nodo.Checked = True
            Clic(arbol, nodo)
            Assert.Equal(1L, FilasVivas(1))
            Assert.Equal(0L, FilasVivas(0))

            principal = EntrarComoDemo()
            Assert.Contains(PERMISO, principal._permisos_cptcn.Cast(Of String))
            Assert.NotNull(AbrirDesdeMenu(Of blockNotas)(principal, "abrir_blockk_notas"))
        Finally
            Restaurar()
        End Try
    End Sub

    <Fact>
    Public Sub Pulsar_el_texto_de_un_permiso_concedido_no_lo_duplica_y_quitarlo_lo_quita()
        Try
            Dim arbol As TreeView = Nothing
            Dim nodo = NodoDelPermiso(EntrarComoDemo(), arbol)
            Assert.True(nodo.Checked)

            ' Clicking a node that is already checked must not add a second live grant row, so the
            ' count stays at 1.
            Clic(arbol, nodo)
            Assert.Equal(1L, FilasVivas(1))

            nodo.Checked = False
            Clic(arbol, nodo)
            Assert.Equal(0L, FilasVivas(1))
            ' After the removal, the list that recuperar_permisos_cptcn returns for DEMO no longer
            ' contains the code, without logging in again.
            Assert.DoesNotContain(PERMISO, New Panel_Inicio().recuperar_permisos_cptcn(DEMO).Cast(Of String))
        Finally
            Restaurar()
        End Try
    End Sub
End Class

''' <summary>Block de notas: notas fechadas de un empleado, su histórico y el CV por GestorDocumental.</summary>
Public Class BlocNotasTests

    Private Const EMPLEADO As Integer = 98000

    Private Function AbrirBlocNotas() As blockNotas
        ' Opens a main form directly as the demo user, skipping the login screen, and then opens
        ' the Block de notas from its menu.
        CerrarVentanas()
        Dim principal As New SeleccionPersonal With {._auth_id = DEMO}
        Contestando(Sub() principal.Show())
        Return AbrirDesdeMenu(Of blockNotas)(principal, "abrir_blockk_notas")
    End Function

    Private Sub ElegirEmpleado(bloc As blockNotas)
        Control(Of TextBox)(bloc, "tb_empleado").Text = bloc.todos_datos.First(Function(d) d.StartsWith("(" & EMPLEADO.ToString("000000") & ")"))
    End Sub

    Private Function Notas() As Long
        ' Counts every note of the employee. A rejected save must leave this number unchanged.
        Return CLng(Escalar("SELECT COUNT(*) FROM cptcn_blocknotas WHERE cod_empleado = " & EMPLEADO))
    End Function

    ''' <summary>Un PDF distinto en cada ejecución (su hash no está aún en uploads).</summary>
    Private Function NuevoPdf() As String
        ' A new GUID in both the name and the body gives the file new content, and so a new hash,
        ' on each run. A hash already present in uploads is rejected as "ya existe".
        Dim ruta = IO.Path.Combine(IO.Path.GetTempPath(), "cv_" & Guid.NewGuid.ToString("N") & ".pdf")
        IO.File.WriteAllText(ruta, "%PDF-1.4" & vbLf & "% CV de prueba " & Guid.NewGuid.ToString & vbLf & "%%EOF" & vbLf)
        Return ruta
    End Function

    <Fact>
    Public Sub Dos_notas_salen_en_el_historico_y_el_CV_se_sube_y_se_ve()
        Dim bloc = AbrirBlocNotas()
        ' Eight hex characters mark the notes of this run, so the queries and the cleanup match
        ' only them.
        Dim marca = Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim pdf As String = Nothing
        Dim id_upload As Integer = -1
        Try
            ElegirEmpleado(bloc)
            Dim fechas = {Today.AddDays(-2), Today}
            For i = 0 To 1
                ' The text has spaces around it. The stored note must be the trimmed text, and the
                ' box must be empty after each save.
                Control(Of TextBox)(bloc, "tb_blocknotas").Text = "  Nota " & (i + 1) & " " & marca & "  "
                Control(Of DateTimePicker)(bloc, "dtp_fecha").Value = fechas(i)
                Control(Of Button)(bloc, "bt_guardar_notas").PerformClick()
                Assert.Equal("", Control(Of TextBox)(bloc, "tb_blocknotas").Text)
            Next

            ' Ordered by id, the rows follow the save order. Row 0 is Nota 1 dated two days back,
            ' row 1 is Nota 2 dated today, and e_crear is the demo user in both.
            Dim filas = Consulta("SELECT nota, f_nota, e_crear FROM cptcn_blocknotas WHERE cod_empleado = " & EMPLEADO & " AND nota LIKE '%" & marca & "' ORDER BY id_blocknotas")
            Assert.Equal(2, filas.Rows.Count)
            For i = 0 To 1
                Assert.Equal("Nota " & (i + 1) & " " & marca, filas.Rows(i)("nota"))
                Assert.Equal(fechas(i), CDate(filas.Rows(i)("f_nota")))
                Assert.Equal(DEMO, CInt(filas.Rows(i)("e_crear")))
            Next

            ' Histórico: las notas del captador para el empleado, la más reciente arriba.
            Dim historico = Control(Of TableLayoutPanel)(bloc, "tlp_historico_notas")
            Dim notas = ControlesDe(Of TextBox)(historico).Where(Function(t) t.Name = "tb_nota").ToList
            ' The history panel places the newest note at row 0, so Nota 2 must be there.
            Assert.Equal("Nota 2 " & marca, notas.First(Function(t) historico.GetRow(t) = 0).Text)
            Assert.Contains(notas, Function(t) t.Text = "Nota 1 " & marca)

            ' CV: lo que hace subir_documento después del diálogo de fichero.
            Control(Of RadioButton)(bloc, "rb_curriculum").Checked = True
            pdf = NuevoPdf()
            Dim gestor As New GestorDocumental(bloc.id_asunto_, bloc._auth_id, bloc.id_cliente_, 8)
            id_upload = gestor.subir_documento_solo_uploads(pdf)
            Assert.True(id_upload > 0)
            ' The uploads row keeps the name without its extension and the type id. The file
            ' itself must be on the SFTP server as documentos_empleados/<id>.pdf.
            Dim subida = Consulta("SELECT nombre_fichero, extension, id_tipo_fichero, hash FROM uploads WHERE id_upload = " & id_upload).Rows(0)
            Assert.Equal(IO.Path.GetFileNameWithoutExtension(pdf), subida("nombre_fichero"))
            Assert.Equal(8, CInt(subida("id_tipo_fichero")))
            Using sftp As New Renci.SshNet.SftpClient("127.0.0.1", 222, "usuario_sftp", "<SFTP_PASSWORD>")
                sftp.Connect()
                Assert.True(sftp.Exists("documentos_empleados/" & id_upload & ".pdf"))
                sftp.Disconnect()
            End Using
            ' Uploading the same file again returns -1 and reports that it already exists, because
            ' its hash is already registered.
            Dim textos = Contestando(Sub() Assert.Equal(-1, gestor.subir_documento_solo_uploads(pdf)))
            Assert.Contains(textos, Function(t) t.Contains("ya existe"))

            ' Links the upload to the employee as a personal CV. bt_ver must then open a Visor
            ' bound to that upload id and the documentos_empleados directory.
            Consulta("INSERT INTO empleados_uploads_cv (id_empleado, id_upload, tipo_cv, id_empleado_creacion, fh_creacion) VALUES (" & EMPLEADO & ", " & id_upload & ", 'personal', " & DEMO & ", NOW())")
            Contestando(Sub() Control(Of Button)(bloc, "bt_ver").PerformClick())
            Dim visor = Ventana(Of Visor)()
            Assert.NotNull(visor)
            Assert.Equal(id_upload, visor._id_upload)
            Assert.Equal("documentos_empleados", visor._directory_tipo)
        Finally
            ' Cleanup runs even after a failure. It closes the windows, deletes the temporary PDF,
            ' deletes the remote file when an upload happened, and removes the note, CV-link and
            ' upload rows in a single multi-statement Consulta.
            CerrarVentanas()
            If pdf IsNot Nothing Then IO.File.Delete(pdf)
            If id_upload > 0 Then
                Using sftp As New Renci.SshNet.SftpClient("127.0.0.1", 222, "usuario_sftp", "<SFTP_PASSWORD>")
                    sftp.Connect()
                    If sftp.Exists("documentos_empleados/" & id_upload & ".pdf") Then sftp.DeleteFile("documentos_empleados/" & id_upload & ".pdf")
                    sftp.Disconnect()
                End Using
            End If
            Consulta("DELETE FROM cptcn_blocknotas WHERE cod_empleado = " & EMPLEADO & " AND nota LIKE '% " & marca & "';
DELETE FROM empleados_uploads_cv WHERE id_empleado = " & EMPLEADO & " AND id_upload = " & id_upload & ";
DELETE FROM uploads WHERE id_upload = " & id_upload & " AND id_tipo_fichero = 8")
        End Try
    End Sub

    <Fact>
    Public Sub Nota_vacia_no_se_guarda_y_sin_empleado_o_sin_tipo_el_documento_se_rechaza()
        Dim bloc = AbrirBlocNotas()
        Try
            ElegirEmpleado(bloc)
            Dim antes = Notas()
            ' A note made only of spaces and a line break must not create a row.
            Control(Of TextBox)(bloc, "tb_blocknotas").Text = "   " & vbCrLf & "  "
            Control(Of Button)(bloc, "bt_guardar_notas").PerformClick()
            Assert.Equal(antes, Notas())

            ' Con empleado y sin tipo de documento marcado; con el tipo Pd, que pide firma digital.
            Dim textos = Contestando(Sub() Control(Of Button)(bloc, "bt_subir_documento").PerformClick())
            Assert.Contains(textos, Function(t) t.Contains("Documento no identificado"))
            Control(Of RadioButton)(bloc, "rb_proteccion_datos").Checked = True
            textos = Contestando(Sub() Control(Of Button)(bloc, "bt_subir_documento").PerformClick())
            Assert.Contains(textos, Function(t) t.Contains("firma digital"))

            ' Sin empleado: los dos botones de documento y guardar nota avisan y no siguen.
            Control(Of TextBox)(bloc, "tb_empleado").Text = ""
            Control(Of TextBox)(bloc, "tb_blocknotas").Text = "Nota sin empleado"
            ' With the employee box emptied, each of the three buttons must warn "Empleado no
            ' identificado", and the note typed above must not be saved.
            For Each boton In {"bt_ver", "bt_subir_documento", "bt_guardar_notas"}
                textos = Contestando(Sub() Control(Of Button)(bloc, boton).PerformClick())
                Assert.Contains(textos, Function(t) t.Contains("Empleado no identificado"))
            Next
            Assert.Equal(antes, Notas())
        Finally
            CerrarVentanas()
        End Try
    End Sub

    ''' <summary>
    ''' Con el arranque del programa (My.Application) un error en un manejador, aquí el clic de ratón
    ''' en un botón que falla, sale en un mensaje y la ventana principal sigue abierta.
    ''' </summary>
    <Fact>
    Public Sub Un_error_en_un_manejador_muestra_el_error_y_el_programa_sigue()
        Dim app As New Global.SeleccionPersonal.My.MyApplication
        ' The event is looked up so the Finally can detach MyApplication_UnhandledException from
        ' it again.
        Dim evento = app.GetType().GetEvent("UnhandledException")
        Dim bloc = AbrirBlocNotas()
        Try
            ' The added button's Click throws a FormatException by parsing an empty string.
            Dim boton As New Button With {.Name = "bt_falla"}
            AddHandler boton.Click, Sub() Integer.Parse("")
            bloc.Controls.Add(boton)
            ' El clic como lo entrega el bucle de mensajes de Mono (NativeWindow.WndProc)
            Dim wndproc = GetType(NativeWindow).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Static)
            Dim tipo = wndproc.GetParameters()(1).ParameterType
            Dim textos = Contestando(Sub()
                                         wndproc.Invoke(Nothing, {boton.Handle, [Enum].ToObject(tipo, &H201), New IntPtr(1), New IntPtr(5 << 16 Or 5)})
                                         wndproc.Invoke(Nothing, {boton.Handle, [Enum].ToObject(tipo, &H202), IntPtr.Zero, New IntPtr(5 << 16 Or 5)})
                                     End Sub)
            ' The expected text is the message of the same failing parse, so the check does not
            ' depend on the message language.
            Assert.Contains(textos, Function(t) t.Contains(Assert.Throws(Of FormatException)(Function() Integer.Parse("")).Message))
            ' The main window and the bloc still exist, so the error was shown without closing the
            ' program.
            Assert.NotNull(Ventana(Of SeleccionPersonal)())
            Assert.False(bloc.IsDisposed)
        Finally
            evento.RemoveEventHandler(app, [Delegate].CreateDelegate(evento.EventHandlerType, app, "MyApplication_UnhandledException"))
            CerrarVentanas()
        End Try
    End Sub
End Class

''' <summary>Consultas de llamadas: la tabla con sus filtros y los correos "volver a llamar".</summary>
Public Class LlamadasTests

    ''' <summary>
    ''' Employee and fixed conversation ids for this class. BorrarLlamadas removes exactly these
    ''' three ids before and after each test.
    ''' </summary>
    Private Const EMPLEADO As Integer = 98000
    ' Llamadas creadas por las pruebas: una con "volver a llamar" hoy y otra con disponibilidad.
    Private Const VOLVER As Integer = 98900
    Private Const DISPONIBLE As Integer = 98901
    Private Const SEMANA As Integer = 98902
    Private Const BUZON As String = "/var/mail/buzon/new"

    Private Sub CrearLlamada(id As Integer, caracteristica As Integer, valor As String, detalle As String)
        ' Inserts one conversation for EMPLEADO plus two characteristic rows: characteristic 8
        ' with the detail text, and the given characteristic with its value. The tests pass 14
        ' with a date for the volver a llamar calls and 10 for the disponible one.
        Consulta("INSERT INTO cptcn_conversacion (id_conversacion, cod_empleado, id_proceso_seleccion, id_asunto, e_crear, f_crear) VALUES (" & id & ", " & EMPLEADO & ", 1, 1, " & DEMO & ", NOW());
INSERT INTO cptcn_datos_caracteristicas_conversacion (id_conversacion, id_caracteristica, id_valor, valor, e_crear, f_crear) VALUES
(" & id & ", 8, 8, '" & detalle & "', " & DEMO & ", NOW()), (" & id & ", " & caracteristica & ", " & caracteristica & ", '" & valor & "', " & DEMO & ", NOW())")
    End Sub

    Private Sub BorrarLlamadas()
        ' Characteristic rows are deleted before the conversations they belong to.
        Consulta("DELETE FROM cptcn_datos_caracteristicas_conversacion WHERE id_conversacion IN (" & VOLVER & ", " & DISPONIBLE & ", " & SEMANA & ");
DELETE FROM cptcn_conversacion WHERE id_conversacion IN (" & VOLVER & ", " & DISPONIBLE & ", " & SEMANA & ")")
    End Sub

    Private Function AbrirLlamadas() As Consultas_llamadas
        CerrarVentanas()
        Dim principal As New SeleccionPersonal With {._auth_id = DEMO}
        Contestando(Sub() principal.Show())
        Return AbrirDesdeMenu(Of Consultas_llamadas)(principal, "abrir_consulta_llamadas")
    End Function

    ''' <summary>Las llamadas de la tabla que se ve ahora (todas sus páginas).</summary>
    Private Function LlamadasEnTabla(llamadas As Consultas_llamadas) As List(Of Integer)
        ' Takes the last dgv_paginado and reads dt_original, so rows on every page count, not just
        ' the visible page. Rows with a null id are skipped.
        Dim tabla = ControlesDe(Of dgv_paginado)(llamadas).Last
        Return tabla.dt_original.Rows.Cast(Of DataRow).Where(Function(r) Not IsDBNull(r("id_conversacion"))).Select(Function(r) CInt(r("id_conversacion"))).ToList
    End Function

    ' Con Mono un clic de ratón en un botón lanza Click con EventArgs vacíos, como PerformClick.
    <Fact>
    Public Sub La_tabla_filtra_por_volver_a_llamar_y_disponible_y_se_resetea()
        ' Clears leftovers from an earlier run so the fixed ids can be inserted again.
        BorrarLlamadas()
        Dim hoy = Today.ToString("dd-MM-yyyy")
        CrearLlamada(VOLVER, 14, hoy, "Prueba volver a llamar")
        CrearLlamada(DISPONIBLE, 10, hoy, "Prueba disponible")
        Try
            Dim llamadas = AbrirLlamadas()
            Dim ids = LlamadasEnTabla(llamadas)
            Assert.Contains(VOLVER, ids)
            Assert.Contains(DISPONIBLE, ids)

            ' The volver a llamar filter keeps VOLVER, drops DISPONIBLE and turns its button
            ' PaleGreen. Disponible does the reverse, and reset brings both back.
            Contestando(Sub() Control(Of Button)(llamadas, "bt_volver_a_llamar").PerformClick())
            ids = LlamadasEnTabla(llamadas)
            Assert.Contains(VOLVER, ids)
            Assert.DoesNotContain(DISPONIBLE, ids)
            Assert.Equal(Color.PaleGreen, Control(Of Button)(llamadas, "bt_volver_a_llamar").BackColor)

            Contestando(Sub() Control(Of Button)(llamadas, "bt_disponible").PerformClick())
            ids = LlamadasEnTabla(llamadas)
            Assert.Contains(DISPONIBLE, ids)
            Assert.DoesNotContain(VOLVER, ids)

            Contestando(Sub() Control(Of Button)(llamadas, "bt_resetear_tabla").PerformClick())
            ids = LlamadasEnTabla(llamadas)
            Assert.Contains(VOLVER, ids)
            Assert.Contains(DISPONIBLE, ids)
        Finally
            CerrarVentanas()
            BorrarLlamadas()
        End Try
    End Sub

    <Fact>
    Public Sub Asunto_Proceso_y_Cliente_cambian_de_color_con_un_clic_o_con_el_teclado()
        Dim llamadas = AbrirLlamadas()
        Try
            For Each nombre In {"bt_asunto", "bt_proceso", "bt_cliente"}
                Dim boton = Control(Of Button)(llamadas, nombre)
                ' A Pulsar click turns the button PaleGreen and a second one restores
                ' SystemColors.Control. PerformClick must toggle it back to PaleGreen the same
                ' way.
                ProcesosTests.Pulsar(boton)
                Assert.Equal(Color.PaleGreen, boton.BackColor)
                ProcesosTests.Pulsar(boton)
                Assert.Equal(SystemColors.Control, boton.BackColor)
                ' Espacio o Intro: Click con un EventArgs simple
                boton.PerformClick()
                Assert.Equal(Color.PaleGreen, boton.BackColor)
            Next
        Finally
            CerrarVentanas()
        End Try
    End Sub

    ''' <summary>
    ''' Los correos "volver a llamar" que llegan al buzón Maildir del SMTP local después de desde con la
    ''' marca en su cuerpo (quoted-printable, sin los saltos suaves), uno por Message-Id.
    ''' </summary>
    Private Function Correos(desde As DateTime, marca As String) As List(Of String)
        ' Tries up to 40 times, 250 ms apart, about ten seconds in all, because the mail may reach
        ' the Maildir after the click returns. Returns an empty list if nothing arrives.
        Dim hallados As New List(Of String)
        For intento = 1 To 40
            ' Reads only files written since desde. Quoted-printable soft breaks ("=" at the end
            ' of a line) are removed so the mark is not split. A match needs the subject and the
            ' mark, and grouping by the Message-Id header line keeps one copy per message.
            hallados = IO.Directory.GetFiles(BUZON).Where(Function(f) IO.File.GetLastWriteTimeUtc(f) >= desde) _
                .Select(Function(f) IO.File.ReadAllText(f).Replace("=" & vbCrLf, "").Replace("=" & vbLf, "")) _
                .Where(Function(t) t.Contains("Subject: Recordatorio: Volver a llamar") AndAlso t.Contains(marca)) _
                .GroupBy(Function(t) Text.RegularExpressions.Regex.Match(t, "(?im)^Message-Id:.*$").Value).Select(Function(g) g.First).ToList
            If hallados.Count > 0 Then Exit For
            Threading.Thread.Sleep(250)
        Next
        Return hallados
    End Function

    <Fact>
    Public Sub Los_correos_volver_a_llamar_del_dia_y_de_la_semana_llegan_al_buzon()
        BorrarLlamadas()
        ' Ten hex characters unique to this run. They are placed in both detail texts so only this
        ' run's mails match.
        Dim marca = Guid.NewGuid.ToString("N").Substring(0, 10)
        CrearLlamada(VOLVER, 14, Today.ToString("dd-MM-yyyy"), "Llamar hoy " & marca)
        ' SEMANA is dated three days ahead, which keeps it out of the daily mail and inside the
        ' weekly one.
        CrearLlamada(SEMANA, 14, Today.AddDays(3).ToString("dd-MM-yyyy"), "Llamar en tres dias " & marca)
        Try
            Dim llamadas = AbrirLlamadas()
            ' Un filtro antes del correo: los botones de correo guardan sus días.
            Contestando(Sub() Control(Of Button)(llamadas, "bt_disponible").PerformClick())

            ' One second earlier allows for the resolution of file write times. Both searches use
            ' the same desde, so the weekly one matches on the three-day text.
            Dim desde = DateTime.UtcNow.AddSeconds(-1)
            Dim textos = Contestando(Sub() Control(Of Button)(llamadas, "bt_mail_volver_a_llamar_1").PerformClick())
            ' An empty textos means sending raised no message box.
            Assert.Empty(textos)
            Dim dia = Correos(desde, marca)
            Assert.Single(dia)
            Assert.Contains("Llamar hoy " & marca, dia(0))
            Assert.DoesNotContain("Llamar en tres dias " & marca, dia(0))
            ' The daily mail must carry a Cc to supervision.
            Assert.Contains("Cc: supervision", dia(0))

            textos = Contestando(Sub() Control(Of Button)(llamadas, "bt_mail_volver_a_llamar_7").PerformClick())
            Assert.Empty(textos)
            ' Only the weekly mail holds the three-day text, so Single picks it. It must also list
            ' today's call.
            Dim semana = Correos(desde, "Llamar en tres dias " & marca)
            Assert.Single(semana)
            Assert.Contains("Llamar hoy " & marca, semana(0))
        Finally
            CerrarVentanas()
            BorrarLlamadas()
        End Try
    End Sub
End Class
