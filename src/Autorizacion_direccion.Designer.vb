<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Autorizacion_direccion
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lb_autorizacion = New System.Windows.Forms.Label()
        Me.rb_aut_direccion = New System.Windows.Forms.RadioButton()
        Me.rb_no_requiere_aut = New System.Windows.Forms.RadioButton()
        Me.rb_aut_telefonica = New System.Windows.Forms.RadioButton()
        Me.bt_cancelar = New System.Windows.Forms.Button()
        Me.bt_solicitar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lb_autorizacion
        '
        Me.lb_autorizacion.AutoSize = True
        Me.lb_autorizacion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb_autorizacion.Location = New System.Drawing.Point(92, 26)
        Me.lb_autorizacion.Name = "lb_autorizacion"
        Me.lb_autorizacion.Size = New System.Drawing.Size(225, 16)
        Me.lb_autorizacion.TabIndex = 0
        Me.lb_autorizacion.Text = "Seleccione la autorización requerida"
        '
        'rb_aut_direccion
        '
        Me.rb_aut_direccion.AutoSize = True
        Me.rb_aut_direccion.Checked = True
        Me.rb_aut_direccion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_aut_direccion.Location = New System.Drawing.Point(95, 62)
        Me.rb_aut_direccion.Name = "rb_aut_direccion"
        Me.rb_aut_direccion.Size = New System.Drawing.Size(158, 20)
        Me.rb_aut_direccion.TabIndex = 1
        Me.rb_aut_direccion.TabStop = True
        Me.rb_aut_direccion.Tag = "1"
        Me.rb_aut_direccion.Text = "Autorización Dirección"
        Me.rb_aut_direccion.UseVisualStyleBackColor = True
        Me.rb_aut_direccion.Visible = False
        '
        'rb_no_requiere_aut
        '
        Me.rb_no_requiere_aut.AutoSize = True
        Me.rb_no_requiere_aut.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_no_requiere_aut.Location = New System.Drawing.Point(95, 95)
        Me.rb_no_requiere_aut.Name = "rb_no_requiere_aut"
        Me.rb_no_requiere_aut.Size = New System.Drawing.Size(171, 20)
        Me.rb_no_requiere_aut.TabIndex = 2
        Me.rb_no_requiere_aut.Tag = "2"
        Me.rb_no_requiere_aut.Text = "No requiere autorización"
        Me.rb_no_requiere_aut.UseVisualStyleBackColor = True
        '
        'rb_aut_telefonica
        '
        Me.rb_aut_telefonica.AutoSize = True
        Me.rb_aut_telefonica.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_aut_telefonica.Location = New System.Drawing.Point(95, 128)
        Me.rb_aut_telefonica.Name = "rb_aut_telefonica"
        Me.rb_aut_telefonica.Size = New System.Drawing.Size(165, 20)
        Me.rb_aut_telefonica.TabIndex = 3
        Me.rb_aut_telefonica.Tag = "3"
        Me.rb_aut_telefonica.Text = "Autorización Telefónica"
        Me.rb_aut_telefonica.UseVisualStyleBackColor = True
        '
        'bt_cancelar
        '
        Me.bt_cancelar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_cancelar.Location = New System.Drawing.Point(55, 167)
        Me.bt_cancelar.Name = "bt_cancelar"
        Me.bt_cancelar.Size = New System.Drawing.Size(110, 37)
        Me.bt_cancelar.TabIndex = 4
        Me.bt_cancelar.Text = "Cancelar"
        Me.bt_cancelar.UseVisualStyleBackColor = True
        '
        'bt_solicitar
        '
        Me.bt_solicitar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_solicitar.Location = New System.Drawing.Point(253, 167)
        Me.bt_solicitar.Name = "bt_solicitar"
        Me.bt_solicitar.Size = New System.Drawing.Size(110, 37)
        Me.bt_solicitar.TabIndex = 5
        Me.bt_solicitar.Text = "Solicitar"
        Me.bt_solicitar.UseVisualStyleBackColor = True
        '
        'Autorizacion_direccion
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(458, 238)
        Me.Controls.Add(Me.bt_solicitar)
        Me.Controls.Add(Me.bt_cancelar)
        Me.Controls.Add(Me.rb_aut_telefonica)
        Me.Controls.Add(Me.rb_no_requiere_aut)
        Me.Controls.Add(Me.rb_aut_direccion)
        Me.Controls.Add(Me.lb_autorizacion)
        Me.Name = "Autorizacion_direccion"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Autorizacion_direccion"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lb_autorizacion As Label
    Friend WithEvents rb_aut_direccion As RadioButton
    Friend WithEvents rb_no_requiere_aut As RadioButton
    Friend WithEvents rb_aut_telefonica As RadioButton
    Friend WithEvents bt_cancelar As Button
    Friend WithEvents bt_solicitar As Button
End Class
