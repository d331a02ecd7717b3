Imports System.IO
Imports System.Net
Imports System.Net.Mail
Imports System.DirectoryServices
Imports System.Data.Common
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO.Path
Imports MySqlConnector
Imports Renci.SshNet

Public Class Enviar_email
#Region "parametros"
    Dim cnx As New Conexion
    Dim lect As MySqlDataReader
    ''' <summary>
    ''' Identifier handed to every ConsultasCaptador, Clase_VisorPDF and Visor built below, and
    ''' written as the e_crear or e_eliminar value in the inserts and soft-deletes these methods
    ''' run.
    ''' </summary>
    Public _auth_id As String
    Public _permisos As ArrayList
    ''' <summary>
    ''' Integer field fed from a String constructor argument, so the constructor relies on implicit
    ''' conversion and needs numeric text.
    ''' </summary>
    Public asunto As Integer
    ''' <summary>
    ''' Same conversion rule as asunto: the constructor's string must parse as an Integer or
    ''' construction throws InvalidCastException.
    ''' </summary>
    Public id_cliente As Integer
    Private ficheros As New ArrayList
    Private ruta As String = ""
    Public _permisos_cptcn As ArrayList
#End Region
    ''' <summary>
    ''' Assigns the string arguments to Integer fields; with Option Strict off, "12" becomes 12 and
    ''' non-numeric text throws here rather than later. The resulting asunto, _auth_id and
    ''' id_cliente triple is passed unchanged to each helper object the methods create.
    ''' </summary>
    Sub New(asunto As String, _auth_id As String, id_cliente As String, permisos_cptcn As ArrayList)
        Me.asunto = asunto
        Me._auth_id = _auth_id
        Me.id_cliente = id_cliente
        Me._permisos_cptcn = permisos_cptcn
    End Sub
    'subrutinas
    Private Function crear_directorio(ByVal ruta As String) As String
        ' CreateDirectory also builds any missing parent folders, so a deep path needs no prior
        ' setup; an existing folder is left untouched.
        If Not (System.IO.Directory.Exists(ruta)) Then
            System.IO.Directory.CreateDirectory(ruta)
        End If
        ' Appends a backslash to whatever was passed in, so a path already ending in "\" comes
        ' back ending in "\\".
        Return ruta & "\"
    End Function
    'FUNCIONES 
    '***********************FUNCIONES TRABAJO**************************************ENVIAR EMAIL
    Public Function enviar(ByVal id_tipodeautorizacion As Integer, ByVal id_centro_cotizacion As Integer, ByVal id_solicitud As String, ByVal codigo As String, ByVal adjunto As String, ByVal anulado As Integer, ByVal concopia As List(Of String)) As Long
        ' Sends one notification for an authorization type. It reads the responsible person and
        ' the email template, finds the recipient address, builds the CC list, attachments and
        ' body, asks the user for optional extra text, and sends through SMTP. It returns 1 once
        ' Send returns or when the configured mode is "SMS". It returns 0 when an exception is
        ' caught or when the mode is any other value.
        Dim consultas As New ConsultasCaptador(asunto, _auth_id, id_cliente)
        Dim resultado As Long = 0
        Dim textoSql As String = ""
        Dim id_cuenta_cotizacion As String = ""

        ' Looks up the contribution account for the centre so responsibles can be filtered by
        ' account; with LIMIT 1 only one account is taken even if the centre maps to several.
        id_cuenta_cotizacion = consultas.consulta_string("SELECT id_cuenta_cotizacion FROM centros_cotizacion WHERE id_centro_cotizacion = " & id_centro_cotizacion & " LIMIT 1", "id_cuenta_cotizacion")

        ' A centre of -1 means no account filter: every responsible of the authorization type
        ' qualifies. Any other centre restricts the query to the account found above.
        If (id_centro_cotizacion = -1) Then
            textoSql = ""
        Else
            textoSql = " and r.id_cuenta_cotizacion = " & id_cuenta_cotizacion
        End If

        Try
            Dim dt As New DataTable
            ' Soft-deleted responsibles (f_eliminar set) are excluded. Both joins are LEFT, so the
            ' employee name and every template column may come back NULL, which the loop below
            ' maps to defaults.
            dt = consultas.consulta_datatable("SELECT r.id_tipodeautorizacion, r.cod_empleado, c.texto_envio, c.asunto_envio, c.destinatarios_copy, c.modo_envio, e.nombre 
FROM cptcn_altasbajas_responsables as r 
LEFT JOIN empleados as e on e.cod_empleado=r.cod_empleado
LEFT JOIN cptcn_altasbajas_configurar_email as c on c.id_tipodeautorizacion=r.id_tipodeautorizacion 
WHERE r.f_eliminar IS NULL AND r.id_tipodeautorizacion = " & id_tipodeautorizacion & textoSql)

            Dim modo_de_envio As String = ""
            Dim email As String = ""
            Dim circuitos_notificacion As String = ""
            Dim copiados As String = ""
            Dim asunto_email As String = ""
            Dim texto_email As String = ""
            Dim cod_responsable As Integer = -1
            ' Each row overwrites the same variables, so with several responsibles only the last
            ' row's template and employee are used. With no rows everything keeps its initial
            ' value, modo_de_envio stays "" and nothing is sent.
            For Each row In dt.Rows
                ' IIf evaluates both branches before choosing, which is harmless here because
                ' reading a DBNull cell does not throw; NULL becomes -1, a code no employee
                ' matches.
                cod_responsable = IIf(IsDBNull(row("cod_empleado")), -1, row("cod_empleado"))
                modo_de_envio = IIf(IsDBNull(row("modo_envio")), "", row("modo_envio"))
                copiados = IIf(IsDBNull(row("destinatarios_copy")), "", row("destinatarios_copy"))
                ' With no file the configured subject is used; with a file the subject becomes the
                ' path text before its first dot. For example, "C:\tmp\Alta_88.pdf" gives
                ' "C:\tmp\Alta_88". A NULL configured subject yields "" even when a file is given.
                asunto_email = IIf(IsDBNull(row("asunto_envio")), "", IIf(adjunto = "", row("asunto_envio"), adjunto.Split(".")(0)))
                texto_email = IIf(IsDBNull(row("texto_envio")), "", row("texto_envio"))
                ' Name of the responsible employee, later substituted for the @nombre placeholder
                ' in the body.
                circuitos_notificacion = IIf(IsDBNull(row("nombre")), "", row("nombre"))

            Next
            'BUSCA EL EMAIL DEL RESPONSABLE
            If (id_tipodeautorizacion = 3) Then
                email = "altas@cliente.example"
            Else
                Dim dt2 As New DataTable
                ' Fetches name, current phone line (the line history row with the latest f_inicio)
                ' and email for the responsible; only the email column is read afterwards.
                dt2 = consultas.consulta_datatable("SELECT e.nombre_completo, lt.num_largo AS Telefono, ez.email FROM empleados AS e 
LEFT JOIN historico_lineas_empleados AS hle ON hle.id_empleado = e.cod_empleado AND hle.f_inicio = (SELECT MAX(f.f_inicio) FROM historico_lineas_empleados AS f WHERE f.id_empleado=e.cod_empleado) 
LEFT JOIN lineas_telefonicas AS lt ON lt.id_linea = hle.id_linea LEFT JOIN emails_zimbra AS ez ON ez.id_email = e.id_email WHERE e.cod_empleado = " & cod_responsable)

                ' The last row's email wins. When cod_responsable is -1 no row matches, email
                ' stays "" and building a MailAddress from it throws, which the Catch turns into a
                ' 0 result.
                For Each row In dt2.Rows
                    email = row("email")
                Next
            End If
            ' Only the literal "Email" mode builds and sends a message. "SMS" reports success
            ' without sending anything, and any other text, including "", returns 0.
            If (modo_de_envio = "Email") Then
                ' Port 587 combined with EnableSsl = True set before Send makes SmtpClient upgrade
                ' the connection with STARTTLS.
                Dim SmtpServer As New SmtpClient(My.Settings.ServidorSMTP, 587)
                Dim direccion As New MailAddress(email)
                ' Configured copies are separated by ";". Split always yields at least one
                ' element, and a trailing separator produces an empty entry. For example,
                ' "a@x;b@y;" gives three parts, and the "@" test below drops the blank one.
                Dim mailCC() As String = copiados.Split(";")
                Dim mensaje As New MailMessage
                mensaje.[To].Add(direccion)
                If mailCC.Count() > 0 Then
                    For Each correo As String In mailCC
                        If correo.Contains("@") Then
                            Dim copia As New MailAddress(correo)
                            mensaje.CC.Add(copia)
                        End If
                    Next
                End If
                ' For type 2 a fixed address is added to concopia if absent; because the list is
                ' passed by reference, the caller's list gains that entry too.
                If id_tipodeautorizacion = 2 And Not concopia.Contains("responsable.altas@empresa.example") Then
                    concopia.Add("responsable.altas@empresa.example")
                End If
                ' The list is joined by prepending each address, so order is reversed. For
                ' example, ["a","b"] becomes "b;a;", the trailing ";" is cut and the split gives
                ' ["b","a"]. Unlike the configured copies, these entries are not checked for "@",
                ' so a malformed one throws FormatException into the Catch.
                Dim copiados_protocolo = ""
                If (concopia.Count() <> 0) Then
                    For Each correo As String In concopia
                        copiados_protocolo = correo & ";" & copiados_protocolo
                    Next
                    copiados_protocolo = copiados_protocolo.Substring(0, copiados_protocolo.Length - 1)
                    Dim mailCC_2() As String = copiados_protocolo.Split(";")
                    If mailCC_2.Count() > 0 Then
                        For Each correo As String In mailCC_2
                            Dim copia2 As New MailAddress(correo)
                            mensaje.CC.Add(copia2)
                        Next
                    End If

                End If


                mensaje.From = New MailAddress("notificaciones@empresa.example")
                mensaje.IsBodyHtml = True
                ' "@cc" in the subject is replaced by the request identifier, so a template such
                ' as "Alta @cc" with id_solicitud "57" becomes "Alta 57".
                mensaje.Subject = asunto_email.Replace("@cc", id_solicitud)
                mensaje.IsBodyHtml = True

                'añadimos el adjunto a mail
                texto_email = texto_email.Replace("@codigo", codigo).Replace("@nombre", circuitos_notificacion).Replace("@saludo", "Hola")

                ' The body placeholders @codigo, @nombre and @saludo were filled just above; this
                ' variable keeps the main file attachment so it can be disposed after sending.
                Dim adjuntojuntoprueba As Attachment = Nothing
                ' Attachment(path) opens the file immediately, so a missing path throws here and
                ' the whole send returns 0.
                If adjunto <> "" Then 'la anulación no lleva fichero
                    adjuntojuntoprueba = New Attachment(adjunto)
                    mensaje.Attachments.Add(adjuntojuntoprueba)
                End If

                ' Supporting documents are added only when the request is not cancelled.
                ' id_solicitud is a String passed to an Integer parameter, so it must be numeric.
                Dim lista_adjuntos_unir_pdfs As New List(Of String)
                If anulado = 0 Then
                    lista_adjuntos_unir_pdfs = Me.listar_documentos_adjuntos(id_solicitud)
                    For Each doc As String In lista_adjuntos_unir_pdfs
                        ' Each downloaded file is read fully into memory and attached under its
                        ' own file name with a PDF content type, whatever its real extension.
                        mensaje.Attachments.Add(New Attachment(GetStreamFile(doc), Path.GetFileName(doc), "application/pdf"))
                    Next
                End If
                'condiciona si quieres añadir un comentario adicional en el cuerpo al enviar el email
                Dim mCommentInput As String = InputBox("Si desea incluir un texto en el cuerpo del mensaje, hágalo ahora en el cuadro adjunto")

                If mCommentInput.Length() = 0 Then
                    mensaje.Body = texto_email
                Else
                    ' Non-empty input is appended as a yellow-highlighted paragraph after the
                    ' template text, inserted exactly as typed, so any markup in it renders as
                    ' HTML.
                    mensaje.Body = texto_email & "<p style='background-color:yellow'>" & vbLf & mCommentInput & "</p>"
                End If

                mensaje.ReplyToList.Add("responsable.altas@empresa.example")
                ' The SMTP password comes from application settings, and the login account is the
                ' same fixed sender address used in From.
                SmtpServer.Credentials = New NetworkCredential("notificaciones@empresa.example", My.Settings.ClaveSMTP)
                SmtpServer.EnableSsl = True
                SmtpServer.Send(mensaje)
                ' Set only after Send returns without throwing; an SMTP failure skips this line
                ' and the Catch sets 0.
                resultado = 1

                ' Releases the file handle held on the main attachment so the file can be moved or
                ' deleted afterwards.
                If adjuntojuntoprueba IsNot Nothing Then adjuntojuntoprueba.Dispose()
                For Each doc As String In lista_adjuntos_unir_pdfs
                    Dim attc As New Attachment(doc)
                    attc.Dispose()
                Next
                mensaje.Attachments.Clear()

            ElseIf (modo_de_envio = "SMS") Then
                resultado = 1
            End If

        Catch ex As Exception
            ' Every failure in the method ends here: query errors, bad addresses, missing files,
            ' SFTP or SMTP errors. The user sees the message and the caller gets 0.
            MsgBox("Excepcion: " & ex.Message)
            resultado = 0
        End Try

        Return resultado
    End Function

    Public Function GetStreamFile(ByVal filePath As String) As System.IO.Stream
        ' The MemoryStream is sized to the file and filled straight through its buffer, so its
        ' Position stays 0 and the attachment reads from the start. fs.Length is passed as an
        ' Integer count, which limits the file to Integer.MaxValue bytes. The file closes when
        ' Using ends, while the returned stream belongs to the caller.
        Using fs As System.IO.FileStream = System.IO.File.OpenRead(filePath)
            Dim bytesInStream As New System.IO.MemoryStream
            bytesInStream.SetLength(fs.Length)
            fs.Read(bytesInStream.GetBuffer(), 0, fs.Length)
            Return bytesInStream
        End Using
    End Function
    Public Function listar_documentos_adjuntos(ByVal id_solicitud_altabaja As Integer) As List(Of String)
        ' Downloads every active upload linked to a request from the SFTP server into a local
        ' folder. Each file is renamed to "<tipo_fichero>_<nombre_completo>.<ext>", and the method
        ' returns the local paths enviar attaches.
        Dim consultas As New ConsultasCaptador(asunto, _auth_id, id_cliente)
        Dim lista_obj As New List(Of String)
        Dim listaDocumentosAdjuntos As New List(Of Hashtable)
        Dim ht_documentos As Hashtable

        Dim dt As New DataTable
        ' DISTINCT removes duplicate joins, and HAVING id_upload IS NOT NULL drops attachment
        ' links whose upload row or upload id is missing. Soft-deleted links are excluded by
        ' f_eliminar.
        dt = consultas.consulta_datatable("SELECT DISTINCT
u.id_upload, e.nombre_completo, f.tipo_fichero, f.id_ruta 
FROM cptcn_altasbajas_solicitud_documentos_adjuntos as a
LEFT JOIN documentos_altasbajas_uploads as u on (u.id_upload_documento_altabaja=a.id_upload_documento_altabaja)
LEFT JOIN empleados as e on e.cod_empleado=u.cod_empleado
LEFT JOIN tipos_ficheros as f on f.id_tipo_fichero=u.id_tipo_fichero
WHERE a.id_solicitud_altabaja = " & id_solicitud_altabaja & " AND a.f_eliminar IS NULL HAVING id_upload IS NOT NULL")

        ' With no rows a single placeholder with empty values is queued; the id_upload <> "" test
        ' further down skips it, so the method then returns an empty list.
        If (dt.Rows.Count() <> 0) Then
            For Each row In dt.Rows
                ht_documentos = New Hashtable
                ht_documentos.Add("id_upload", row("id_upload"))
                ht_documentos.Add("nombre_completo", row("nombre_completo"))
                ht_documentos.Add("tipo_fichero", row("tipo_fichero"))
                ht_documentos.Add("id_ruta", row("id_ruta"))
                listaDocumentosAdjuntos.Add(ht_documentos)
                ht_documentos = Nothing
            Next
        Else
            Dim ht_documentos_vacio = New Hashtable
            ht_documentos_vacio.Add("id_upload", "")
            ht_documentos_vacio.Add("nombre_completo", "")
            ht_documentos_vacio.Add("tipo_fichero", "")
            ht_documentos_vacio.Add("id_ruta", "")
            listaDocumentosAdjuntos.Add(ht_documentos_vacio)

        End If


        ' Each queued hashtable is unpacked by key into local strings; only nombre_completo is
        ' guarded against DBNull because the employee join is a LEFT join.
        For Each documento As Hashtable In listaDocumentosAdjuntos
            Dim id_upload As String = ""
            Dim nombre_completo As String = ""
            Dim tipo_fichero As String = ""
            Dim ruta As String = ""
            Dim ht_upload = New Hashtable

            ht_upload = documento
            For Each item As DictionaryEntry In ht_upload
                If (item.Key = "id_upload") Then
                    id_upload = item.Value
                ElseIf (item.Key = "nombre_completo") Then
                    nombre_completo = IIf(IsDBNull(item.Value), "", item.Value)
                ElseIf (item.Key = "tipo_fichero") Then
                    tipo_fichero = item.Value
                ElseIf (item.Key = "id_ruta") Then
                    ruta = item.Value
                End If
            Next

            'Descargar el archivo con el sftp
            If (id_upload <> "") Then
                ' Ensures the fixed download folder exists before any file is written into it; the
                ' returned path is not used.
                crear_directorio("C:\Gestor_Documental\Descargas\")
                Dim dirLocal As String = "C:\Gestor_Documental\Descargas\"
                Dim ext As String = ""
                Dim nombre_fichero As String = ""

                ' Resolves the remote folder for the document's route id; the upload's id_upload
                ' is what identifies the file inside it.
                Dim ruta_servidor As String = consultas.consulta_string("SELECT ruta FROM rutas WHERE id_ruta = " & ruta, "ruta")
                ' A separate SFTP connection is opened for each document, using the server and
                ' password from settings. A failed Connect throws out of this method to its
                ' caller.
                Dim cliente_sftp As New SftpClient(My.Settings.ServidorSFTP, 222, "SFTP_USER", My.Settings.ClaveSFTPEnvios)
                cliente_sftp.Connect()
                ' The whole remote folder is listed and scanned for the file whose name before the
                ' first dot equals id_upload. For example, "4711.pdf" matches id_upload "4711"
                ' with ext "pdf", while "4711.scan.pdf" would give ext "scan".
                Dim files As IEnumerable(Of Sftp.ISftpFile) = cliente_sftp.ListDirectory(ruta_servidor)
                For Each fichero_remoto As Sftp.ISftpFile In files
                    ' Entries whose name starts with a dot, such as "." and "..", have an empty
                    ' first segment and are skipped.
                    If fichero_remoto.Name.Split(".")(0).Length() > 0 Then
                        If fichero_remoto.Name.Split(".")(0) = id_upload Then
                            ext = fichero_remoto.Name.ToString().Split(".")(1)
                            nombre_fichero = fichero_remoto.Name.ToString().Split(".")(0)
                            Dim localFileName As String = System.IO.Path.Combine(dirLocal, fichero_remoto.Name)
                            ' The file is written under its remote name first, and the stream is
                            ' closed before the rename so the move can get the file.
                            Dim output As FileStream = System.IO.File.OpenWrite(localFileName)
                            cliente_sftp.DownloadFile(fichero_remoto.FullName, output)
                            output.Close()

                            'renombrar el objeto una vez descargado
                            Dim Destino As String = System.IO.Path.Combine(dirLocal, tipo_fichero & "_" & nombre_completo & "." & ext)
                            ' An earlier download with the same type and employee name is deleted
                            ' first, because MoveFile throws if the destination exists.
                            If My.Computer.FileSystem.FileExists(Destino) Then
                                My.Computer.FileSystem.DeleteFile(Destino)
                            End If
                            My.Computer.FileSystem.MoveFile(localFileName, Destino)
                            lista_obj.Add(Destino)
                            ' Stops at the first matching file, so at most one local path is added
                            ' per upload.
                            Exit For
                        End If
                    End If
                Next
                ' Closes this document's SFTP session before the next document opens a new one.
                cliente_sftp.Disconnect()
            Else

            End If

        Next


        Return lista_obj
    End Function
    Public Function color_documentos_adjuntos(frm As Form) As Boolean
        Dim doc_adjuntos = False
        ' Colours each document button in the form's "gb_documentos_adjuntos" panel by that
        ' document type's state for the employee: pale turquoise when uploaded, pale goldenrod
        ' when attached to the request. It returns True if any button got one of those colours.
        ' Controls are located by name, and each lookup starts from a new blank control, so a
        ' missing textbox reads as empty text.
        Dim consultas As New ConsultasCaptador(asunto, _auth_id, id_cliente)
        'busco el codigo empleado
        Dim textbox_codigo_empleado As New TextBox
        Dim form_actual As New Form
        form_actual = frm
        For Each ctrl As Control In consultas.ObtenerControles(Of TextBox)(form_actual)
            If (ctrl.Name = "tb_codigo_empleado") Then
                textbox_codigo_empleado = ctrl
                Exit For
            End If
        Next
        'busco el nif
        Dim textbox_nif As New TextBox
        For Each ctrl As Control In consultas.ObtenerControles(Of TextBox)(form_actual)
            If (ctrl.Name = "tb_nif") Then
                textbox_nif = ctrl
                Exit For
            End If
        Next

        Dim textbox_codigo As New TextBox
        For Each ctrl As Control In consultas.ObtenerControles(Of TextBox)(form_actual)
            If (ctrl.Name = "tb_codigo") Then
                textbox_codigo = ctrl
                Exit For
            End If
        Next

        Dim cod_empleado As String = textbox_codigo_empleado.Text
        Dim nif As String = textbox_nif.Text
        ' The request id lives in the Tag of tb_codigo rather than its Text; the request filter is
        ' added only when that Tag is numeric.
        Dim id_solicitud_altabaja As String = textbox_codigo.Tag
        Dim sentencia_solicitud As String = ""
        If (IsNumeric(id_solicitud_altabaja)) Then
            sentencia_solicitud = " AND s.id_solicitud_altabaja = " & id_solicitud_altabaja
        End If
        ' The employee is matched by code, or by NIF when the code box is empty. escapar_sql turns
        ' a value like O'Neil into O''Neil before quoting.
        Dim sentencia As String = " AND s.cod_empleado = '" & escapar_sql(cod_empleado) & "'"
        Dim sentencia_2 As String = " u.cod_empleado=s.cod_empleado "
        If (textbox_codigo_empleado.Text.Length() = 0) Then
            sentencia = " AND s.nif = '" & escapar_sql(nif) & "'"
        End If

        Dim groupbox_documentos_adjuntos As New GroupBox
        Dim tablelayoutpanel_groupbox_documentos As New TableLayoutPanel
        Dim boton As New Button
        For Each ctrl As Control In consultas.ObtenerControles(Of GroupBox)(form_actual)
            If (ctrl.Name = "gb_documentos_adjuntos") Then
                groupbox_documentos_adjuntos = ctrl
                Exit For
            End If
        Next

        For Each ctrl As Control In consultas.ObtenerControles(Of TableLayoutPanel)(groupbox_documentos_adjuntos)
            If (ctrl.Name = "tlp_gb_documentos_adjuntos") Then
                tablelayoutpanel_groupbox_documentos = ctrl
                Exit For
            End If
        Next

        ' Every button is first reset to the default colour so a state shown for a previous
        ' employee does not linger.
        For Each ctrl As Control In consultas.ObtenerControles(Of Button)(tablelayoutpanel_groupbox_documentos)
            boton = ctrl
            boton.BackColor = SystemColors.Control
        Next

        For Each ctrl As Control In consultas.ObtenerControles(Of Button)(tablelayoutpanel_groupbox_documentos)
            boton = ctrl
            ' Each button's Tag carries the document type id it represents, converted to Integer
            ' here.
            Dim id_tipo_fichero As Integer = boton.Tag
            ' The query yields "adjunto" when an active attachment link exists, "subido" when only
            ' an active upload exists, and "error" when neither does.
            Dim estado_color As String = consultas.consulta_string("SELECT 
IF( ISNULL( d.id_documento_adjunto ), IF ( ISNULL( u.id_upload_documento_altabaja ), 'error', 'subido' ), 'adjunto' ) AS color 
FROM cptcn_altasbajas_solicitud_datos AS s 
LEFT JOIN documentos_altasbajas_uploads AS u ON u.id_dato_solicitud_altabaja=s.id_dato_solicitud_altabaja AND u.id_tipo_fichero = " & id_tipo_fichero & " AND u.f_eliminar IS NULL
LEFT JOIN cptcn_altasbajas_solicitud_documentos_adjuntos AS d ON d.id_upload_documento_altabaja=u.id_upload_documento_altabaja AND d.f_eliminar IS NULL 
WHERE s.f_eliminar IS NULL " & sentencia_solicitud & sentencia, "color")


            ' "error" and "" both leave the default colour; only "subido" and "adjunto" set the
            ' return flag.
            If (estado_color <> "") Then
                If (estado_color = "subido") Then
                    boton.BackColor = Color.PaleTurquoise
                    doc_adjuntos = True
                ElseIf (estado_color = "adjunto") Then
                    boton.BackColor = Color.PaleGoldenrod
                    doc_adjuntos = True
                End If
            Else
                boton.BackColor = SystemColors.Control
            End If
        Next

        Return doc_adjuntos
    End Function

    Public Function subir_documento(frm As Form, it As ToolStripMenuItem) As Boolean
        ' Lets the user pick a file for the document type stored in the menu item's Tag. The file
        ' is registered in the uploads table, sent to the type's SFTP folder and linked to the
        ' employee's request row. It returns True only when the upload step reports success.
        Dim consultas As New ConsultasCaptador(asunto, _auth_id, id_cliente)
        Dim clase_pdf As New Clase_VisorPDF(asunto, _auth_id, id_cliente)
        Dim resultado As Boolean = False
        Dim id_tipo_fichero As Integer = it.Tag
        Dim cod_empleado As Integer = -1

        'busco el codigo empleado
        Dim textbox_codigo_empleado As New TextBox
        For Each ctrl As Control In consultas.ObtenerControles(Of TextBox)(frm)
            If (ctrl.Name = "tb_codigo_empleado") Then
                textbox_codigo_empleado = ctrl
                Exit For
            End If
        Next

        'busco el nif
        Dim textbox_nif As New TextBox
        For Each ctrl As Control In consultas.ObtenerControles(Of TextBox)(frm)
            If (ctrl.Name = "tb_nif") Then
                textbox_nif = ctrl
                Exit For
            End If
        Next

        Dim textbox_codigo As New TextBox
        For Each ctrl As Control In consultas.ObtenerControles(Of TextBox)(frm)
            If (ctrl.Name = "tb_codigo") Then
                textbox_codigo = ctrl
                Exit For
            End If
        Next

        Dim dtg_empleados As New DataGridView
        For Each ctrl As Control In consultas.ObtenerControles(Of DataGridView)(frm)
            If (ctrl.Name = "dtg_empleados") Then
                dtg_empleados = ctrl
                Exit For
            End If
        Next


        ' If either the employee code box or tb_codigo is empty, the NIF becomes mandatory and
        ' cod_empleado stays -1, so the grid is searched by NIF. The code is used only when both
        ' boxes hold text.
        If (textbox_codigo_empleado.Text = "" Or textbox_codigo.Text = "") Then
            If (textbox_nif.Text = "") Then
                MsgBox("No hay datos para buscar. Proceso cancelado")
                Return resultado
            End If
        Else
            ' The textbox text is converted to Integer here, so non-numeric text throws out of the
            ' method.
            cod_empleado = textbox_codigo_empleado.Text
        End If


        Dim id_dato_solicitud_altabaja As String = ""
        Dim directorio As String = Nothing
        Dim nombre_fichero As String = Nothing
        Dim ruta As String = Nothing
        Dim id_upload_documento_uploads As Integer = -1
        Dim tamanyo_fichero As Long = 0
        Dim md5sum As String = Nothing
        Dim result_registro_tabla_uploads As Integer = 0
        Dim ext As String = Nothing
        Dim id_ruta As Integer = Nothing
        Dim lst_campos_documentos_uploads As New DataTable
        Dim OpenFileDialog1 As New OpenFileDialog()
        Dim tag_textbox_codigo As Integer = Integer.Parse(textbox_codigo.Tag)
        Dim nif As String = textbox_nif.Text
        'verifico si va por numero de de empleado o nif
        Dim fila As Integer = -1
        ' Finds the first grid row whose code (or NIF) equals the input, skipping NULL cells; fila
        ' stays -1 when no row matches.
        If (cod_empleado > 0) Then
            For Each row In dtg_empleados.Rows
                If (Not IsDBNull(dtg_empleados.Rows(row.Index()).Cells("cod_empleado").Value)) Then
                    If (dtg_empleados.Rows(row.Index()).Cells("cod_empleado").Value = cod_empleado) Then
                        fila = dtg_empleados.Rows.IndexOf(row)
                        Exit For
                    End If
                End If
            Next
        Else
            For Each row In dtg_empleados.Rows
                If (Not IsDBNull(dtg_empleados.Rows(row.Index()).Cells("nif").Value)) Then
                    If (dtg_empleados.Rows(row.Index()).Cells("nif").Value = nif) Then
                        fila = dtg_empleados.Rows.IndexOf(row)
                        Exit For
                    End If
                End If
            Next
        End If

        If (fila <> -1) Then
            ' The request-data id from the matched row is what ties the upload to this employee's
            ' request.
            id_dato_solicitud_altabaja = dtg_empleados.Rows(fila).Cells("id_dato_solicitud_altabaja").Value
            If (OpenFileDialog1.ShowDialog() = DialogResult.OK) Then
                Dim fileNameToAttach As String = OpenFileDialog1.FileName
                directorio = System.IO.Path.GetDirectoryName(fileNameToAttach)
                nombre_fichero = OpenFileDialog1.SafeFileName

                ' FileLen gives the size in bytes, stored with the MD5 so the registration row
                ' describes the exact file chosen.
                tamanyo_fichero = FileLen(System.IO.Path.Combine(directorio, nombre_fichero))

                ' compute the hash of the file.
                md5sum = clase_pdf.CreateMD5Sum(System.IO.Path.Combine(directorio, nombre_fichero))
                ' The code treats -1 as a failed registration and stops; any other value is the
                ' new upload id used for the remote file.
                id_upload_documento_uploads = clase_pdf.registro_tabla_uploads(nombre_fichero, id_tipo_fichero, tamanyo_fichero, md5sum)
                If (id_upload_documento_uploads <> -1) Then
                    'Subir el archivo con el sftp
                    '- Subir el fichero y confirmar que se ha subido llamando a una función en Clase_VisorPDF
                    ext = System.IO.Path.GetExtension(nombre_fichero).TrimStart("."c)
                    ' Splits the picked name at its last dot. For example, "dni.scan.pdf" gives
                    ' ext "pdf" and name "dni.scan".
                    nombre_fichero = System.IO.Path.GetFileNameWithoutExtension(nombre_fichero)

                    ' The remote folder comes from the document type's route, joined through
                    ' tipos_ficheros to rutas.
                    ruta = consultas.consulta_string("SELECT r.ruta FROM tipos_ficheros as t LEFT JOIN rutas as r on r.id_ruta=t.id_ruta WHERE t.id_tipo_fichero = " & id_tipo_fichero, "ruta")

                    ' A zero result skips all linking and the method returns False without a
                    ' message.
                    result_registro_tabla_uploads = clase_pdf.Subir_archivo_sftp(nombre_fichero, ext, ruta, directorio, id_upload_documento_uploads)

                Else
                    MsgBox("No se ha podido registrar el documento. Proceso cancelado")
                    Return resultado
                End If

                If (result_registro_tabla_uploads <> 0) Then
                    'hay que hacer un update del documento que esta subido 
                    Dim update_documento_upload As String = consultas.consulta_string("SELECT id_upload_documento_altabaja FROM documentos_altasbajas_uploads WHERE f_eliminar IS NULL AND id_dato_solicitud_altabaja = " & id_dato_solicitud_altabaja & " 
AND id_tipo_fichero = " & id_tipo_fichero, "id_upload_documento_altabaja")
                    'crear el dt que se pase al insert
                    lst_campos_documentos_uploads.Columns.Add("id_dato_solicitud_altabaja")
                    lst_campos_documentos_uploads.Columns.Add("cod_empleado")
                    lst_campos_documentos_uploads.Columns.Add("id_tipo_fichero")
                    lst_campos_documentos_uploads.Columns.Add("id_upload")
                    lst_campos_documentos_uploads.Columns.Add("e_crear")
                    lst_campos_documentos_uploads.Columns.Add("f_crear")
                    ' When the employee was found by NIF, cod_empleado is -1 and an empty string
                    ' is stored instead. The creation stamp is the local clock (Now), not the
                    ' database's.
                    lst_campos_documentos_uploads.Rows.Add(id_dato_solicitud_altabaja, IIf(cod_empleado > 0, cod_empleado, ""), id_tipo_fichero, id_upload_documento_uploads, _auth_id, Now)


                    'hay que gestionar si es un documento que no esta subido o si esta subido y hay que ponerlo como otra versión
                    If (update_documento_upload <> "") Then
                        'Realiza un INSERT pero rellena el campo id_upload con el documento que ya existe indicándole a la función la tabla y el campo alterado
                        result_registro_tabla_uploads = consultas.update_insert_select_tabla(lst_campos_documentos_uploads, "documentos_altasbajas_uploads", "id_upload_documento_altabaja", Integer.Parse(update_documento_upload))
                        ' When an active upload already existed, the new row is added as another
                        ' version of it, and the attachment links pointing at the old upload are
                        ' soft-deleted just below, so the request no longer attaches the replaced
                        ' file.
                        it.GetCurrentParent().BackColor = Color.PaleTurquoise
                        'La línea que se sustituye pone el campo f_eliminar y e_eliminar del documento como que está borrado
                        Dim resultado_update As Integer = consultas.ejecutar_update("UPDATE cptcn_altasbajas_solicitud_documentos_adjuntos SET f_eliminar = Now(), e_eliminar = " & _auth_id & " WHERE id_upload_documento_altabaja = " & Integer.Parse(update_documento_upload))
                    Else
                        'realiza un insert normal
                        result_registro_tabla_uploads = clase_pdf.registro_tabla_uploads_especifica(lst_campos_documentos_uploads, "documentos_altasbajas_uploads")
                        ' A first upload for this type is a plain insert; both branches colour the
                        ' menu strip to show the document is now uploaded.
                        it.GetCurrentParent().BackColor = Color.PaleTurquoise

                    End If
                    ' Reached only when the SFTP step reported success, whichever insert path was
                    ' taken.
                    MsgBox("Documento subido al servidor de documentacion")
                    resultado = True
                End If
            Else
                Return resultado
            End If
        Else
            MsgBox("los datos no son correctos. Proceso cancelado.")
        End If

        Return resultado
    End Function
    Public Function adjuntar_documento(frm As Form, it As ToolStripMenuItem) As Boolean
        Dim resultado As Boolean = False
        ' Toggles whether the newest upload of the menu item's document type is attached to the
        ' request held in tb_codigo's Tag. The menu text works as the state: "Quitar adjunto"
        ' removes the link, any other text adds it. It returns True only when a link is added.
        Dim consultas As New ConsultasCaptador(asunto, _auth_id, id_cliente)
        Dim clase_pdf As New Clase_VisorPDF(asunto, _auth_id, id_cliente)
        Dim id_tipo_fichero As Integer = it.Tag
        Dim cod_empleado As Integer = -1

        'busco el codigo empleado
        Dim textbox_codigo_empleado As New TextBox
        For Each ctrl As Control In consultas.ObtenerControles(Of TextBox)(frm)
            If (ctrl.Name = "tb_codigo_empleado") Then
                textbox_codigo_empleado = ctrl
                Exit For
            End If
        Next

        'busco el nif
        Dim textbox_nif As New TextBox
        For Each ctrl As Control In consultas.ObtenerControles(Of TextBox)(frm)
            If (ctrl.Name = "tb_nif") Then
                textbox_nif = ctrl
                Exit For
            End If
        Next

        Dim textbox_codigo As New TextBox
        For Each ctrl As Control In consultas.ObtenerControles(Of TextBox)(frm)
            If (ctrl.Name = "tb_codigo") Then
                textbox_codigo = ctrl
                Exit For
            End If
        Next

        Dim dtg_empleados As New DataGridView
        For Each ctrl As Control In consultas.ObtenerControles(Of DataGridView)(frm)
            If (ctrl.Name = "dtg_empleados") Then
                dtg_empleados = ctrl
                Exit For
            End If
        Next

        ' Same identification rule as subir_documento: the NIF is required unless both the
        ' employee code box and tb_codigo have text.
        If (textbox_codigo_empleado.Text = "" Or textbox_codigo.Text = "") Then
            If (textbox_nif.Text = "") Then
                MsgBox("No hay datos para buscar. Proceso cancelado")
                Return resultado
            End If
        Else
            cod_empleado = textbox_codigo_empleado.Text
        End If


        Dim id_dato_solicitud_altabaja As String = ""
        Dim nif As String = textbox_nif.Text
        Dim fila As Integer = -1
        If (cod_empleado > 0) Then
            For Each row In dtg_empleados.Rows
                If (Not IsDBNull(dtg_empleados.Rows(row.Index()).Cells("cod_empleado").Value)) Then
                    If (dtg_empleados.Rows(row.Index()).Cells("cod_empleado").Value = cod_empleado) Then
                        fila = dtg_empleados.Rows.IndexOf(row)
                        Exit For
                    End If
                End If
            Next
        Else

            For Each row In dtg_empleados.Rows
                If (Not IsDBNull(dtg_empleados.Rows(row.Index()).Cells("nif").Value)) Then
                    If (dtg_empleados.Rows(row.Index()).Cells("nif").Value = nif) Then
                        fila = dtg_empleados.Rows.IndexOf(row)
                        Exit For
                    End If
                End If
            Next
        End If

        ' Without a matching grid row there is no request data to link to, so the toggle is
        ' abandoned.
        If (fila <> -1) Then
            id_dato_solicitud_altabaja = dtg_empleados.Rows(fila).Cells("id_dato_solicitud_altabaja").Value
        Else
            MsgBox("No hay documentacion vinculada. Proceso cancelado")
            Return resultado
        End If

        Dim cod_estado_solicitud As Integer = -1

        ' Integer.Parse throws if tb_codigo's Tag is not numeric; there is no Try in this method,
        ' so the exception reaches the caller.
        Dim tag_textbox_codigo As Integer = Integer.Parse(textbox_codigo.Tag)
        'Necesitos el id del fichero

        Dim id_upload_documento As String = consultas.consulta_string("SELECT id_upload_documento_altabaja FROM documentos_altasbajas_uploads WHERE f_eliminar IS NULL AND id_tipo_fichero = " & id_tipo_fichero & " AND (id_dato_solicitud_altabaja = " & id_dato_solicitud_altabaja & " OR cod_empleado = " & cod_empleado & ") ORDER BY id_upload DESC LIMIT 1;", "id_upload_documento_altabaja")

        ' The upload lookup above matches either the request row or the employee code and takes
        ' the highest id_upload. On the NIF route cod_empleado is -1, so only the request row can
        ' match.
        If (it.Text = "Quitar adjunto") Then
            'Hacemos consulta
            'buscamos el id
            cod_estado_solicitud = consultas.consulta_string("SELECT id_documento_adjunto FROM cptcn_altasbajas_solicitud_documentos_adjuntos WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & tag_textbox_codigo & " AND id_upload_documento_altabaja = " & id_upload_documento, "id_documento_adjunto")

            'hacemos un update marcando f_eliminar y e_eliminar del adjunto
            cod_estado_solicitud = consultas.ejecutar_update("UPDATE cptcn_altasbajas_solicitud_documentos_adjuntos SET f_eliminar = Now(), e_eliminar = " & _auth_id & " WHERE id_documento_adjunto = " & cod_estado_solicitud)

            ' The item's colour and text flip back so the next click adds the document again.
            it.BackColor = Color.PaleTurquoise
            MsgBox("El documento no se adjunta")
            it.Text = "Adjuntar Documento"

            resultado = False
        Else
            Dim lst_campos_documentos_adjuntos As New DataTable
            'Hay que consultar si tiene subido archivo
            If (id_upload_documento <> "") Then
                'creamos el dt para la insercion
                lst_campos_documentos_adjuntos.Columns.Add("id_upload_documento_altabaja")
                lst_campos_documentos_adjuntos.Columns.Add("id_solicitud_altabaja")
                lst_campos_documentos_adjuntos.Columns.Add("e_crear")
                lst_campos_documentos_adjuntos.Columns.Add("f_crear")
                ' Links the upload to the request id from tb_codigo's Tag, stamped with the
                ' current identifier and local time.
                lst_campos_documentos_adjuntos.Rows.Add(id_upload_documento, tag_textbox_codigo, _auth_id, Now)

                'hacemos un insert y guardamos el dt
                cod_estado_solicitud = consultas.insert_tabla(lst_campos_documentos_adjuntos, "cptcn_altasbajas_solicitud_documentos_adjuntos")

                it.BackColor = Color.PaleGreen
                MsgBox("Documento listo para adjuntar")
                ' The text change makes the next click on this item take the removal branch.
                it.Text = "Quitar adjunto"
                resultado = True
            End If
        End If

        Return resultado
    End Function

    Public Function ver_documento(frm As Form, it As ToolStripMenuItem)
        ' Opens the newest active upload of the menu item's document type in a Visor window,
        ' reusing an open viewer if there is one. The function has no As clause, so it returns
        ' Object, and every exit returns the boxed False in doc_adjuntos.
        Dim consultas As New ConsultasCaptador(asunto, _auth_id, id_cliente)
        Dim clase_pdf As New Clase_VisorPDF(asunto, _auth_id, id_cliente)
        Dim doc_adjuntos = False
        Dim id_tipo_fichero As Integer = it.Tag
        Dim cod_empleado As Integer = -1

        'busco el codigo empleado
        Dim textbox_codigo_empleado As New TextBox
        For Each ctrl As Control In consultas.ObtenerControles(Of TextBox)(frm)
            If (ctrl.Name = "tb_codigo_empleado") Then
                textbox_codigo_empleado = ctrl
                Exit For
            End If
        Next

        'busco el nif
        Dim textbox_nif As New TextBox
        For Each ctrl As Control In consultas.ObtenerControles(Of TextBox)(frm)
            If (ctrl.Name = "tb_nif") Then
                textbox_nif = ctrl
                Exit For
            End If
        Next

        Dim textbox_codigo As New TextBox
        For Each ctrl As Control In consultas.ObtenerControles(Of TextBox)(frm)
            If (ctrl.Name = "tb_codigo") Then
                textbox_codigo = ctrl
                Exit For
            End If
        Next

        Dim dtg_empleados As New DataGridView
        For Each ctrl As Control In consultas.ObtenerControles(Of DataGridView)(frm)
            If (ctrl.Name = "dtg_empleados") Then
                dtg_empleados = ctrl
                Exit For
            End If
        Next

        ' Same identification rule as the upload and attach methods: the NIF is needed unless both
        ' the employee code box and tb_codigo are filled.
        If (textbox_codigo_empleado.Text = "" Or textbox_codigo.Text = "") Then
            If (textbox_nif.Text = "") Then
                MsgBox("No hay datos para buscar. Proceso cancelado")
                Return doc_adjuntos
            End If
        Else
            cod_empleado = textbox_codigo_empleado.Text
        End If


        Dim id_dato_solicitud_altabaja As String = ""
        Dim tag_textbox_codigo As Integer = Integer.Parse(textbox_codigo.Tag)
        Dim nif As String = textbox_nif.Text
        Dim fila As Integer = -1

        If (cod_empleado > 0) Then
            For Each row In dtg_empleados.Rows
                If (Not IsDBNull(dtg_empleados.Rows(row.Index()).Cells("cod_empleado").Value)) Then
                    If (dtg_empleados.Rows(row.Index()).Cells("cod_empleado").Value = cod_empleado) Then
                        fila = dtg_empleados.Rows.IndexOf(row)
                        Exit For
                    End If
                End If
            Next
        Else

            For Each row In dtg_empleados.Rows
                If (Not IsDBNull(dtg_empleados.Rows(row.Index()).Cells("nif").Value)) Then
                    If (dtg_empleados.Rows(row.Index()).Cells("nif").Value = nif) Then
                        fila = dtg_empleados.Rows.IndexOf(row)
                        Exit For
                    End If
                End If
            Next
        End If

        If (fila <> -1) Then
            id_dato_solicitud_altabaja = dtg_empleados.Rows(fila).Cells("id_dato_solicitud_altabaja").Value
        Else
            MsgBox("No hay documentacion vinculada. Proceso cancelado")
            Return doc_adjuntos
        End If

        'Así recibe varias pestañas
        Dim formulario As New Form
        formulario = it.GetCurrentParent().FindForm()

        'enlaza con el botón a través del tag que recoge el id_tipo_fichero y recoge la ventana
        Dim boton As New Button
        Dim dt_data_id_doc = New Hashtable
        ' The document-type lookup returns a Hashtable; its id_ruta entry decides which remote
        ' folder the viewer reads from.
        dt_data_id_doc = consultas.consulta_id_documento(id_tipo_fichero)
        Dim id_gestordocumental As Integer
        Dim tabla_upload As String = ""
        Dim id_ruta As Integer
        For Each item As DictionaryEntry In dt_data_id_doc
            If (item.Key = "id_gestordocumental") Then
                id_gestordocumental = item.Value
            ElseIf (item.Key = "tabla_upload") Then
                tabla_upload = item.Value
            ElseIf (item.Key = "id_ruta") Then
                id_ruta = item.Value
            End If
        Next

        Dim ruta As String = consultas.consulta_string("SELECT ruta FROM rutas WHERE id_ruta = " & id_ruta, "ruta")
        ' Picks the highest id_upload among active uploads of this type matching the request row
        ' or employee code.
        Dim id_upload As String = consultas.consulta_string("SELECT id_upload FROM documentos_altasbajas_uploads WHERE f_eliminar IS NULL AND (id_dato_solicitud_altabaja = " & id_dato_solicitud_altabaja & " OR cod_empleado =" & cod_empleado & ")
AND id_tipo_fichero = " & id_tipo_fichero & " ORDER BY id_upload DESC LIMIT 1;", "id_upload")
        Dim ventana_visor As New Visor()
        Dim visor_abierto As Boolean = False
        If (id_upload = "") Then
            MsgBox("No hay documentacion vinculada")
            Return doc_adjuntos
        Else
            ' Open forms are matched by their Name "Visor"; if several match, the last one found
            ' is reused.
            For Each formulario_abierto As Form In Application.OpenForms
                If (formulario_abierto.Name = "Visor") Then
                    visor_abierto = True
                    ventana_visor = formulario_abierto
                End If
            Next
            ' An open viewer is asked to load the document and the control it returns is added to
            ' it. A new viewer instead gets the ids, upload and folder set as properties before
            ' Show.
            If (visor_abierto = True) Then
                ventana_visor.Focus()
                Dim objeto As New Object
                objeto = ventana_visor.abrir_documento_upload(id_upload, ruta)
                ventana_visor.Controls.Add(objeto)
            Else
                ventana_visor = New Visor
                ventana_visor._auth_id = Me._auth_id
                ventana_visor.id_asunto_ = Me.asunto
                ventana_visor.id_cliente_ = Me.id_cliente
                ventana_visor._id_upload = id_upload
                ventana_visor._directory_tipo = ruta

                ventana_visor.Show()
                ventana_visor.Focus()
            End If
            Return doc_adjuntos
        End If
    End Function
    Public Sub email_encuesta_seguridad()
        ' Loads the pre- and post-message texts of template 31, then selects a fixed list of
        ' employees with a contract covering the date set in the query, in company 100. One
        ' recipient row per employee with a phone is inserted into c_destinatarios for a fixed
        ' remittance id. Each row carries the greeting, name, survey link and a per-recipient
        ' hash.
        Dim consultas As New ConsultasCaptador(asunto, _auth_id, id_cliente)
        Dim campaña As String = ""
        Dim sql_destinatario As String = ""
        Dim texto_previo As String = ""
        Dim texto_Posterior As String = ""
        Dim url_encuesta As String = "https://es.research.net/r/ENCUESTA-2023"
        Dim cnx = New Conexion()
        ' This local connection shadows the class field; it is opened only if not already open,
        ' and used both for the template read and for every insert.
        If (cnx.isOpen = False) Then
            cnx.abrirConexion()
        End If
        sql_destinatario = "SELECT * FROM c_plantillas WHERE id_plantilla = 31"
        Dim lect As MySqlDataReader = cnx.consulta(sql_destinatario)
        ' If several template rows came back, the last one's texts would be kept; the reader is
        ' closed before the connection is reused for inserts.
        While (lect.Read())
            texto_previo = lect("texto_plantilla_prev")
            texto_Posterior = lect("texto_plantilla_post")
        End While
        lect.Close()
        Dim dt As New DataTable
        ' The first statement sets the session variable @fecha read by the second, so both
        ' statements must run on the same connection in one call. The phone is the current line
        ' number, else personal phone 1, else personal phone 2, upper-cased.
        dt = consultas.consulta_datatable("SET @fecha:='2023-07-11';
WITH jr AS (WITH  tlf as (SELECT a.cod_empleado, UCASE(IF(NOT ISNULL(a.num_largo), a.num_largo, if(NOT ISNULL(a.tlf_personal_1), a.tlf_personal_1, a.tlf_personal_2))) as telefono FROM (SELECT e.cod_empleado, e.tlf_personal_1, e.tlf_personal_2, l.num_largo FROM empleados AS e LEFT JOIN historico_lineas_empleados AS hl ON e.cod_empleado = hl.id_empleado AND (hl.f_fin IS NULL OR hl.f_fin > NOW()) AND hl.f_inicio <= NOW() LEFT JOIN lineas_telefonicas AS l ON hl.id_linea = l.id_linea LEFT JOIN historico_contratos AS hc ON hc.cod_empleado = e.cod_empleado AND hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 WHERE hc2.cod_empleado = e.cod_empleado)  GROUP BY e.cod_empleado) as a),

		hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 
					WHERE ((hc.f_baja > ADDDATE(NOW(),1) or hc.f_baja IS NULL)))
SELECT DISTINCT e.cod_empleado, 
tlf.telefono,
IFNULL(pm_jr.puesto, IFNULL(pm_fr.puesto, IFNULL(CONCAT(hc.oficio_gestoria,' ', hc.categoria_gestoria), e.oficio))) as puesto	
FROM  empleados as e 
LEFT JOIN tlf ON tlf.cod_empleado=e.cod_empleado
LEFT JOIN cptcn_categorias_jr AS jr on jr.cod_empleado=e.cod_empleado AND jr.f_eliminar IS NULL 
LEFT JOIN empleados_dlg_gestion AS g ON g.id_empleado=e.cod_empleado AND g.f_fin IS NULL 
LEFT JOIN fr_hist_puestos_empleado as fr on fr.id_empleado=e.cod_empleado AND fr.f_fin IS NULL
LEFT JOIN hc on hc.cod_empleado = e.cod_empleado and hc.f_alta = (select max(h.f_alta) FROM historico_contratos as h where h.cod_empleado=e.cod_empleado)
LEFT JOIN excel_puestos_solvirel as pm_jr ON pm_jr.id_puesto=jr.id_puesto
LEFT JOIN excel_puestos_solvirel as pm_fr ON pm_fr.id_puesto=fr.id_puesto
GROUP BY e.cod_empleado 
ORDER BY e.cod_empleado)
 
SELECT DISTINCT 
e.nombre, 
UCASE(concat(e.apellidos, ', ', e.nombre)) AS nombre_completo, 
e.cod_empleado as codigo,
jr.telefono
FROM empleados as e 
LEFT JOIN jr on jr.cod_empleado=e.cod_empleado 
INNER JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado AND (@fecha >= hc.f_alta AND (@fecha <= hc.f_baja OR hc.f_baja IS NULL)) 
INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa=100 
WHERE e.cod_empleado in (2202,3802,3804,3889,3896,3940,3988,4321,4327,4334,4342,4348,4352,4387,4453,4504,4620,4698,4806,4811,4823,4856,4949,4982,5016,5027,5034,5058,5103,5305,5393,5428,5466,5581,5588,5646,5691,5764,
5772,5775,5849,5898,5943,6238,6356,6822,7065,7218,7386,7419,7425,7429,7437,7448,7450,7458,7459,7479,7482,7492,7493,7495,7496,7502,7512,7517,7523,7524,7528,7548,7550,7573,7584,7586,7587,7593,7612,7631,8011,8021,8024,
8027,8030,8044,8045,8149,8159,8161,8179,8185,8188,8190,8197,8199,8204,8208,8209,8210,8214,8217,8220,8228,8236,8261,8298,8307,8334,8338,8347,8395,2108,4341,5307,5551,5563,6761,7572,8618,9176,10477,10493,10588,10662,
11016,11580,11904,11913,11937,11950,12001,12002,12003,12004,12005,12006,12007,12008,12009,12010,12011,12012,12013,12014,12015,12017,12018,12019,12020,12021,12022,12023,12024,12025,12026,12028,12029,12031,12032,12034,
12035,12037,12038,12039,12040,12041,12050,12076,12077,12192,12199,12206,12210,12247,12260,12264,12266,12268,12269,12270,12275,12276,12277,12278,12279,12280,12281,12282,12283,12284,12285,51892) ORDER BY codigo ASC")
        ' The greeting is computed once and shared by every recipient in this run.
        Dim id_saludo As String = valor_saludo()
        Dim id_remesa As Integer = 105518
        For Each row In dt.Rows
            Dim nombre As String = ""
            Dim telefono As String = ""
            Dim mensaje_prev As String = ""
            ' The employee code feeds both the inserted row and the hash seed.
            Dim cod_destinatario As Integer = row("codigo")
            nombre = row("nombre")
            ' A NULL phone becomes "", and such employees get no recipient row.
            telefono = IIf(IsDBNull(row("telefono")), "", row("telefono"))
            mensaje_prev = texto_previo.Replace("@saludo", id_saludo).Replace("@nombre", nombre)

            If (telefono <> "") Then
                ' The hash seed is the fixed alphabet followed by the employee code, for example
                ' 4321 appended to 62 characters, giving 66. The characters are shuffled randomly,
                ' hashed with MD5 and Base64-encoded, so the same employee gets a different hash
                ' on each run.
                Dim hash As String = generarMD5(randomizeString("0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ" & cod_destinatario))
                campaña = "INSERT INTO c_destinatarios(id_remesa, cod_empleado_dest, texto_mensaje_prev, texto_link, texto_mensaje_post, hash, tlf_casado, fh_entrada) 
            VALUES(" & id_remesa & ", " & cod_destinatario & ", '" & escapar_sql(mensaje_prev) & "', '" & escapar_sql(url_encuesta) & "', '" & escapar_sql(texto_Posterior) & "', '" & escapar_sql(hash) & "', '" & escapar_sql(telefono) & "', NOW())"
                ' One INSERT per recipient; every text value goes through escapar_sql before being
                ' quoted.
                cnx.manipuladorDatos(campaña)
            End If
        Next
    End Sub
    Public Function valor_saludo() As String
        Dim consultas As New ConsultasCaptador(asunto, _auth_id, id_cliente)
        ' Two-step lookup: the stored default for @saludo is itself SQL text, which is then
        ' executed and its "resultado" column returned as the greeting. The stored value must be a
        ' query producing that column.
        Dim valor_pred As String = consultas.consulta_string("SELECT valor_pred FROM c_variables WHERE variable = '@saludo'", "valor_pred")
        valor_pred = consultas.consulta_string(valor_pred, "resultado")
        Return valor_pred
    End Function
    Private Function escapar_sql(ByVal valor As String) As String
        ' Nothing becomes "". Backslashes are doubled and single quotes doubled, so It's C:\
        ' becomes It''s C:\\ for a single-quoted MySQL literal.
        If valor Is Nothing Then Return ""
        Return valor.Replace("\", "\\").Replace("'", "''")
    End Function
    Private Function randomizeString(ByVal InitialString As String) As String
        ' Produces a random permutation of the input: the loop repeatedly takes a random index
        ' among the remaining characters, appends that character and removes it.
        Dim rand As RandomNumberGenerator = RandomNumberGenerator.Create()
        Dim randomisedSource As New StringBuilder()
        Dim randomisedData As New StringBuilder()
        ' Input containing "name" is cut just after its first occurrence. For example, "xnameyz"
        ' becomes "xname" before shuffling.
        If InitialString.Contains("name") Then
            InitialString = InitialString.Substring(0, InitialString.IndexOf("name") + 4)
        End If
        randomisedSource.Append(InitialString)
        Dim selectedElementIndex As Integer
        ' An upper bound of 3 gives four bytes, exactly what ToUInt32 reads.
        Dim bytesAleatorios(3) As Byte
        While randomisedSource.Length > 0
            rand.GetBytes(bytesAleatorios)
            ' The random 32-bit value is reduced modulo the remaining length. For example, a value
            ' of 7 with 3 characters left picks index 1.
            selectedElementIndex = CInt(BitConverter.ToUInt32(bytesAleatorios, 0) Mod CUInt(randomisedSource.Length))
            randomisedData.Append(randomisedSource(selectedElementIndex))
            randomisedSource.Remove(selectedElementIndex, 1)
        End While
        rand.Dispose()
        Return randomisedData.ToString()
    End Function

    Public Function generarMD5(ByVal sCadena As String) As String
        ' UnicodeEncoding hashes the UTF-16 little-endian bytes of the string, so the result
        ' differs from an MD5 of its UTF-8 bytes. The 16-byte digest always encodes to 24 Base64
        ' characters ending in "==".
        Dim Uni As New System.Text.UnicodeEncoding()
        Dim MD5 As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim miMD5() As Byte = MD5.ComputeHash(Uni.GetBytes(sCadena))
        Return Convert.ToBase64String(miMD5)
    End Function
    Public Shared Function comvertToHTML_tabla_volver_a_llamar(ByVal texto As String, ByVal dt As DataTable) As AlternateView
        ' Builds the HTML view of the "volver a llamar" email. The resource template's {{imagen}},
        ' {{texto}} and {{tabla}} markers are filled, and the signature image travels as a linked
        ' resource referenced by "cid:IMG1".
        Dim str As String = ""
        Dim objResource As LinkedResource = Nothing
        Dim img1 As String = ""
        img1 = "<img src='cid:IMG1'/>"

        Dim ic As New ImageConverter
        Dim ImageBytes As Byte() = ic.ConvertTo(My.Resources.firma_solvirel, GetType(Byte()))
        Dim ms As New MemoryStream(ImageBytes)
        objResource = New LinkedResource(ms, System.Net.Mime.MediaTypeNames.Image.Gif)
        ' This ContentId must equal the name after "cid:" in img1, or mail clients cannot resolve
        ' the embedded image.
        objResource.ContentId = "IMG1"
        Dim correoVolverallamar As String = My.Resources.correo_volver_a_llamar.Trim()
        ' For a table with no rows this is Nothing, and String.Replace with a Nothing replacement
        ' simply removes the {{tabla}} marker.
        Dim tablaHTML = convertir_datatable_a_html(dt)
        correoVolverallamar = correoVolverallamar.Replace("{{imagen}}", img1)
        correoVolverallamar = correoVolverallamar.Replace("{{texto}}", texto)
        correoVolverallamar = correoVolverallamar.Replace("{{tabla}}", tablaHTML)

        Dim alv As AlternateView = AlternateView.CreateAlternateViewFromString(correoVolverallamar, System.Text.Encoding.UTF8, System.Net.Mime.MediaTypeNames.Text.Html)
        alv.LinkedResources.Add(objResource)
        Return alv
    End Function
    Public Shared Function convertir_datatable_a_html(ByVal dt As DataTable) As String
        ' Renders a DataTable as an HTML table: a header row of column names and one row per data
        ' row with each cell's ToString value. With zero rows nothing is assigned, so the function
        ' returns Nothing.
        Dim tabla As String
        Dim primera_fila As String
        Dim cabeceras As String
        Dim estructura_prestadora As String
        Dim fila_prestadora As String
        Dim fin_tabla As String

        If (dt.Rows.Count() <= 0) Then
        Else
            estructura_prestadora = "<table class=MsoTable15List6Colorful border=1 cellspacing=0 cellpadding=0
 style='border-collapse:collapse;border:none;mso-border-alt:solid windowtext 1.5pt;
 mso-yfti-tbllook:1184;mso-padding-alt:0cm 5.4pt 0cm 5.4pt;mso-border-insideh:
 1.5pt solid windowtext;mso-border-insidev:1.5pt solid windowtext'>" & vbCr
            cabeceras = "<tr style='mso-yfti-irow:-1;mso-yfti-firstrow:yes;mso-yfti-lastfirstrow:yes'>" & vbCr
            For Each column As DataColumn In dt.Columns
                cabeceras &= "<th style='mso-yfti-irow:-1;mso-yfti-firstrow:yes;mso-yfti-lastfirstrow:yes'>" & column.ColumnName & "</th>" & vbCr
            Next
            cabeceras += "</tr>" & vbCr

            primera_fila = "<tr style='mso-yfti-irow:-1;mso-yfti-firstrow:yes;mso-yfti-lastfirstrow:yes'>" & vbCr & cabeceras & vbCr & "</tr>"
            fila_prestadora = "<tr style='mso-yfti-irow:-1;mso-yfti-firstrow:yes;mso-yfti-lastfirstrow:yes'>" & vbCr
            ' Each data row is appended, closed, and followed by the opening tag of the next row,
            ' so the text always ends with one unused opening tag.
            For Each row As DataRow In dt.Rows
                Dim str As String = ""
                For Each column In dt.Columns
                    ' DBNull cells render as an empty string through ToString.
                    str += "<td valign=top;border:solid windowtext 1.5pt;" & vbCrLf & "  padding:0cm 5.4pt 0cm 5.4pt'>" & row.Item(column).ToString() & "</td>" & vbCr
                Next
                fila_prestadora += str & vbCr & "</tr>" & vbCr & "<tr style='mso-yfti-irow:-1;mso-yfti-firstrow:yes;mso-yfti-lastfirstrow:yes'>" & vbCr
            Next
            ' The trailing opening tag is 77 characters plus a vbCr, 78 in all, so cutting 78
            ' removes exactly that dangling "<tr ...>".
            fila_prestadora = fila_prestadora.Substring(0, fila_prestadora.Length - 78)
            fin_tabla = "</table>"

            tabla = estructura_prestadora & cabeceras & fila_prestadora & fin_tabla
            convertir_datatable_a_html = tabla
        End If
    End Function

    Public Function enviar_volver_a_llamar(ByVal cuenta_mail As String, ByVal pass As String, ByVal asunto As String, ByVal destinatarios As List(Of String), ByVal concopia As List(Of String), ByVal adjuntos As List(Of String), ByVal texto As String, ByVal dt As DataTable) As Long
        ' Sends an HTML email from the given account to the given To and CC lists, with file
        ' attachments and the templated body built by comvertToHTML_tabla_volver_a_llamar. It
        ' returns 1 once Send returns and 0 after any caught exception.
        Dim resultado As Long = 0
        Try
            'direccion servidor correo
            Dim SmtpServer As New SmtpClient(My.Settings.ServidorSMTP, 587)
            Dim mensaje As New MailMessage
            Dim textDestinatario As String = ""
            Dim textoCopy As String = ""
            ' Recipients are joined by prepending and split again, so they are added in reverse
            ' order. If both lists are empty the message has no recipients, and SmtpClient.Send
            ' throws into the Catch.
            If (destinatarios.Count() <> 0) Then
                For Each correo As String In destinatarios
                    textDestinatario = correo & ";" & textDestinatario
                Next
                textDestinatario = textDestinatario.Substring(0, textDestinatario.Length - 1)
                Dim mailDestino() As String = textDestinatario.Split(";")
                If mailDestino.Count() > 0 Then
                    For Each correo As String In mailDestino
                        Dim copia As New MailAddress(correo)
                        mensaje.[To].Add(copia)
                    Next
                End If
            End If


            If (concopia.Count() <> 0) Then
                For Each correo As String In concopia
                    textoCopy = correo & ";" & textoCopy
                Next
                textoCopy = textoCopy.Substring(0, textoCopy.Length - 1)
                Dim mailCC() As String = textoCopy.Split(";")
                If mailCC.Count() > 0 Then
                    For Each correo As String In mailCC
                        Dim copia As New MailAddress(correo)
                        mensaje.CC.Add(copia)
                    Next
                End If

            End If
            mensaje.From = New MailAddress(cuenta_mail)
            mensaje.IsBodyHtml = True
            mensaje.Subject = asunto
            mensaje.IsBodyHtml = True

            If (adjuntos.Count() <> 0) Then
                For Each attachmentFilePath As String In adjuntos
                    ' A path longer than 254 characters is first copied to its bare file name,
                    ' which is relative to the current working directory. File.Copy throws if a
                    ' file with that name is already there.
                    If attachmentFilePath.Length() > 254 Then
                        Dim nombre_del_archivo As String = attachmentFilePath.Split("\")(attachmentFilePath.Split("\").Count() - 1)
                        Dim nuevo_archivo_a_adjuntar As String = nombre_del_archivo
                        System.IO.File.Copy(attachmentFilePath, nuevo_archivo_a_adjuntar)
                        attachmentFilePath = nuevo_archivo_a_adjuntar
                    End If
                    Dim attch As New Attachment(attachmentFilePath)
                    mensaje.Attachments.Add(attch)
                Next
            End If

            ' The HTML travels as an alternate view with its embedded image, while Body is left
            ' empty.
            Dim html As AlternateView = comvertToHTML_tabla_volver_a_llamar(texto, dt)
            mensaje.AlternateViews.Add(html)
            ' The login uses the caller's account and password, the same account placed in From.
            SmtpServer.Credentials = New NetworkCredential(cuenta_mail, pass)
            SmtpServer.EnableSsl = True
            SmtpServer.Send(mensaje)
            ' Set only after Send returns; any failure skips it and the Catch reports 0.
            resultado = 1

            For Each attachmentFilePath As String In adjuntos
                Dim attch2 As New Attachment(attachmentFilePath)
                attch2.Dispose()
            Next
            mensaje.Attachments.Clear()
        Catch ex As Exception
            ' Any failure is shown to the user and reported to the caller as 0.
            MsgBox("Excepcion: " & ex.Message)
            resultado = 0
        End Try
        Return resultado
    End Function
End Class
