'Selector de entorno: la elección vale para todas las Conexion que se creen después.
Public Class Entorno_form

    'Entorno elegido: 1 = Preproducción (puerto 43306), cualquier otro = Producción (puerto 23306)
    Public Shared entorno As Integer
    Public _auth As String

    Private Sub Entorno_form_Load(sender As Object, e As EventArgs) Handles Me.Load
        rb_preproduccion.Checked = (entorno = 1)
        rb_produccion.Checked = (entorno <> 1)
    End Sub

    Private Sub bt_aceptar_Click(sender As Object, e As EventArgs) Handles bt_aceptar.Click
        entorno = If(rb_preproduccion.Checked, 1, 0)

        'El acceso abierto ya tiene sus conexiones: se abre uno nuevo en el entorno elegido
        For Each acceso In Application.OpenForms.OfType(Of Panel_Inicio).ToList
            acceso.Hide()
        Next
        Dim inicio As New Panel_Inicio
        inicio.Show()
        inicio.email.Text = _auth
        Me.Close()
    End Sub
End Class
