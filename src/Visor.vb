' Form that fetches one stored upload from the SFTP server into a local downloads folder and shows
' it according to its extension. PDFs go to the system's default viewer, images to a PictureBox
' that fills the form, and Word or text files open in Word, are copied to the clipboard and pasted
' as RTF into a RichTextBox. _id_upload and _directory_tipo must be set before the form loads,
' because Load passes them to abrir_documento_upload. Both closing handlers run on the Closing
' event and empty the form's controls.
Imports MySqlConnector
Imports System.ComponentModel

Public Class Visor
    Public _auth_id As String
    Public id_acceso As Integer
    Public _id_upload As Integer
    Public _directory_tipo As String
    Public _permisos As ArrayList
    Public _permisos_cptcn As ArrayList
    Public _ruta As String = ""
    Public asunto_ As String
    Public id_asunto_ As Integer
    Public cliente_ As String
    Public id_cliente_ As Integer

    ''' <summary>
    ''' Stores subject, user, client and permissions without calling InitializeComponent, and
    ''' id_cliente must be a whole-number string for its Integer conversion.
    ''' </summary>
    Sub New(asunto As String, _auth_id As String, id_cliente As String, permisos_cptcn As ArrayList)
        asunto_ = asunto
        Me._auth_id = _auth_id
        Me.id_cliente_ = id_cliente
        Me._permisos_cptcn = permisos_cptcn
    End Sub


    Public Sub New()

        ' Llamada al diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    Private Sub Visor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim control As New Object()
        ' abrir_documento_upload adds the viewing control to the form itself.
        control = abrir_documento_upload(_id_upload, _directory_tipo)
        Me.Controls.Add(control)
    End Sub

    Private Sub Visor_Closed(sender As Object, e As EventArgs) Handles MyBase.Closing

        For Each control As Control In Controls
            Me.Controls.Remove(control)

        Next
    End Sub
    Public Function abrir_documento_upload(id_upload As Integer, directory_tipo As String) As Object
        Dim retorno
        ' The folder is created on demand, so the first view on a machine still has somewhere to
        ' save the file.
        Crear_directorio("C:\Gestor_Documental\Descargas\")
        Dim ruta_destino As String = "C:\Gestor_Documental\Descargas\"
        Dim extension As String = ""
        Dim nombre As String = ""
        ' Clearing earlier controls keeps a previous document's viewer from staying under the new
        ' one.
        For Each control As Control In Controls
            Me.Controls.Remove(control)
        Next
        'hacemos la descarga y recogemos el nombre del archivo y la extension para poderlo abrir
        Dim sftpClient = New Renci.SshNet.SftpClient(My.Settings.ServidorSFTP, 222, "usuario_sftp", My.Settings.ClaveSFTP)
        sftpClient.Connect()
        ' The first file whose name before the first dot equals id_upload is used. For
        ' "125.tar.gz" the extension taken is "tar". It is saved with Path.Combine inside
        ' ruta_destino and opened below through the same Path.Combine.
        Dim Items As IEnumerable(Of Renci.SshNet.Sftp.ISftpFile) = sftpClient.ListDirectory(directory_tipo)
        For Each item As Renci.SshNet.Sftp.ISftpFile In Items
            ' Entries whose name starts with a dot, such as "." and "..", have an empty first
            ' segment and are skipped.
            If (item.Name.Split(".")(0).Length > 0) Then
                If item.Name.Split(".")(0) = id_upload Then
                    extension = item.Name.ToString.Split(".")(1)
                    nombre = item.Name.ToString.Split(".")(0)
                    Dim fs As System.IO.FileStream = System.IO.File.OpenWrite(System.IO.Path.Combine(ruta_destino, (item.Name)))
                    sftpClient.DownloadFile(item.FullName, fs, Nothing)
                    fs.Close()
                    Exit For
                End If
            End If
        Next
        ' When no file matched, extension stays "", no case runs, and the form is left empty.
        Select Case extension
            Case "pdf"

                If Environment.OSVersion.Platform = PlatformID.Unix Then
                    ' Mono 6.8 no pasa a xdg-open un fichero que no es ejecutable: se le llama
                    ' directamente, con la ruta completa del fichero descargado.
                    System.Diagnostics.Process.Start("xdg-open", """" & System.IO.Path.GetFullPath(System.IO.Path.Combine(ruta_destino, nombre + "." + extension)) & """")
                Else
                    ' On Windows, starting the file path opens it with the application registered
                    ' for its extension.
                    System.Diagnostics.Process.Start(System.IO.Path.Combine(ruta_destino, nombre + "." + extension))
                End If
            Case "xls", "xlsx", "xlsm", "xml"

            Case "jpg", "png", "jpeg", "bmp"
                Dim newPictureBox As PictureBox = New PictureBox()
                newPictureBox.Dock = DockStyle.Fill
                newPictureBox.SizeMode = PictureBoxSizeMode.Zoom
                Me.Controls.Add(newPictureBox)
                ' Image.FromFile keeps the downloaded file locked while the image is in use.
                newPictureBox.Image = Image.FromFile(System.IO.Path.Combine(ruta_destino, nombre + "." + extension))
                Me.Text = " Documento pdf"
            Case "docx", "docm", "doc", "txt"
                Dim richtextBox1 As RichTextBox = New RichTextBox()
                richtextBox1.Dock = DockStyle.Fill
                richtextBox1.Text = ""
                Me.Controls.Add(richtextBox1)
                Dim loadedFile As String = System.IO.Path.Combine(ruta_destino, nombre + "." + extension)
                Dim wordDocument As New Microsoft.Office.Interop.Word.Document
                Dim application As New Microsoft.Office.Interop.Word.Application()
                Dim missing As Object = System.Reflection.Missing.Value
                With application
                    ' Word opens the document so its content can be copied; plain .txt files take
                    ' this same route.
                    wordDocument = .Documents.Open(loadedFile, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing)

                    With wordDocument
                        .ActiveWindow.Selection.WholeStory()
                        ' Copying the whole story replaces whatever the user had on the system
                        ' clipboard.
                        .ActiveWindow.Selection.Copy()
                    End With

                    Dim data As IDataObject = Clipboard.GetDataObject()

                    ' The RTF text read back from the clipboard is what fills the RichTextBox,
                    ' keeping Word's formatting.
                    richtextBox1.Rtf = data.GetData(DataFormats.Rtf).ToString()

                    wordDocument.Close()
                End With
                Me.Text = " Documento de texto"
            Case "htm", "html"

        End Select
        ' The SFTP session stays open until the document is shown, then it is closed.
        sftpClient.Disconnect()
        Return retorno
    End Function
    ''' <summary>
    ''' Creates the folder only when it is missing and returns the path with a backslash appended.
    ''' </summary>
    Private Function Crear_directorio(ruta As String) As String
        If Not System.IO.Directory.Exists(ruta) Then
            System.IO.Directory.CreateDirectory(ruta)
        End If
        Return ruta + "\"
    End Function
    Private Sub Visor_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        ' Runs on the same Closing event as Visor_Closed and removes whatever controls are still
        ' on the form.
        Me.Controls.Clear()
    End Sub
End Class
