<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Entorno_form
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rb_produccion = New System.Windows.Forms.RadioButton()
        Me.rb_preproduccion = New System.Windows.Forms.RadioButton()
        Me.bt_aceptar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'rb_produccion
        '
        Me.rb_produccion.AutoSize = True
        Me.rb_produccion.Location = New System.Drawing.Point(24, 20)
        Me.rb_produccion.Name = "rb_produccion"
        Me.rb_produccion.TabIndex = 0
        Me.rb_produccion.Text = "Producción"
        '
        'rb_preproduccion
        '
        Me.rb_preproduccion.AutoSize = True
        Me.rb_preproduccion.Location = New System.Drawing.Point(24, 50)
        Me.rb_preproduccion.Name = "rb_preproduccion"
        Me.rb_preproduccion.TabIndex = 1
        Me.rb_preproduccion.Text = "Preproducción"
        '
        'bt_aceptar
        '
        Me.bt_aceptar.Location = New System.Drawing.Point(24, 86)
        Me.bt_aceptar.Name = "bt_aceptar"
        Me.bt_aceptar.Size = New System.Drawing.Size(150, 30)
        Me.bt_aceptar.TabIndex = 2
        Me.bt_aceptar.Text = "Aceptar"
        '
        'Entorno_form
        '
        Me.AcceptButton = Me.bt_aceptar
        Me.ClientSize = New System.Drawing.Size(220, 136)
        Me.Controls.Add(Me.rb_produccion)
        Me.Controls.Add(Me.rb_preproduccion)
        Me.Controls.Add(Me.bt_aceptar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Entorno_form"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Entorno"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents rb_produccion As RadioButton
    Friend WithEvents rb_preproduccion As RadioButton
    Friend WithEvents bt_aceptar As Button
End Class
