<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Configurador_cursos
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
        Me.tlp_cursos = New System.Windows.Forms.TableLayoutPanel()
        Me.gb_datos_principales = New System.Windows.Forms.GroupBox()
        Me.gb_otros_datos = New System.Windows.Forms.GroupBox()
        Me.gb_botones = New System.Windows.Forms.GroupBox()
        Me.gb_relacion_cursos = New System.Windows.Forms.GroupBox()
        Me.tlp_cursos.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlp_cursos
        '
        Me.tlp_cursos.ColumnCount = 10
        Me.tlp_cursos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.Controls.Add(Me.gb_datos_principales, 0, 0)
        Me.tlp_cursos.Controls.Add(Me.gb_otros_datos, 5, 0)
        Me.tlp_cursos.Controls.Add(Me.gb_botones, 5, 3)
        Me.tlp_cursos.Controls.Add(Me.gb_relacion_cursos, 0, 6)
        Me.tlp_cursos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_cursos.Location = New System.Drawing.Point(0, 0)
        Me.tlp_cursos.Name = "tlp_cursos"
        Me.tlp_cursos.RowCount = 10
        Me.tlp_cursos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cursos.Size = New System.Drawing.Size(1474, 662)
        Me.tlp_cursos.TabIndex = 0
        '
        'gb_datos_principales
        '
        Me.tlp_cursos.SetColumnSpan(Me.gb_datos_principales, 5)
        Me.gb_datos_principales.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_datos_principales.Location = New System.Drawing.Point(3, 3)
        Me.gb_datos_principales.Name = "gb_datos_principales"
        Me.tlp_cursos.SetRowSpan(Me.gb_datos_principales, 6)
        Me.gb_datos_principales.Size = New System.Drawing.Size(729, 390)
        Me.gb_datos_principales.TabIndex = 0
        Me.gb_datos_principales.TabStop = False
        Me.gb_datos_principales.Text = "Datos Principales"
        '
        'gb_otros_datos
        '
        Me.tlp_cursos.SetColumnSpan(Me.gb_otros_datos, 5)
        Me.gb_otros_datos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_otros_datos.Location = New System.Drawing.Point(738, 3)
        Me.gb_otros_datos.Name = "gb_otros_datos"
        Me.tlp_cursos.SetRowSpan(Me.gb_otros_datos, 3)
        Me.gb_otros_datos.Size = New System.Drawing.Size(733, 192)
        Me.gb_otros_datos.TabIndex = 1
        Me.gb_otros_datos.TabStop = False
        Me.gb_otros_datos.Text = "Otros Datos"
        '
        'gb_botones
        '
        Me.tlp_cursos.SetColumnSpan(Me.gb_botones, 5)
        Me.gb_botones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_botones.Location = New System.Drawing.Point(738, 201)
        Me.gb_botones.Name = "gb_botones"
        Me.tlp_cursos.SetRowSpan(Me.gb_botones, 3)
        Me.gb_botones.Size = New System.Drawing.Size(733, 192)
        Me.gb_botones.TabIndex = 2
        Me.gb_botones.TabStop = False
        Me.gb_botones.Text = "Botones"
        '
        'gb_relacion_cursos
        '
        Me.tlp_cursos.SetColumnSpan(Me.gb_relacion_cursos, 10)
        Me.gb_relacion_cursos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_relacion_cursos.Location = New System.Drawing.Point(3, 399)
        Me.gb_relacion_cursos.Name = "gb_relacion_cursos"
        Me.tlp_cursos.SetRowSpan(Me.gb_relacion_cursos, 4)
        Me.gb_relacion_cursos.Size = New System.Drawing.Size(1468, 260)
        Me.gb_relacion_cursos.TabIndex = 3
        Me.gb_relacion_cursos.TabStop = False
        Me.gb_relacion_cursos.Text = "Relacion de Cursos"
        '
        'Configurador_cursos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1474, 662)
        Me.Controls.Add(Me.tlp_cursos)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Configurador_cursos"
        Me.Text = "Configurador_cursos"
        Me.tlp_cursos.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tlp_cursos As TableLayoutPanel
    Friend WithEvents gb_datos_principales As GroupBox
    Friend WithEvents gb_otros_datos As GroupBox
    Friend WithEvents gb_botones As GroupBox
    Friend WithEvents gb_relacion_cursos As GroupBox
End Class
