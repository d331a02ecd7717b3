<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cierre_mensual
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Cierre_mensual))
        Me.tlp_cierre_mensual = New System.Windows.Forms.TableLayoutPanel()
        Me.SuspendLayout()
        '
        'tlp_cierre_mensual
        '
        Me.tlp_cierre_mensual.ColumnCount = 2
        Me.tlp_cierre_mensual.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.tlp_cierre_mensual.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 70.0!))
        Me.tlp_cierre_mensual.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_cierre_mensual.Location = New System.Drawing.Point(0, 0)
        Me.tlp_cierre_mensual.Name = "tlp_cierre_mensual"
        Me.tlp_cierre_mensual.RowCount = 2
        Me.tlp_cierre_mensual.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cierre_mensual.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 90.0!))
        Me.tlp_cierre_mensual.Size = New System.Drawing.Size(1384, 644)
        Me.tlp_cierre_mensual.TabIndex = 0
        '
        'Cierre_mensual
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1384, 644)
        Me.Controls.Add(Me.tlp_cierre_mensual)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Cierre_mensual"
        Me.Text = "Cierre_mensual"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tlp_cierre_mensual As TableLayoutPanel
End Class
