Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Documentos y correo: subida por SFTP (Clase_VisorPDF, Enviar_email, GestorDocumental), vista en el
''' Visor (PDF por xdg-open) y envío de la solicitud por SMTP hasta el buzón /var/mail/buzon.
''' Usa la solicitud 91001 con su empleado 91001 (db/seed_docs.sql).
''' </summary>
Public Class DocumentosTests

    ''' <summary>
    ''' The request id and the employee id have the same value. Cleanup, the data grid query and
    ''' every assertion filter on them, so both must exist in the seeded data.
    ''' </summary>
    Private Const SOLICITUD As Integer = 91001
    Private Const EMPLEADO As Integer = 91001
    ''' <summary>
    ''' This one file type goes in the DNI button's Tag and in the Tag of every context menu item.
    ''' The uploads row and the link row are both asserted to carry this same type.
    ''' </summary>
    Private Const TIPO_DNI As Integer = 90
    ''' <summary>
    ''' Uploaded files are expected under this root as
    ''' "&lt;subfolder&gt;/&lt;id_upload&gt;.&lt;extension&gt;". The subfolder is
    ''' documentos_altasbajas or documentos_empleados, depending on the caller.
    ''' </summary>
    Private Const SERVIDOR As String = "/srv/documentos/"
    Private Const BUZON As String = "/var/mail/buzon/new"

    ''' <summary>Un PDF pequeño y único (su MD5 no está en uploads) en una carpeta nueva.</summary>
    Private Function NuevoPdf(nombre As String, ByRef marca As String) As String
        ' The marker is the first 12 hex characters of a new GUID. It is printed into the page
        ' text, so each generated PDF has different bytes and a different MD5. It also names the
        ' temp folder, and callers reuse it for the spreadsheet name and the subject.
        marca = Guid.NewGuid().ToString("N").Substring(0, 12)
        ' A new folder per call lets tests reuse a plain name such as "dni.pdf" without clashing
        ' with files from earlier runs.
        Dim carpeta = Path.Combine(Path.GetTempPath(), "docs_pruebas_" & marca)
        Directory.CreateDirectory(carpeta)
        Dim flujo = "BT /F1 24 Tf 72 760 Td (Documento " & marca & ") Tj ET"
        ' There are five objects in order: catalog, page tree, page, content stream and font.
        ' Object n sits at index n-1, so each "n 0 R" reference depends on this order. The stream
        ' /Length uses flujo.Length, which equals its byte count only because the text is ASCII.
        Dim objetos = {"<< /Type /Catalog /Pages 2 0 R >>", "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
            "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Contents 4 0 R /Resources << /Font << /F1 5 0 R >> >> >>",
            "<< /Length " & flujo.Length & " >>" & vbLf & "stream" & vbLf & flujo & vbLf & "endstream",
            "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>"}
        Dim pdf As New StringBuilder("%PDF-1.4" & vbLf)
        Dim posiciones As New List(Of Integer)
        For i = 0 To objetos.Length - 1
            ' Each object's offset is recorded before the object is appended. StringBuilder
            ' lengths are valid byte offsets only because the file is written as ASCII, one byte
            ' per character.
            posiciones.Add(pdf.Length)
            pdf.Append(i + 1 & " 0 obj" & vbLf & objetos(i) & vbLf & "endobj" & vbLf)
        Next
        Dim xref = pdf.Length
        ' The cross-reference section starts at object 0 with objetos.Length + 1 = 6 entries.
        ' Entry 0 is the fixed free-list head, and the five offsets follow.
        pdf.Append("xref" & vbLf & "0 " & objetos.Length + 1 & vbLf & "0000000000 65535 f " & vbLf)
        For Each p In posiciones
            ' Each offset is padded to ten digits, so an object at offset 9 becomes "0000000009
            ' 00000 n ". With the trailing space and LF, every entry keeps a fixed width.
            pdf.Append(p.ToString("0000000000") & " 00000 n " & vbLf)
        Next
        ' /Size is 6, matching the xref count. startxref points back to the offset captured just
        ' before the table was written.
        pdf.Append("trailer" & vbLf & "<< /Size " & objetos.Length + 1 & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
        Dim ruta = Path.Combine(carpeta, nombre)
        File.WriteAllText(ruta, pdf.ToString(), Encoding.ASCII)
        Return ruta
    End Function


    ''' <summary>
    ''' La pantalla de la solicitud tal como la leen los métodos de Enviar_email: empleado, NIF,
    ''' código de la solicitud (su Tag), la rejilla de empleados y el grupo de botones de documentos
    ''' (Tag = tipo de fichero); y el menú contextual de un botón con sus opciones.
    ''' </summary>
    Private Function PantallaSolicitud(ByRef menu As ContextMenuStrip) As Form
        Dim frm As New Form With {.Width = 600, .Height = 400}
        frm.Controls.Add(New TextBox With {.Name = "tb_codigo_empleado", .Text = EMPLEADO.ToString})
        frm.Controls.Add(New TextBox With {.Name = "tb_nif", .Text = "91001001T"})
        ' The request code goes in both Text and Tag.
        frm.Controls.Add(New TextBox With {.Name = "tb_codigo", .Text = SOLICITUD.ToString, .Tag = SOLICITUD.ToString})
        Dim dtg As New DataGridView With {.Name = "dtg_empleados", .Top = 60, .Height = 100}
        ' The grid is filled from the database with the request's data rows, so it holds whatever
        ' rows are seeded for this request.
        dtg.DataSource = Consulta("SELECT id_dato_solicitud_altabaja, cod_empleado, nif FROM cptcn_altasbajas_solicitud_datos WHERE id_solicitud_altabaja = " & SOLICITUD)
        frm.Controls.Add(dtg)
        Dim gb As New GroupBox With {.Name = "gb_documentos_adjuntos", .Top = 200, .Height = 80}
        Dim tlp As New TableLayoutPanel With {.Name = "tlp_gb_documentos_adjuntos", .Dock = DockStyle.Fill}
        tlp.Controls.Add(New Button With {.Name = "bt_dni", .Text = "DNI", .Tag = TIPO_DNI})
        gb.Controls.Add(tlp)
        frm.Controls.Add(gb)
        ' The form is shown and messages are pumped so its controls are created and laid out
        ' before the methods under test read them.
        frm.Show()
        Application.DoEvents()
        menu = New ContextMenuStrip
        ' All three items carry the DNI type in their Tag, and the tests pick them by text through
        ' Opcion.
        For Each texto In {"Subir Documento", "Adjuntar Documento", "Ver Documento"}
            menu.Items.Add(New ToolStripMenuItem(texto) With {.Tag = TIPO_DNI})
        Next
        ' The menu is opened over the form, as after a right click, before its items are handed to
        ' the methods under test.
        menu.Show(frm, New Point(10, 10))
        Application.DoEvents()
        Return frm
    End Function

    Private Function Opcion(menu As ContextMenuStrip, texto As String) As ToolStripMenuItem
        ' First throws InvalidOperationException if no item has exactly this text.
        Return menu.Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = texto)
    End Function

    ''' <summary>Procesos (de /proc) cuya línea de órdenes contiene el texto.</summary>
    Private Function ProcesosCon(texto As String) As List(Of Integer)
        Dim lista As New List(Of Integer)
        ' Each numeric folder in /proc is a running process. TryParse skips the other entries.
        For Each carpeta In Directory.GetDirectories("/proc")
            Dim pid As Integer
            If Not Integer.TryParse(Path.GetFileName(carpeta), pid) Then Continue For
            Try
                ' cmdline separates arguments with NUL characters, so they become spaces for the
                ' substring search. A process that exits between the listing and this read throws,
                ' and the empty Catch skips it.
                Dim linea = File.ReadAllText(Path.Combine(carpeta, "cmdline")).Replace(ChrW(0), " ")
                ' Command lines that mention "xunit" are left out, so the test runner's own
                ' processes never count as matches.
                If linea.Contains(texto) AndAlso Not linea.Contains("xunit") Then lista.Add(pid)
            Catch
            End Try
        Next
        Return lista
    End Function

    ''' <summary>Deja la solicitud 91001 sin documentos: quita las filas que crearon pruebas anteriores.</summary>
    Private Sub SolicitudSinDocumentos()
        ' Only the link rows are deleted here. Rows in uploads stay, which is why each test needs
        ' PDF content with a fresh MD5.
        Consulta("DELETE FROM cptcn_altasbajas_solicitud_documentos_adjuntos WHERE id_solicitud_altabaja = " & SOLICITUD)
        Consulta("DELETE FROM documentos_altasbajas_uploads WHERE cod_empleado = " & EMPLEADO & " OR id_dato_solicitud_altabaja = " & SOLICITUD)
    End Sub

    <Fact>
    Public Sub Subir_un_pdf_a_la_solicitud_y_verlo_en_el_visor()
        CerrarVentanas()
        SolicitudSinDocumentos()
        Dim marca As String = ""
        Dim ruta = NuevoPdf("dni escaneado v1.2.pdf", marca)
        Dim clase_pdf As New Clase_VisorPDF(1, "1", 1)
        ' The content is new, so no upload with its MD5 may exist before the upload.
        Assert.False(clase_pdf.existe_upload(ruta))

        Dim menu As ContextMenuStrip = Nothing
        Dim frm = PantallaSolicitud(menu)
        Dim enviar As New Enviar_email(1, "1", 1, New ArrayList)
        Dim subido As Boolean
        ' The upload goes through EligiendoFichero with the new PDF's path. The returned texts are
        ' checked below and joined into the failure message.
        Dim textos = EligiendoFichero(Sub() subido = enviar.subir_documento(frm, Opcion(menu, "Subir Documento")), ruta)
        Assert.True(subido, String.Join(" | ", textos))
        Assert.Contains(textos, Function(t) t.Contains("Documento subido al servidor"))

        ' La fila de uploads, la del documento de la solicitud y el fichero "<id_upload>.pdf" en el servidor
        Dim fila = Consulta("SELECT id_upload, nombre_fichero, extension, tam_bytes, hash, id_tipo_fichero FROM uploads WHERE hash = '" & clase_pdf.CreateMD5Sum(ruta) & "'")
        Assert.Equal(1, fila.Rows.Count)
        Dim id_upload = CInt(fila.Rows(0)("id_upload"))
        ' Only the last dot splits the name: "dni escaneado v1.2.pdf" gives the name "dni
        ' escaneado v1.2" and the extension "pdf".
        Assert.Equal("dni escaneado v1.2", fila.Rows(0)("nombre_fichero"))
        Assert.Equal("pdf", fila.Rows(0)("extension"))
        Assert.Equal(New FileInfo(ruta).Length, CLng(fila.Rows(0)("tam_bytes")))
        Assert.Equal(TIPO_DNI, CInt(fila.Rows(0)("id_tipo_fichero")))
        ' Exactly one active link row (f_eliminar null) must tie the upload to the request, the
        ' employee and the DNI type.
        Assert.Equal(1L, CLng(Escalar("SELECT COUNT(*) FROM documentos_altasbajas_uploads WHERE f_eliminar IS NULL AND id_upload = " & id_upload &
                                      " AND id_dato_solicitud_altabaja = " & SOLICITUD & " AND cod_empleado = " & EMPLEADO & " AND id_tipo_fichero = " & TIPO_DNI)))
        ' The server copy, named by the upload id, must be byte-identical to the local file.
        Assert.Equal(File.ReadAllBytes(ruta), File.ReadAllBytes(SERVIDOR & "documentos_altasbajas/" & id_upload & ".pdf"))
        Assert.True(clase_pdf.existe_upload(ruta))

        ' Subido y aún no adjunto: el botón del DNI se pinta de "subido"
        Assert.True(enviar.color_documentos_adjuntos(frm))
        ' PaleTurquoise marks a document that is uploaded but not yet attached. The mail test
        ' expects PaleGoldenrod after attaching.
        Assert.Equal(Color.PaleTurquoise, ControlesDe(Of Button)(frm).First(Function(b) b.Name = "bt_dni").BackColor)

        ' Ver: el Visor lo descarga a su carpeta y lo abre con el visor de PDF del escritorio (xdg-open)
        Dim descargado = Path.GetFullPath(Path.Combine("C:\Gestor_Documental\Descargas\", id_upload & ".pdf"))
        ' A file left by an earlier run is removed, so the byte comparison below checks a fresh
        ' download.
        If File.Exists(descargado) Then File.Delete(descargado)
        enviar.ver_documento(frm, Opcion(menu, "Ver Documento"))
        Assert.NotNull(Ventana(Of Visor))
        Assert.Equal(File.ReadAllBytes(ruta), File.ReadAllBytes(descargado))
        Dim visores As New List(Of Integer)
        ' The loop polls up to 50 times at 100 ms, about five seconds, because the viewer process
        ' starts on its own.
        For intento = 1 To 50
            ' A process counts as a viewer only if its command line contains both "mupdf" and this
            ' upload's file name. That is the intersection of two /proc scans.
            visores = ProcesosCon("mupdf").Where(Function(p) ProcesosCon(id_upload & ".pdf").Contains(p)).ToList
            If visores.Count > 0 Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.NotEmpty(visores)
        For Each pid In visores
            ' The viewers are killed so no desktop window outlives the test.
            Process.GetProcessById(pid).Kill()
        Next

        ' Un fichero sin punto en el nombre también se sube, con la extensión vacía
        Dim sin_punto = NuevoPdf("dni escaneado", marca)
        textos = EligiendoFichero(Sub() subido = enviar.subir_documento(frm, Opcion(menu, "Subir Documento")), sin_punto)
        Assert.True(subido, String.Join(" | ", textos))
        ' With no dot, the whole name is stored as nombre_fichero and the extension is stored as
        ' an empty string.
        Assert.Equal("", CStr(Escalar("SELECT extension FROM uploads WHERE nombre_fichero = 'dni escaneado' AND hash = '" & clase_pdf.CreateMD5Sum(sin_punto) & "'")))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub El_mismo_fichero_subido_otra_vez_se_reconoce_y_no_se_sube()
        CerrarVentanas()
        Dim marca As String = ""
        Dim ruta = NuevoPdf("cv.pdf", marca)
        Dim gestor As New GestorDocumental("1", "1", "1", 8)
        Dim id_upload As Integer
        ' A first upload shows no messages and returns the new, positive upload id.
        Dim textos = Contestando(Sub() id_upload = gestor.subir_documento_solo_uploads(ruta))
        Assert.Empty(textos)
        Assert.True(id_upload > 0)
        Assert.Equal(File.ReadAllBytes(ruta), File.ReadAllBytes(SERVIDOR & "documentos_empleados/" & id_upload & ".pdf"))

        ' El mismo contenido con otro nombre es el mismo documento (se compara el MD5)
        Dim copia = Path.Combine(Path.GetDirectoryName(ruta), "otro nombre.pdf")
        ' The copy has identical bytes under a different name, so its MD5 matches the first
        ' upload.
        File.Copy(ruta, copia)
        Dim segundo As Integer
        textos = Contestando(Sub() segundo = gestor.subir_documento_solo_uploads(copia))
        ' -1 is the result for content already uploaded, together with a message containing "ya
        ' existe".
        Assert.Equal(-1, segundo)
        Assert.Contains(textos, Function(t) t.Contains("ya existe"))
        ' The duplicate added no row: only one uploads row has that hash.
        Assert.Equal(1L, CLng(Escalar("SELECT COUNT(*) FROM uploads WHERE hash = '" & New Clase_VisorPDF(1, "1", 1).CreateMD5Sum(ruta) & "'")))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Un_documento_de_texto_subido_se_ve_en_el_visor_por_Word()
        CerrarVentanas()
        ' The full 32-character GUID makes the note text unique, so the assertion can only match
        ' this upload's content.
        Dim marca = Guid.NewGuid().ToString("N")
        Dim ruta = Path.Combine(Path.GetTempPath(), "nota_" & marca & ".txt")
        File.WriteAllText(ruta, "Nota de prueba " & marca)
        Dim id_upload As Integer
        Contestando(Sub() id_upload = New GestorDocumental("1", "1", "1", 8).subir_documento_solo_uploads(ruta))
        Assert.True(id_upload > 0)

        ' The Visor is pointed at the upload id and its subfolder before it is shown.
        Dim visor As New Visor With {._id_upload = id_upload, ._directory_tipo = "documentos_empleados"}
        Contestando(Sub() visor.Show())
        ' Single fails unless the form holds exactly one RichTextBox, and that box must contain
        ' the note's text.
        Dim texto = ControlesDe(Of RichTextBox)(visor).Single().Text
        Assert.Contains("Nota de prueba " & marca, texto)
        CerrarVentanas()
    End Sub

    ''' <summary>Partes MIME de un mensaje: (cabeceras, contenido decodificado).</summary>
    Private Function PartesMime(mensaje As String) As List(Of Tuple(Of String, Byte()))
        Dim lista As New List(Of Tuple(Of String, Byte()))
        ' The boundary is taken from the first "boundary=" parameter, quoted or not. It stops at a
        ' quote, a semicolon or a line end.
        Dim limite = Regex.Match(mensaje, "boundary=""?([^"";\r\n]+)").Groups(1).Value
        ' Splitting on "--boundary" yields the preamble first, which Skip(1) drops. The piece
        ' after the closing "--" has no blank line, so the corte check skips it.
        For Each trozo In mensaje.Split({"--" & limite}, StringSplitOptions.None).Skip(1)
            ' Headers end at the first blank line. The caller has already turned CRLF into LF, so
            ' only LF LF is searched, and the 2 below skips both LFs.
            Dim corte = trozo.IndexOf(vbLf & vbLf)
            If corte < 0 Then Continue For
            Dim cabeceras = trozo.Substring(0, corte)
            Dim cuerpo = trozo.Substring(corte + 2)
            ' Base64 parts are decoded after their line breaks are removed. Any other part is
            ' returned as the UTF-8 bytes of its raw text, without decoding.
            Dim datos = If(cabeceras.ToLower.Contains("base64"), Convert.FromBase64String(cuerpo.Trim().Replace(vbLf, "")), Encoding.UTF8.GetBytes(cuerpo))
            lista.Add(Tuple.Create(cabeceras, datos))
        Next
        Return lista
    End Function

    <Fact>
    Public Sub Enviar_la_solicitud_llega_al_buzon_con_el_excel_y_el_pdf_adjunto()
        CerrarVentanas()
        SolicitudSinDocumentos()
        Dim marca As String = ""
        Dim ruta = NuevoPdf("dni.pdf", marca)
        Dim menu As ContextMenuStrip = Nothing
        Dim frm = PantallaSolicitud(menu)
        Dim enviar As New Enviar_email(1, "1", 1, New ArrayList)
        ' The document is uploaded first, because adjuntar_documento then marks the uploaded DNI
        ' as ready to attach.
        EligiendoFichero(Sub() enviar.subir_documento(frm, Opcion(menu, "Subir Documento")), ruta)
        Dim textos = Contestando(Sub() enviar.adjuntar_documento(frm, Opcion(menu, "Adjuntar Documento")))
        Assert.Contains(textos, Function(t) t.Contains("listo para adjuntar"))
        Assert.True(enviar.color_documentos_adjuntos(frm))
        ' After attaching, the button turns PaleGoldenrod instead of the PaleTurquoise it has when
        ' only uploaded.
        Assert.Equal(Color.PaleGoldenrod, ControlesDe(Of Button)(frm).First(Function(b) b.Name = "bt_dni").BackColor)

        ' La hoja de la solicitud (la que generan Altas/Bajas) y el envío al tramitador (tipo 3)
        Dim excel = Path.Combine(Path.GetDirectoryName(ruta), "A_" & marca & ".xlsx")
        ' The spreadsheet bytes are just ASCII text with the marker. Only the bytes are compared
        ' after the mail round trip.
        File.WriteAllBytes(excel, Encoding.ASCII.GetBytes("hoja " & marca))
        Dim resultado As Long
        ' enviar is called with type 3, which this test labels as the sending to the processor.
        ' The queue holds the comment text answered when asked, and it must later appear in the
        ' body.
        textos = Contestando(Sub() resultado = enviar.enviar(3, -1, SOLICITUD.ToString, "C" & marca, excel, 0, New List(Of String)),
                             New Queue(Of String)({"Comentario " & marca}))
        Assert.Equal(1L, resultado)

        Dim mensaje As String = Nothing
        ' The loop polls the mail folder up to 100 times at 100 ms, about ten seconds, because
        ' delivery happens outside the test.
        For intento = 1 To 100
            ' The expected subject is the spreadsheet's full path up to its first dot, so a dot
            ' earlier in the temp path would shorten it.
            mensaje = Directory.GetFiles(BUZON).Select(Function(f) File.ReadAllText(f)).FirstOrDefault(Function(t) t.Contains("Subject: " & excel.Split(".")(0)))
            If mensaje IsNot Nothing Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.NotNull(mensaje)
        ' Line endings are normalised to LF so the whole-line header patterns and PartesMime's
        ' blank-line split both work.
        mensaje = mensaje.Replace(vbCrLf, vbLf)
        Assert.Matches("(?m)^To: altas@cliente\.example$", mensaje)
        Assert.Matches("(?m)^From: notificaciones@empresa\.example$", mensaje)
        Assert.Matches("(?m)^Reply-To: responsable\.altas@empresa\.example$", mensaje)
        Dim partes = PartesMime(mensaje)
        Dim cuerpo = Encoding.UTF8.GetString(partes.First(Function(p) p.Item1.Contains("text/html")).Item2)
        Assert.Contains("Se adjunta la solicitud C" & marca & " para su tramitación.", cuerpo)
        Assert.Contains("background-color:yellow", cuerpo)
        Assert.Contains("Comentario " & marca, cuerpo)
        ' The spreadsheet attachment is found by its file name in the part headers and must match
        ' the file byte for byte.
        Assert.Equal(File.ReadAllBytes(excel), partes.First(Function(p) p.Item1.Contains("A_" & marca & ".xlsx")).Item2)
        Dim pdf = partes.First(Function(p) p.Item1.Contains("application/pdf"))
        ' The PDF is attached under a name built from the document type and the employee's full
        ' name, not under the uploaded file name "dni.pdf".
        Assert.Contains("DNI_PRUEBA DOCUMENTOS, LUCIA.pdf", pdf.Item1)
        Assert.Equal(File.ReadAllBytes(ruta), pdf.Item2)
        CerrarVentanas()
    End Sub
End Class
