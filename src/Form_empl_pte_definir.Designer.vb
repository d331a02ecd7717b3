<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form_empl_pte_definir
    Inherits System.Windows.Forms.Form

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

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_empl_pte_definir))
        Me.dtp_fecha = New System.Windows.Forms.DateTimePicker()
        Me.Fecha_incorp = New System.Windows.Forms.Button()
        Me.Fecha_fin = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.tb_comentarios_zona = New System.Windows.Forms.TextBox()
        Me.bt_comentarios_zona = New System.Windows.Forms.Button()
        Me.Cambiar_empleado = New System.Windows.Forms.Button()
        Me.tb_empleado = New System.Windows.Forms.TextBox()
        Me.lbx_empleados = New System.Windows.Forms.ListBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.bt_observaciones = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dtp_fecha
        '
        Me.dtp_fecha.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_fecha.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_fecha.Location = New System.Drawing.Point(3, 3)
        Me.dtp_fecha.Name = "dtp_fecha"
        Me.dtp_fecha.Size = New System.Drawing.Size(304, 20)
        Me.dtp_fecha.TabIndex = 0
        '
        'Fecha_incorp
        '
        Me.Fecha_incorp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Fecha_incorp.Location = New System.Drawing.Point(3, 34)
        Me.Fecha_incorp.Name = "Fecha_incorp"
        Me.Fecha_incorp.Size = New System.Drawing.Size(304, 25)
        Me.Fecha_incorp.TabIndex = 1
        Me.Fecha_incorp.Text = "Fecha Incorporación"
        Me.Fecha_incorp.UseVisualStyleBackColor = True
        '
        'Fecha_fin
        '
        Me.Fecha_fin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Fecha_fin.Location = New System.Drawing.Point(3, 65)
        Me.Fecha_fin.Name = "Fecha_fin"
        Me.Fecha_fin.Size = New System.Drawing.Size(304, 25)
        Me.Fecha_fin.TabIndex = 2
        Me.Fecha_fin.Text = "Fecha Fin"
        Me.Fecha_fin.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.tb_comentarios_zona, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_comentarios_zona, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Cambiar_empleado, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.dtp_fecha, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Fecha_fin, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Fecha_incorp, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.tb_empleado, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lbx_empleados, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBox1, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_observaciones, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 3)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 7
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(777, 312)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'tb_comentarios_zona
        '
        Me.tb_comentarios_zona.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_comentarios_zona.Location = New System.Drawing.Point(313, 251)
        Me.tb_comentarios_zona.Multiline = True
        Me.tb_comentarios_zona.Name = "tb_comentarios_zona"
        Me.tb_comentarios_zona.Size = New System.Drawing.Size(461, 25)
        Me.tb_comentarios_zona.TabIndex = 9
        '
        'bt_comentarios_zona
        '
        Me.bt_comentarios_zona.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_comentarios_zona.Location = New System.Drawing.Point(3, 251)
        Me.bt_comentarios_zona.Name = "bt_comentarios_zona"
        Me.bt_comentarios_zona.Size = New System.Drawing.Size(304, 25)
        Me.bt_comentarios_zona.TabIndex = 8
        Me.bt_comentarios_zona.Text = "Comentarios Zona"
        Me.bt_comentarios_zona.UseVisualStyleBackColor = True
        '
        'Cambiar_empleado
        '
        Me.Cambiar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cambiar_empleado.Location = New System.Drawing.Point(313, 3)
        Me.Cambiar_empleado.Name = "Cambiar_empleado"
        Me.Cambiar_empleado.Size = New System.Drawing.Size(461, 25)
        Me.Cambiar_empleado.TabIndex = 5
        Me.Cambiar_empleado.Text = "Cambiar a Empleado"
        Me.Cambiar_empleado.UseVisualStyleBackColor = True
        '
        'tb_empleado
        '
        Me.tb_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_empleado.Location = New System.Drawing.Point(313, 34)
        Me.tb_empleado.Name = "tb_empleado"
        Me.tb_empleado.Size = New System.Drawing.Size(461, 20)
        Me.tb_empleado.TabIndex = 3
        '
        'lbx_empleados
        '
        Me.lbx_empleados.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbx_empleados.FormattingEnabled = True
        Me.lbx_empleados.Location = New System.Drawing.Point(313, 65)
        Me.lbx_empleados.Name = "lbx_empleados"
        Me.TableLayoutPanel1.SetRowSpan(Me.lbx_empleados, 3)
        Me.lbx_empleados.Size = New System.Drawing.Size(461, 180)
        Me.lbx_empleados.TabIndex = 4
        '
        'TextBox1
        '
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox1.Location = New System.Drawing.Point(313, 282)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(461, 27)
        Me.TextBox1.TabIndex = 6
        '
        'bt_observaciones
        '
        Me.bt_observaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_observaciones.Location = New System.Drawing.Point(3, 282)
        Me.bt_observaciones.Name = "bt_observaciones"
        Me.bt_observaciones.Size = New System.Drawing.Size(304, 27)
        Me.bt_observaciones.TabIndex = 7
        Me.bt_observaciones.Text = "Observaciones"
        Me.bt_observaciones.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(3, 93)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(304, 31)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Para eliminar una fecha poner la fecha mínima que es 01/01/1753 y pinchar el boto" &
    "n correspondiente"
        '
        'Form_empl_pte_definir
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(777, 312)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_empl_pte_definir"
        Me.Text = "Definir Empleados Vacios"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dtp_fecha As DateTimePicker
    Friend WithEvents Fecha_incorp As Button
    Friend WithEvents Fecha_fin As Button
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Cambiar_empleado As Button
    Friend WithEvents tb_empleado As TextBox
    Friend WithEvents lbx_empleados As ListBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents bt_observaciones As Button
    Friend WithEvents bt_comentarios_zona As Button
    Friend WithEvents tb_comentarios_zona As TextBox
    Friend WithEvents Label1 As Label
End Class
