<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Consultas_llamadas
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Consultas_llamadas))
        Me.tlp_consultas_llamadas = New System.Windows.Forms.TableLayoutPanel()
        Me.SuspendLayout()
        '
        'tlp_consultas_llamadas
        '
        Me.tlp_consultas_llamadas.ColumnCount = 2
        Me.tlp_consultas_llamadas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_consultas_llamadas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_consultas_llamadas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_consultas_llamadas.Location = New System.Drawing.Point(0, 0)
        Me.tlp_consultas_llamadas.Name = "tlp_consultas_llamadas"
        Me.tlp_consultas_llamadas.RowCount = 2
        Me.tlp_consultas_llamadas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 18.0!))
        Me.tlp_consultas_llamadas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 82.0!))
        Me.tlp_consultas_llamadas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_consultas_llamadas.Size = New System.Drawing.Size(1419, 641)
        Me.tlp_consultas_llamadas.TabIndex = 4
        '
        'Consultas_llamadas
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1419, 641)
        Me.Controls.Add(Me.tlp_consultas_llamadas)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Consultas_llamadas"
        Me.Text = "Consultas_llamadas"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tlp_consultas_llamadas As TableLayoutPanel
End Class
