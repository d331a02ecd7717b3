''' <summary>
''' A form that, when loaded, reloads the user's permission list and closes unless the list contains
''' "Gestor Central". The request button asks an Alta instance for an authorization code based on
''' the checked radio button, stores it in codigo_vb and closes the form. codigo_vb keeps "0" when
''' Cancel closes the form or no Tag case matches.
''' </summary>
Public Class Autorizacion_direccion
    Public _auth_id As String
    Public id_acceso As Integer
    Public _permisos As ArrayList
    Public _permisos_cptcn As ArrayList
    Public _ruta_alta As String = ""
    Public codigo_vb As String = "0"
    Public _id_solicitud_altabaja As Integer
    Public _ruta_excel As String
    Public asunto_ As String
    Public id_asunto_ As Integer
    Public cliente_ As String
    Public id_cliente_ As Integer
    Public Sub New(asunto As String, _auth_id As String, id_cliente As String, permisos_cptcn As ArrayList, id_solicitud_altabaja As Integer, ruta_excel As String)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        asunto_ = asunto
        Me._auth_id = _auth_id
        ' CInt throws if id_cliente is not numeric text.
        id_cliente_ = CInt(id_cliente)
        _permisos_cptcn = permisos_cptcn
        _id_solicitud_altabaja = id_solicitud_altabaja
        _ruta_excel = ruta_excel

    End Sub

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

    End Sub

    Private Sub Autorizacion_direccion_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim rfc_direccion_vb = "Gestor Central"
        Dim objeto_panel_inicio As New Panel_Inicio
        ' Replaces the list passed to the constructor, so the Alta object below gets this reloaded
        ' list.
        _permisos_cptcn = objeto_panel_inicio.recuperar_permisos_cptcn(CInt(_auth_id))
        If Not _permisos_cptcn.Contains(rfc_direccion_vb) Then
            Me.Close()
        End If
    End Sub

    Private Sub bt_cancelar_Click(sender As Object, e As EventArgs) Handles bt_cancelar.Click
        Me.Close()
    End Sub

    Private Sub bt_solicitar_Click(sender As Object, e As EventArgs) Handles bt_solicitar.Click
        Dim objeto_alta As New Alta(CStr(id_asunto_), _auth_id, CStr(id_cliente_), _permisos_cptcn)
        ' Only radio buttons placed directly on the form are searched, not those inside
        ' containers.
        Dim radioSeleccionado As RadioButton = Me.Controls.OfType(Of RadioButton)().
                                                   FirstOrDefault(Function(r) r.Checked)
        ' Tag 1, 2 and 3 pass -1, 1001 and 2002 as the second argument.
        Select Case radioSeleccionado.Tag
            Case 1
                codigo_vb = objeto_alta.solicitar_codigo_autorizacion(1, -1, _id_solicitud_altabaja)
            Case 2
                codigo_vb = objeto_alta.solicitar_codigo_autorizacion(1, 1001, _id_solicitud_altabaja)
            Case 3
                codigo_vb = objeto_alta.solicitar_codigo_autorizacion(1, 2002, _id_solicitud_altabaja)
        End Select
        Me.Close()

    End Sub
End Class
