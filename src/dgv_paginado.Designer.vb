<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dgv_paginado
    Inherits System.Windows.Forms.UserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgv_datos = New System.Windows.Forms.DataGridView()
        Me.lb_total_reg = New System.Windows.Forms.Label()
        Me.tb_registros_pg = New System.Windows.Forms.TextBox()
        Me.bt_ultimo = New System.Windows.Forms.Button()
        Me.bt_registros_pg = New System.Windows.Forms.Button()
        Me.bt_siguiente = New System.Windows.Forms.Button()
        Me.lb_total = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lb_pagina = New System.Windows.Forms.Label()
        Me.bt_primero = New System.Windows.Forms.Button()
        Me.cb_ordenar = New System.Windows.Forms.ComboBox()
        Me.bt_ordenar_desc = New System.Windows.Forms.Button()
        Me.bt_ordenar_asc = New System.Windows.Forms.Button()
        Me.tb_buscar = New System.Windows.Forms.TextBox()
        Me.bt_previo = New System.Windows.Forms.Button()
        Me.tlp_buscador = New System.Windows.Forms.TableLayoutPanel()
        Me.tlp_principal = New System.Windows.Forms.TableLayoutPanel()
        Me.tlp_editar_filtros = New System.Windows.Forms.TableLayoutPanel()
        Me.tlp_botones_filtro = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_limpiar = New System.Windows.Forms.Button()
        Me.bt_añadir = New System.Windows.Forms.Button()
        Me.bt_filtro = New System.Windows.Forms.Button()
        CType(Me.dgv_datos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlp_buscador.SuspendLayout()
        Me.tlp_principal.SuspendLayout()
        Me.tlp_editar_filtros.SuspendLayout()
        Me.tlp_botones_filtro.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgv_datos
        '
        Me.dgv_datos.AllowUserToAddRows = False
        Me.dgv_datos.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgv_datos.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_datos.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgv_datos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgv_datos.DefaultCellStyle = DataGridViewCellStyle5
        Me.dgv_datos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_datos.Location = New System.Drawing.Point(3, 68)
        Me.dgv_datos.Name = "dgv_datos"
        Me.dgv_datos.Size = New System.Drawing.Size(965, 327)
        Me.dgv_datos.TabIndex = 2
        '
        'lb_total_reg
        '
        Me.lb_total_reg.AutoSize = True
        Me.tlp_buscador.SetColumnSpan(Me.lb_total_reg, 2)
        Me.lb_total_reg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_total_reg.Location = New System.Drawing.Point(883, 0)
        Me.lb_total_reg.Name = "lb_total_reg"
        Me.lb_total_reg.Size = New System.Drawing.Size(79, 24)
        Me.lb_total_reg.TabIndex = 23
        Me.lb_total_reg.Text = "Total Reg."
        Me.lb_total_reg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tb_registros_pg
        '
        Me.tb_registros_pg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_registros_pg.Location = New System.Drawing.Point(824, 1)
        Me.tb_registros_pg.Margin = New System.Windows.Forms.Padding(1)
        Me.tb_registros_pg.Name = "tb_registros_pg"
        Me.tb_registros_pg.Size = New System.Drawing.Size(55, 20)
        Me.tb_registros_pg.TabIndex = 22
        Me.tb_registros_pg.Text = "300"
        '
        'bt_ultimo
        '
        Me.bt_ultimo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_ultimo.Location = New System.Drawing.Point(729, 1)
        Me.bt_ultimo.Margin = New System.Windows.Forms.Padding(1)
        Me.bt_ultimo.Name = "bt_ultimo"
        Me.bt_ultimo.Size = New System.Drawing.Size(36, 22)
        Me.bt_ultimo.TabIndex = 21
        Me.bt_ultimo.Text = ">|"
        Me.bt_ultimo.UseVisualStyleBackColor = True
        '
        'bt_registros_pg
        '
        Me.bt_registros_pg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_registros_pg.Location = New System.Drawing.Point(767, 1)
        Me.bt_registros_pg.Margin = New System.Windows.Forms.Padding(1)
        Me.bt_registros_pg.Name = "bt_registros_pg"
        Me.bt_registros_pg.Size = New System.Drawing.Size(55, 22)
        Me.bt_registros_pg.TabIndex = 20
        Me.bt_registros_pg.Text = "Registros/Pag"
        Me.bt_registros_pg.UseVisualStyleBackColor = True
        '
        'bt_siguiente
        '
        Me.bt_siguiente.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_siguiente.Location = New System.Drawing.Point(691, 1)
        Me.bt_siguiente.Margin = New System.Windows.Forms.Padding(1)
        Me.bt_siguiente.Name = "bt_siguiente"
        Me.bt_siguiente.Size = New System.Drawing.Size(36, 22)
        Me.bt_siguiente.TabIndex = 19
        Me.bt_siguiente.Text = ">"
        Me.bt_siguiente.UseVisualStyleBackColor = True
        '
        'lb_total
        '
        Me.lb_total.AutoSize = True
        Me.lb_total.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_total.Location = New System.Drawing.Point(655, 0)
        Me.lb_total.Name = "lb_total"
        Me.lb_total.Size = New System.Drawing.Size(32, 24)
        Me.lb_total.TabIndex = 18
        Me.lb_total.Text = "0"
        Me.lb_total.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(617, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 24)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "/"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_pagina
        '
        Me.lb_pagina.AutoSize = True
        Me.lb_pagina.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_pagina.Location = New System.Drawing.Point(579, 0)
        Me.lb_pagina.Name = "lb_pagina"
        Me.lb_pagina.Size = New System.Drawing.Size(32, 24)
        Me.lb_pagina.TabIndex = 16
        Me.lb_pagina.Text = "0"
        Me.lb_pagina.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'bt_primero
        '
        Me.bt_primero.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_primero.Location = New System.Drawing.Point(501, 1)
        Me.bt_primero.Margin = New System.Windows.Forms.Padding(1)
        Me.bt_primero.Name = "bt_primero"
        Me.bt_primero.Size = New System.Drawing.Size(36, 22)
        Me.bt_primero.TabIndex = 14
        Me.bt_primero.Text = "|<"
        Me.bt_primero.UseVisualStyleBackColor = True
        '
        'cb_ordenar
        '
        Me.cb_ordenar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_ordenar.FormattingEnabled = True
        Me.cb_ordenar.Location = New System.Drawing.Point(405, 1)
        Me.cb_ordenar.Margin = New System.Windows.Forms.Padding(1)
        Me.cb_ordenar.Name = "cb_ordenar"
        Me.cb_ordenar.Size = New System.Drawing.Size(94, 21)
        Me.cb_ordenar.TabIndex = 13
        '
        'bt_ordenar_desc
        '
        Me.bt_ordenar_desc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_ordenar_desc.Location = New System.Drawing.Point(367, 1)
        Me.bt_ordenar_desc.Margin = New System.Windows.Forms.Padding(1)
        Me.bt_ordenar_desc.Name = "bt_ordenar_desc"
        Me.bt_ordenar_desc.Size = New System.Drawing.Size(36, 22)
        Me.bt_ordenar_desc.TabIndex = 12
        Me.bt_ordenar_desc.Text = "DESC"
        Me.bt_ordenar_desc.UseVisualStyleBackColor = True
        '
        'bt_ordenar_asc
        '
        Me.bt_ordenar_asc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_ordenar_asc.Location = New System.Drawing.Point(329, 1)
        Me.bt_ordenar_asc.Margin = New System.Windows.Forms.Padding(1)
        Me.bt_ordenar_asc.Name = "bt_ordenar_asc"
        Me.bt_ordenar_asc.Size = New System.Drawing.Size(36, 22)
        Me.bt_ordenar_asc.TabIndex = 11
        Me.bt_ordenar_asc.Text = "ASC"
        Me.bt_ordenar_asc.UseVisualStyleBackColor = True
        '
        'tb_buscar
        '
        Me.tb_buscar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_buscar.Location = New System.Drawing.Point(1, 1)
        Me.tb_buscar.Margin = New System.Windows.Forms.Padding(1)
        Me.tb_buscar.Name = "tb_buscar"
        Me.tb_buscar.Size = New System.Drawing.Size(326, 20)
        Me.tb_buscar.TabIndex = 10
        '
        'bt_previo
        '
        Me.bt_previo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_previo.Location = New System.Drawing.Point(539, 1)
        Me.bt_previo.Margin = New System.Windows.Forms.Padding(1)
        Me.bt_previo.Name = "bt_previo"
        Me.bt_previo.Size = New System.Drawing.Size(36, 22)
        Me.bt_previo.TabIndex = 24
        Me.bt_previo.Text = "<"
        Me.bt_previo.UseVisualStyleBackColor = True
        '
        'tlp_buscador
        '
        Me.tlp_buscador.ColumnCount = 15
        Me.tlp_buscador.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 34.0!))
        Me.tlp_buscador.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.0!))
        Me.tlp_buscador.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.0!))
        Me.tlp_buscador.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_buscador.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.0!))
        Me.tlp_buscador.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.0!))
        Me.tlp_buscador.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.0!))
        Me.tlp_buscador.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.0!))
        Me.tlp_buscador.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.0!))
        Me.tlp_buscador.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.0!))
        Me.tlp_buscador.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.0!))
        Me.tlp_buscador.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.0!))
        Me.tlp_buscador.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.0!))
        Me.tlp_buscador.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.0!))
        Me.tlp_buscador.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.0!))
        Me.tlp_buscador.Controls.Add(Me.lb_total_reg, 13, 0)
        Me.tlp_buscador.Controls.Add(Me.tb_registros_pg, 12, 0)
        Me.tlp_buscador.Controls.Add(Me.bt_ultimo, 10, 0)
        Me.tlp_buscador.Controls.Add(Me.bt_registros_pg, 11, 0)
        Me.tlp_buscador.Controls.Add(Me.bt_siguiente, 9, 0)
        Me.tlp_buscador.Controls.Add(Me.lb_total, 8, 0)
        Me.tlp_buscador.Controls.Add(Me.Label1, 7, 0)
        Me.tlp_buscador.Controls.Add(Me.lb_pagina, 6, 0)
        Me.tlp_buscador.Controls.Add(Me.bt_primero, 4, 0)
        Me.tlp_buscador.Controls.Add(Me.cb_ordenar, 3, 0)
        Me.tlp_buscador.Controls.Add(Me.bt_ordenar_desc, 2, 0)
        Me.tlp_buscador.Controls.Add(Me.bt_ordenar_asc, 1, 0)
        Me.tlp_buscador.Controls.Add(Me.tb_buscar, 0, 0)
        Me.tlp_buscador.Controls.Add(Me.bt_previo, 5, 0)
        Me.tlp_buscador.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_buscador.Location = New System.Drawing.Point(3, 401)
        Me.tlp_buscador.Name = "tlp_buscador"
        Me.tlp_buscador.RowCount = 1
        Me.tlp_buscador.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_buscador.Size = New System.Drawing.Size(965, 24)
        Me.tlp_buscador.TabIndex = 1
        '
        'tlp_principal
        '
        Me.tlp_principal.ColumnCount = 1
        Me.tlp_principal.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_principal.Controls.Add(Me.tlp_buscador, 0, 2)
        Me.tlp_principal.Controls.Add(Me.dgv_datos, 0, 1)
        Me.tlp_principal.Controls.Add(Me.tlp_editar_filtros, 0, 0)
        Me.tlp_principal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_principal.Location = New System.Drawing.Point(0, 0)
        Me.tlp_principal.Name = "tlp_principal"
        Me.tlp_principal.RowCount = 3
        Me.tlp_principal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 65.0!))
        Me.tlp_principal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_principal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlp_principal.Size = New System.Drawing.Size(971, 428)
        Me.tlp_principal.TabIndex = 1
        '
        'tlp_editar_filtros
        '
        Me.tlp_editar_filtros.ColumnCount = 6
        Me.tlp_editar_filtros.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlp_editar_filtros.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlp_editar_filtros.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlp_editar_filtros.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlp_editar_filtros.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlp_editar_filtros.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlp_editar_filtros.Controls.Add(Me.tlp_botones_filtro, 0, 0)
        Me.tlp_editar_filtros.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_editar_filtros.Location = New System.Drawing.Point(0, 0)
        Me.tlp_editar_filtros.Margin = New System.Windows.Forms.Padding(0)
        Me.tlp_editar_filtros.Name = "tlp_editar_filtros"
        Me.tlp_editar_filtros.RowCount = 1
        Me.tlp_editar_filtros.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_editar_filtros.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_editar_filtros.Size = New System.Drawing.Size(971, 65)
        Me.tlp_editar_filtros.TabIndex = 3
        '
        'tlp_botones_filtro
        '
        Me.tlp_botones_filtro.ColumnCount = 3
        Me.tlp_botones_filtro.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlp_botones_filtro.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlp_botones_filtro.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlp_botones_filtro.Controls.Add(Me.bt_limpiar, 2, 0)
        Me.tlp_botones_filtro.Controls.Add(Me.bt_añadir, 1, 0)
        Me.tlp_botones_filtro.Controls.Add(Me.bt_filtro, 0, 0)
        Me.tlp_botones_filtro.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_botones_filtro.Location = New System.Drawing.Point(0, 0)
        Me.tlp_botones_filtro.Margin = New System.Windows.Forms.Padding(0)
        Me.tlp_botones_filtro.Name = "tlp_botones_filtro"
        Me.tlp_botones_filtro.RowCount = 1
        Me.tlp_botones_filtro.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_botones_filtro.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_botones_filtro.Size = New System.Drawing.Size(161, 65)
        Me.tlp_botones_filtro.TabIndex = 0
        '
        'bt_limpiar
        '
        Me.bt_limpiar.BackgroundImage = My.Resources.Resources.limpiar
        Me.bt_limpiar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_limpiar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_limpiar.Location = New System.Drawing.Point(106, 0)
        Me.bt_limpiar.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_limpiar.Name = "bt_limpiar"
        Me.bt_limpiar.Size = New System.Drawing.Size(55, 65)
        Me.bt_limpiar.TabIndex = 2
        Me.bt_limpiar.UseVisualStyleBackColor = True
        '
        'bt_añadir
        '
        Me.bt_añadir.BackgroundImage = My.Resources.Resources.checkverde
        Me.bt_añadir.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_añadir.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_añadir.Location = New System.Drawing.Point(53, 0)
        Me.bt_añadir.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_añadir.Name = "bt_añadir"
        Me.bt_añadir.Size = New System.Drawing.Size(53, 65)
        Me.bt_añadir.TabIndex = 1
        Me.bt_añadir.UseVisualStyleBackColor = True
        '
        'bt_filtro
        '
        Me.bt_filtro.BackgroundImage = My.Resources.Resources.filtro
        Me.bt_filtro.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_filtro.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_filtro.Location = New System.Drawing.Point(0, 0)
        Me.bt_filtro.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_filtro.Name = "bt_filtro"
        Me.bt_filtro.Size = New System.Drawing.Size(53, 65)
        Me.bt_filtro.TabIndex = 0
        Me.bt_filtro.UseVisualStyleBackColor = True
        '
        'dgv_paginado
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tlp_principal)
        Me.Name = "dgv_paginado"
        Me.Size = New System.Drawing.Size(971, 428)
        CType(Me.dgv_datos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlp_buscador.ResumeLayout(False)
        Me.tlp_buscador.PerformLayout()
        Me.tlp_principal.ResumeLayout(False)
        Me.tlp_editar_filtros.ResumeLayout(False)
        Me.tlp_botones_filtro.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgv_datos As System.Windows.Forms.DataGridView
    Friend WithEvents lb_total_reg As System.Windows.Forms.Label
    Friend WithEvents tlp_buscador As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tb_registros_pg As System.Windows.Forms.TextBox
    Friend WithEvents bt_ultimo As System.Windows.Forms.Button
    Friend WithEvents bt_registros_pg As System.Windows.Forms.Button
    Friend WithEvents bt_siguiente As System.Windows.Forms.Button
    Friend WithEvents lb_total As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lb_pagina As System.Windows.Forms.Label
    Friend WithEvents bt_primero As System.Windows.Forms.Button
    Friend WithEvents cb_ordenar As System.Windows.Forms.ComboBox
    Friend WithEvents bt_ordenar_desc As System.Windows.Forms.Button
    Friend WithEvents bt_ordenar_asc As System.Windows.Forms.Button
    Friend WithEvents tb_buscar As System.Windows.Forms.TextBox
    Friend WithEvents bt_previo As System.Windows.Forms.Button
    Friend WithEvents tlp_principal As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlp_editar_filtros As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlp_botones_filtro As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents bt_limpiar As System.Windows.Forms.Button
    Friend WithEvents bt_añadir As System.Windows.Forms.Button
    Friend WithEvents bt_filtro As System.Windows.Forms.Button

End Class
