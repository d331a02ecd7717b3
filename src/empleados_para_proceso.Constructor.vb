' Declares fields shared across the empleados_para_proceso partial class, plus a constructor that
' builds its designer components.
Imports MySqlConnector
Imports DataGridViewAutoFilter
Imports SeleccionPersonal.principal
Partial Public Class empleados_para_proceso
    Public _ruta_alta As String = ""
    Dim list_cc As New List(Of String)
    Public orden As Integer = 0
    Dim categoria_doraemon As Integer = -1

    ''' <summary>
    ''' InitializeComponent runs before anything else so the designer-created controls exist before
    ''' other code uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
