' Builds the Alta form either empty or with a subject, auth id, numeric client id and permission
' list, and both constructors attach a UILogManager to flp_log.
Imports System.ComponentModel
Imports System.Net.Mail

Partial Public Class Alta
    Inherits System.Windows.Forms.Form

    Public _ruta_alta As String = ""

    Dim list_cc As List(Of String) = New List(Of String)

    Dim categoria_doraemon As Integer = -1

    Public Sub New(asunto As String, _auth_id As String, id_cliente As String, permisos_cptcn As ArrayList)
        InitializeComponent()
        asunto_ = asunto
        Me._auth_id = _auth_id
        ' CInt throws if id_cliente is not numeric, so construction fails before the form appears.
        id_cliente_ = CInt(id_cliente)
        _permisos_cptcn = permisos_cptcn
        ' Must follow InitializeComponent, which creates flp_log.
        logUI = New UILogManager(flp_log, 100, True)
    End Sub

    Public Sub New()
        ' This call is required by designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        logUI = New UILogManager(flp_log, 100, True)
    End Sub

End Class
