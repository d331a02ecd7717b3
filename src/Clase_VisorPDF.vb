' Builds the three-button row used for documentation entries and uploads a chosen local file. To
' upload, it hashes the file, looks the hash up in the uploads table, inserts a new uploads row to
' get its id, and sends the file by SFTP under the name id plus extension. The insert must come
' before the transfer, because the remote file name is the id the insert returns. Each query opens
' its own Conexion through consulta_string or ejecutar_insert and closes it afterwards. SQL is
' built by concatenation, with escapar_sql wrapping text values in registro_tabla_uploads and
' existe_ubyquo.
Imports MySqlConnector
Public Class Clase_VisorPDF
    Public _auth_id As String
    Public _permisos As ArrayList
    Public id_asunto As Integer
    Public id_cliente As Integer
    ''' <summary>
    ''' id_asunto and id_cliente arrive as strings and are converted to Integer when assigned, so
    ''' each must hold a whole number or the conversion throws.
    ''' </summary>
    Sub New(id_asunto As String, _auth_id As String, id_cliente As String)

        Me.id_asunto = id_asunto
        Me._auth_id = _auth_id
        Me.id_cliente = id_cliente
    End Sub
    'Botones del Datagrid de fichas anteriores
    Public Function botonera_Pdf(id_tabla_documentacion As Integer) As TableLayoutPanel
        ' Returns a one-row panel holding upload, view and download buttons. Each button name ends
        ' in id_tabla_documentacion, so id 42 gives btnup_42, btnvisor_42 and btndown_42.
        Dim tlp As New TableLayoutPanel
        With tlp
            .Name = "tlp_pdf"
            .Dock = DockStyle.Fill
        End With
        Dim btnupload As New Button
        With btnupload
            .Name = "btnup_" & id_tabla_documentacion
            .Text = ""
            .BackgroundImage = My.Resources.boton_up
            .TextImageRelation = TextImageRelation.Overlay
            .BackgroundImageLayout = ImageLayout.Zoom
            .TextAlign = ContentAlignment.MiddleCenter
            .ImageAlign = ContentAlignment.MiddleCenter
            .FlatStyle = FlatStyle.Standard
            .Dock = DockStyle.Fill
            .Margin = New Padding(1)
        End With
        Dim btnView As New Button
        With btnView
            .Name = "btnvisor_" & id_tabla_documentacion
            .Text = ""
            .BackgroundImage = My.Resources.factura
            .TextImageRelation = TextImageRelation.Overlay
            .BackgroundImageLayout = ImageLayout.Zoom
            .TextAlign = ContentAlignment.MiddleCenter
            .Dock = DockStyle.Fill
            .Margin = New Padding(1)
        End With
        Dim btndownload As New Button
        With btndownload
            .Name = "btndown_" & id_tabla_documentacion
            .Text = ""
            .BackgroundImage = My.Resources.boton_down
            .TextImageRelation = TextImageRelation.Overlay
            .BackgroundImageLayout = ImageLayout.Zoom
            .TextAlign = ContentAlignment.MiddleCenter
            .ImageAlign = ContentAlignment.MiddleCenter
            .FlatStyle = FlatStyle.Standard
            .Dock = DockStyle.Fill
            .Margin = New Padding(1)
        End With
        ' Column styles are added in the same order as the columns the buttons fill, so style
        ' index 0, 1 and 2 match the 30/40/30 percent split left to right.
        tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 30.0F))
        tlp.Controls.Add(btnupload, 0, 0)
        tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 40.0F))
        tlp.Controls.Add(btnView, 1, 0)
        tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 30.0F))
        tlp.Controls.Add(btndownload, 2, 0)
        Return tlp
    End Function

    ''' <summary>
    ''' Creates the folder only when it is absent and returns the path with a backslash appended,
    ''' e.g. "C:\x" becomes "C:\x\".
    ''' </summary>
    Private Function crear_directorio(ruta As String) As String
        If System.IO.Directory.Exists(ruta) = False Then
            System.IO.Directory.CreateDirectory(ruta)
        End If
        Return ruta + "\"
    End Function
    'un click sobre boton de documentacion
    Private Sub Button_SubirDocumentacion(sender As Button, e As EventArgs)

        'pedimos al usuario la ruta de donde viene el archivo
        crear_directorio("C:\Solvirel_SeleccionPersonal\Gestor_Documental")
        Dim ruta_origen_defecto As String = "C:\Solvirel_SeleccionPersonal\Gestor_Documental"
        Dim openFileDialog As New OpenFileDialog()
        ' Cancelling the dialog leaves before any hashing, database write or connection happens.
        If openFileDialog.ShowDialog() = DialogResult.Cancel Then Return

        Dim nombre As String = openFileDialog.FileName
        ' FileName is an absolute path, and Path.Combine returns a rooted second argument
        ' unchanged, so ruta_origen is exactly the file the user picked.
        Dim ruta_origen As String = System.IO.Path.Combine(ruta_origen_defecto, nombre)

        Dim ruta_destino As String = "/var/www/html/portalSolvirel/uploads/fact_aloj"

        ' Takes the text after the last dot of the whole path, so "C:\docs\acta.v2.pdf" gives
        ' "pdf".
        Dim extension As String = ruta_origen.Split(".")(ruta_origen.Split(".").Count - 1)
        ' existe_upload hashes the file itself; the hash computed next is the one stored with the
        ' new row.
        Dim existe As Boolean = existe_upload(ruta_origen)
        Dim tamano As Long = FileLen(ruta_origen)
        Dim hash As String = CreateMD5Sum(ruta_origen)
        ' A file whose MD5 already appears in uploads is never inserted or sent again, whatever
        ' its name.
        If existe = False Then
            'insertamos registro y recogemos el id del documento guardado en tabla uploads
            Dim id_upload As Integer = registro_tabla_uploads(ruta_origen, 68, tamano, hash)
            'subirmos el archivo con el nombre que es el id_archivo que le ha asignado tabla uploads
            Dim sftpClient = New Renci.SshNet.SftpClient(My.Settings.ServidorSFTP, 222, "usuario_sftp", My.Settings.ClaveSFTP)

            ' The connection is made only after the row exists, so a failed connection leaves an
            ' uploads row with no remote file.
            sftpClient.Connect()
            If Not sftpClient.Exists(ruta_destino) Then
                sftpClient.CreateDirectory(ruta_destino)
            End If
            ' Changing into the target directory lets UploadFile take a bare name instead of a
            ' full remote path.
            sftpClient.ChangeDirectory(ruta_destino)
            Dim fs As System.IO.FileStream = New System.IO.FileStream(ruta_origen, IO.FileMode.Open)
            sftpClient.BufferSize = 4 * 1024
            ' The remote name is the new id plus the extension, so id 125 for "acta.pdf" is stored
            ' as "125.pdf".
            sftpClient.UploadFile(fs, id_upload & "." & extension)
            ruta_origen = Nothing
            sftpClient.Disconnect()
        Else
            MsgBox("el documento ya existe. Proceso cancelado")
        End If
    End Sub
    'retorna un md5 pasandole una ruta
    Public Function CreateMD5Sum(MiArchivo As String) As String
        Using md5 = System.Security.Cryptography.MD5.Create
            Using stream = System.IO.File.OpenRead(MiArchivo)
                Dim hash = md5.ComputeHash(stream)
                ' BitConverter yields dash-separated uppercase hex such as "9E-10-7D…"; removing
                ' the dashes leaves the 32-character form used as the uploads hash.
                Return BitConverter.ToString(hash).Replace("-", String.Empty)
            End Using
        End Using
    End Function
    'comprueba si el archivo existe en base de datos segun el hash
    Public Function existe_upload(ruta As String) As Boolean
        Dim existe As Boolean = False
        Dim hash As String = CreateMD5Sum(ruta)
        ' consulta_string returns "" when no row matches, and IsNumeric("") is False, so only a
        ' found id_upload makes the result True.
        Dim id_upload As String = consulta_string("SELECT id_upload FROM uploads WHERE hash = '" & hash & "'", "id_upload")
        If IsNumeric(id_upload) Then
            existe = True
        End If
        Return existe
    End Function
    'comprueba si el archivo existe en base de datos segun el hash
    Public Function existe_ubyquo(hash As String) As Boolean
        Dim existe As Boolean = False
        ' Same lookup pattern as existe_upload, but it takes an already computed hash and searches
        ' the email hash table.
        Dim id_hash_file As String = consulta_string("SELECT id_hash_file FROM ubyquo_uids_email_hash_files WHERE hash_file = '" & escapar_sql(hash) & "'", "id_hash_file")
        If IsNumeric(id_hash_file) Then
            existe = True
        End If
        Return existe
    End Function


    'FUNCION PARA ENCONTRAR UN DATO SEGUN CONSULTA
    Public Function consulta_string(sql As String, campo As String) As String
        ' Returns the last non-null value of campo across all returned rows, or "" when there are
        ' no rows or every value is null.
        Dim resul As String = ""
        Dim Conexion As Conexion
        Conexion = New Conexion
        If Conexion.isOpen = False Then
            Conexion.abrirConexion()
        End If
        Dim _MySqlDataReader As MySqlDataReader
        Dim _MySqlDataAdapter As New MySqlDataAdapter(sql, Conexion.conexion)
        _MySqlDataReader = Conexion.consulta(sql)
        If (_MySqlDataReader.HasRows = False) Then
            _MySqlDataReader.Close()
        Else
            While _MySqlDataReader.Read()
                If Not IsDBNull(_MySqlDataReader(campo)) Then
                    resul = _MySqlDataReader(campo)
                End If
            End While
            _MySqlDataReader.Close()
        End If
        ' The connection is closed after every query, so each call pays a fresh open.
        Conexion.cerrarConexion()
        Return resul
    End Function
    ''' <summary>
    ''' Passing -1 as id_tipo_fichero leaves that column out of the INSERT entirely; any other value
    ''' is written as a number.
    ''' </summary>
    Public Function registro_tabla_uploads(ruta As String, id_tipo_fichero As Integer, tam_bytes As Integer, hash As String) As Integer
        Dim campo_tipo_fichero As String = ""
        Dim valor_campo_tipo_documento As String = ""
        If Not id_tipo_fichero = -1 Then
            campo_tipo_fichero = ", id_tipo_fichero"
            valor_campo_tipo_documento = ", " & id_tipo_fichero
        End If
        ' The extension keeps no leading dot and is "" when the name has none, e.g. "informe.PDF"
        ' gives "PDF".
        Dim extension As String = System.IO.Path.GetExtension(ruta).TrimStart("."c)
        'obtenemos el nombre del archivo sin extension
        Dim nombre_sin_extension As String = System.IO.Path.GetFileNameWithoutExtension(ruta.Split("\")(ruta.Split("\").Count - 1))
        'obtenemos la ruta sin nombre
        ruta = ruta.Substring(0, ruta.Length - nombre_sin_extension.Length)
        ' For "C:\a\acta.pdf" with type 68 and _auth_id "u1" this inserts nombre_fichero 'acta',
        ' extension 'pdf', id_estado 3, employee 'u1', the server's current time, the size, the
        ' hash and id_tipo_fichero 68.
        Dim consulta_upload As String = "INSERT INTO uploads (nombre_fichero, extension, id_estado, id_empleado_upload, fh_upload, tam_bytes, hash" & campo_tipo_fichero & ") VALUES ('" & escapar_sql(nombre_sin_extension) & "', '" & escapar_sql(extension) & "', 3, " & vbCrLf & "'" & escapar_sql(_auth_id) & "', Now(), " & tam_bytes & ", '" & escapar_sql(hash) & "'" & valor_campo_tipo_documento & ")"

        ' The returned value is the auto-increment id of the new row, or -1 when ejecutar_insert
        ' reads no row.
        Dim id_upload_acceso As Integer = ejecutar_insert(consulta_upload)
        Return id_upload_acceso
    End Function
    'escapa un valor de texto para incluirlo entre comillas en una consulta
    Private Shared Function escapar_sql(valor As String) As String
        ' Nothing becomes an empty string, so the query gets '' instead of failing on a null
        ' reference.
        If valor Is Nothing Then Return ""
        ' Backslashes are doubled because MySQL treats them as escapes inside quoted strings, and
        ' quotes are doubled to stay inside the literal: O'Neil\x becomes O''Neil\\x.
        Return valor.Replace("\", "\\").Replace("'", "''")
    End Function
    ''' <summary>
    ''' Uploads an already registered file from a local folder, naming it id_upload.extension on the
    ''' server, and returns the id it was given.
    ''' </summary>
    Public Function Subir_archivo_sftp(nombre_sin_extension As String, extension As String, ruta_destino As String, ruta_origen As String, id_upload As Integer) As Integer
        'subirmos el archivo con el nombre que es el id_archivo que le ha asignado tabla uploads
        Dim sftpClient = New Renci.SshNet.SftpClient(My.Settings.ServidorSFTP, 222, "usuario_sftp", My.Settings.ClaveSFTP)

        sftpClient.Connect()
        If Not sftpClient.Exists(ruta_destino) Then
            sftpClient.CreateDirectory(ruta_destino)
        End If
        Dim fs As System.IO.FileStream
        ' ruta_origen is the folder of the file; Path.Combine adds the separator of the system.
        Dim nombre As String = System.IO.Path.Combine(ruta_origen, (nombre_sin_extension & "." & extension).TrimEnd("."c))
        sftpClient.ChangeDirectory(ruta_destino)
        fs = New System.IO.FileStream(nombre, IO.FileMode.Open)
        sftpClient.BufferSize = 4 * 1024
        sftpClient.UploadFile(fs, id_upload & "." & extension)
        sftpClient.Disconnect()
        Return id_upload
    End Function

    ''' <summary>
    ''' Delegates the insert of dt into the named table to ConsultasCaptador, built from this
    ''' instance's subject, user and client.
    ''' </summary>
    Public Function registro_tabla_uploads_especifica(dt As DataTable, tabla As String) As Integer
        Dim consultas_captador = New ConsultasCaptador(id_asunto, _auth_id, id_cliente)
        Dim resul = consultas_captador.insert_tabla(dt, tabla)
        Return resul
    End Function
    'ejecuta un insert y retorna el ID generado
    Public Function ejecutar_insert(sql As String) As Integer
        Dim resul As Integer
        Dim Conexion As Conexion
        Conexion = New Conexion
        If Conexion.isOpen = False Then
            Conexion.abrirConexion()
        End If
        ' LAST_INSERT_ID is tracked per connection in MySQL, so the SELECT has to run in the same
        ' batch and connection as the INSERT to return its id.
        sql = sql + "; SELECT LAST_INSERT_ID()"
        Dim _MySqlDataReader As MySqlDataReader
        Dim _MySqlDataAdapter As New MySqlDataAdapter(sql, Conexion.conexion)
        _MySqlDataReader = Conexion.consulta(sql)
        ' -1 tells the caller no id could be read.
        If (_MySqlDataReader.HasRows = False) Then
            _MySqlDataReader.Close()
            resul = -1
        Else
            While _MySqlDataReader.Read()
                ' The column is named after the expression text, so the reader looks it up as
                ' "LAST_INSERT_ID()".
                If Not IsDBNull(_MySqlDataReader("LAST_INSERT_ID()")) Then
                    resul = _MySqlDataReader("LAST_INSERT_ID()")
                End If
            End While
            _MySqlDataReader.Close()
        End If
        Conexion.cerrarConexion()
        Return resul
    End Function
End Class
