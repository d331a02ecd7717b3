' Shows log messages as coloured labels stacked top to bottom in a FlowLayoutPanel and keeps only
' the newest ones. The constructor stores the panel, the message limit and the timestamp option,
' then sets up the panel once. Each level method adds its own symbol and colour and passes the
' text to AgregarMensaje, which moves the call onto the panel's thread if needed, builds the
' label, trims the oldest one and scrolls. Limpiar disposes every label, and Separador writes a
' grey divider through the same path.
Imports System.Windows.Forms
Imports System.Drawing

Public Class UILogManager
    Private ReadOnly _contenedor As FlowLayoutPanel
    Private ReadOnly _maxMensajes As Integer
    Private ReadOnly _usarTimestamp As Boolean

    ' =============================
    ' CONSTRUCTOR
    ' =============================
    Public Sub New(contenedor As FlowLayoutPanel, Optional maxMensajes As Integer = 100, Optional usarTimestamp As Boolean = True)
        _contenedor = contenedor
        _maxMensajes = maxMensajes
        _usarTimestamp = usarTimestamp
        ConfigurarContenedor()
    End Sub

    ' =============================
    ' CONFIGURACION INICIAL
    ' =============================
    Private Sub ConfigurarContenedor()
        With _contenedor
            .AutoScroll = True
            .FlowDirection = FlowDirection.TopDown
            .WrapContents = False
        End With
    End Sub

    ' =============================
    ' METODOS PUBLICOS DE LOG
    ' =============================
    Public Sub Info(mensaje As String)
        AgregarMensaje(mensaje, Color.Black)
    End Sub

    Public Sub Ok(mensaje As String)
        AgregarMensaje("✔ " & mensaje, Color.DarkGreen)
    End Sub

    Public Sub Aviso(mensaje As String)
        AgregarMensaje("⚠ " & mensaje, Color.DarkOrange)
    End Sub

    Public Sub ErrorLog(mensaje As String)
        AgregarMensaje("✖ " & mensaje, Color.DarkRed)
    End Sub

    Public Sub Proceso(mensaje As String)
        AgregarMensaje("➜ " & mensaje, Color.RoyalBlue)
    End Sub

    ' =============================
    ' METODO CENTRAL PRIVADO
    ' =============================
    Private Sub AgregarMensaje(texto As String, colorTexto As Color)
        If _contenedor.InvokeRequired Then
            ' Invoke blocks until the UI thread runs the lambda, and on that thread InvokeRequired
            ' is False, so the second pass builds the label.
            _contenedor.Invoke(Sub() AgregarMensaje(texto, colorTexto))
            Return
        End If

        Dim prefijoFecha = ""
        If _usarTimestamp Then
            prefijoFecha = DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") & " - "
        End If

        Dim etiqueta As New Label()
        With etiqueta
            .AutoSize = True
            ' Height 0 leaves height unbounded, so AutoSize wraps the text at this width; a 400 px
            ' panel wraps at 375 px. The width is read once, so existing labels keep their wrap
            ' when the panel is resized.
            .MaximumSize = New Size(_contenedor.Width - 25, 0)
            .Text = prefijoFecha & texto
            .ForeColor = colorTexto
            .Margin = New Padding(3, 2, 3, 2)
        End With

        _contenedor.Controls.Add(etiqueta)

        ' Limitar cantidad de mensajes
        If _contenedor.Controls.Count > _maxMensajes Then
            ' Labels are added in order, so index 0 is the oldest; with a limit of 100, the 101st
            ' label makes the count 101 and disposing the first drops it back to 100.
            _contenedor.Controls(0).Dispose()
        End If

        _contenedor.ScrollControlIntoView(etiqueta)
    End Sub

    ' =============================
    ' UTILIDADES EXTRA
    ' =============================
    Public Sub Limpiar()
        If _contenedor.InvokeRequired Then
            _contenedor.Invoke(Sub() LiberarControles())
        Else
            LiberarControles()
        End If
    End Sub

    Private Sub LiberarControles()
        ' Dispose removes the control from Controls, so walking from the end keeps the remaining
        ' indexes valid.
        For i As Integer = _contenedor.Controls.Count - 1 To 0 Step -1
            _contenedor.Controls(i).Dispose()
        Next
    End Sub

    Public Sub Separador(Optional titulo As String = "")
        Dim linea = "---------------------------"
        ' An empty title gives the plain dashed line.
        If titulo <> "" Then
            linea = $"----- {titulo} -----"
        End If
        AgregarMensaje(linea, Color.Gray)
    End Sub
End Class
