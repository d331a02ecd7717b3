<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Configuracion_generica_cursos
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Configuracion_generica_cursos))
        Me.Tlp_configuracion_generica = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_aplica = New System.Windows.Forms.Button()
        Me.cb_aplica = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Tlp_configuracion_generica.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tlp_configuracion_generica
        '
        Me.Tlp_configuracion_generica.ColumnCount = 10
        Me.Tlp_configuracion_generica.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.Tlp_configuracion_generica.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.Tlp_configuracion_generica.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.Tlp_configuracion_generica.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.Tlp_configuracion_generica.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.Tlp_configuracion_generica.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.Tlp_configuracion_generica.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.Tlp_configuracion_generica.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.Tlp_configuracion_generica.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.Tlp_configuracion_generica.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.Tlp_configuracion_generica.Controls.Add(Me.bt_aplica, 0, 0)
        Me.Tlp_configuracion_generica.Controls.Add(Me.cb_aplica, 1, 0)
        Me.Tlp_configuracion_generica.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tlp_configuracion_generica.Location = New System.Drawing.Point(0, 0)
        Me.Tlp_configuracion_generica.Name = "Tlp_configuracion_generica"
        Me.Tlp_configuracion_generica.RowCount = 3
        Me.Tlp_configuracion_generica.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.Tlp_configuracion_generica.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.Tlp_configuracion_generica.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 80.0!))
        Me.Tlp_configuracion_generica.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.Tlp_configuracion_generica.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.Tlp_configuracion_generica.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.Tlp_configuracion_generica.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.Tlp_configuracion_generica.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.Tlp_configuracion_generica.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.Tlp_configuracion_generica.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.Tlp_configuracion_generica.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.Tlp_configuracion_generica.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.Tlp_configuracion_generica.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.Tlp_configuracion_generica.Size = New System.Drawing.Size(955, 369)
        Me.Tlp_configuracion_generica.TabIndex = 0
        '
        'bt_aplica
        '
        Me.bt_aplica.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_aplica.Location = New System.Drawing.Point(3, 3)
        Me.bt_aplica.Name = "bt_aplica"
        Me.bt_aplica.Size = New System.Drawing.Size(89, 30)
        Me.bt_aplica.TabIndex = 0
        Me.bt_aplica.Text = "Conf. Generica"
        Me.bt_aplica.UseVisualStyleBackColor = True
        '
        'cb_aplica
        '
        Me.cb_aplica.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_aplica.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.Tlp_configuracion_generica.SetColumnSpan(Me.cb_aplica, 3)
        Me.cb_aplica.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_aplica.FormattingEnabled = True
        Me.cb_aplica.Location = New System.Drawing.Point(98, 3)
        Me.cb_aplica.Name = "cb_aplica"
        Me.cb_aplica.Size = New System.Drawing.Size(279, 21)
        Me.cb_aplica.TabIndex = 4
        '
        'Configuracion_generica_cursos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(955, 369)
        Me.Controls.Add(Me.Tlp_configuracion_generica)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Configuracion_generica_cursos"
        Me.Text = "Configuración genérica cursos"
        Me.Tlp_configuracion_generica.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Tlp_configuracion_generica As TableLayoutPanel
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents bt_aplica As Button
    Friend WithEvents cb_aplica As ComboBox
End Class
