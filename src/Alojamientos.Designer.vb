Partial Class Alojamientos
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Public _ruta_alojamientos As String = ""

    Private tlp_encabezado As New TableLayoutPanel
    Private tlp_botonera As New TableLayoutPanel
    Private tlp_hoteles As New TableLayoutPanel
    Private tlp_procesos As New TableLayoutPanel

    Private multiple As Integer = 0
    Private compartido As Integer = 0

End Class
