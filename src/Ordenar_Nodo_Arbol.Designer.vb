<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Ordenar_Nodo_Arbol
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Ordenar_Nodo_Arbol))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_ordenar_f_baja = New System.Windows.Forms.Button()
        Me.bt_ordenar = New System.Windows.Forms.Button()
        Me.bt_cerrar = New System.Windows.Forms.Button()
        Me.dtg_orden = New System.Windows.Forms.DataGridView()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.dtg_orden, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 80.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.bt_ordenar_f_baja, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_ordenar, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_cerrar, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.dtg_orden, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(790, 168)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'bt_ordenar_f_baja
        '
        Me.bt_ordenar_f_baja.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_ordenar_f_baja.Location = New System.Drawing.Point(635, 87)
        Me.bt_ordenar_f_baja.Name = "bt_ordenar_f_baja"
        Me.bt_ordenar_f_baja.Size = New System.Drawing.Size(152, 36)
        Me.bt_ordenar_f_baja.TabIndex = 3
        Me.bt_ordenar_f_baja.Text = "Ordenar F_Baja"
        Me.bt_ordenar_f_baja.UseVisualStyleBackColor = True
        '
        'bt_ordenar
        '
        Me.bt_ordenar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_ordenar.Location = New System.Drawing.Point(635, 45)
        Me.bt_ordenar.Name = "bt_ordenar"
        Me.bt_ordenar.Size = New System.Drawing.Size(152, 36)
        Me.bt_ordenar.TabIndex = 0
        Me.bt_ordenar.Text = "Ordenar"
        Me.bt_ordenar.UseVisualStyleBackColor = True
        '
        'bt_cerrar
        '
        Me.bt_cerrar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_cerrar.Location = New System.Drawing.Point(635, 129)
        Me.bt_cerrar.Name = "bt_cerrar"
        Me.bt_cerrar.Size = New System.Drawing.Size(152, 36)
        Me.bt_cerrar.TabIndex = 1
        Me.bt_cerrar.Text = "Cerrar"
        Me.bt_cerrar.UseVisualStyleBackColor = True
        Me.bt_cerrar.Visible = False
        '
        'dtg_orden
        '
        Me.dtg_orden.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dtg_orden.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtg_orden.Location = New System.Drawing.Point(3, 3)
        Me.dtg_orden.Name = "dtg_orden"
        Me.TableLayoutPanel1.SetRowSpan(Me.dtg_orden, 4)
        Me.dtg_orden.Size = New System.Drawing.Size(626, 162)
        Me.dtg_orden.TabIndex = 2
        '
        'Ordenar_Nodo_Arbol
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(790, 168)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Ordenar_Nodo_Arbol"
        Me.Text = "Ordenar Nodo Arbol"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.dtg_orden, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents bt_ordenar As Button
    Friend WithEvents bt_cerrar As Button
    Friend WithEvents dtg_orden As DataGridView
    Friend WithEvents bt_ordenar_f_baja As Button
End Class
