<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Opciones_cierre_desplazamientos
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Opciones_cierre_desplazamientos))
        Me.tlp_opciones_cierre_desplazamiento = New System.Windows.Forms.TableLayoutPanel()
        Me.SuspendLayout()
        '
        'tlp_opciones_cierre_desplazamiento
        '
        Me.tlp_opciones_cierre_desplazamiento.ColumnCount = 4
        Me.tlp_opciones_cierre_desplazamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tlp_opciones_cierre_desplazamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_opciones_cierre_desplazamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tlp_opciones_cierre_desplazamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_opciones_cierre_desplazamiento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_opciones_cierre_desplazamiento.Location = New System.Drawing.Point(0, 0)
        Me.tlp_opciones_cierre_desplazamiento.Name = "tlp_opciones_cierre_desplazamiento"
        Me.tlp_opciones_cierre_desplazamiento.RowCount = 5
        Me.tlp_opciones_cierre_desplazamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_opciones_cierre_desplazamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_opciones_cierre_desplazamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_opciones_cierre_desplazamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_opciones_cierre_desplazamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_opciones_cierre_desplazamiento.Size = New System.Drawing.Size(379, 174)
        Me.tlp_opciones_cierre_desplazamiento.TabIndex = 3
        '
        'Opciones_cierre_desplazamientos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(379, 174)
        Me.Controls.Add(Me.tlp_opciones_cierre_desplazamiento)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Opciones_cierre_desplazamientos"
        Me.Text = "Opciones_cierre_desplazamientos"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tlp_opciones_cierre_desplazamiento As TableLayoutPanel
End Class
