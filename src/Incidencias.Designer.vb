<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Incidencias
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
        Me.tlp_incidencias = New System.Windows.Forms.TableLayoutPanel()
        Me.gb_levantar_incidencia = New System.Windows.Forms.GroupBox()
        Me.tlp_levantar_incidencia = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_levantar = New System.Windows.Forms.Button()
        Me.dtp_f_levantar = New System.Windows.Forms.DateTimePicker()
        Me.gb_levantada_por = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.lbx_levantar = New System.Windows.Forms.ListBox()
        Me.tb_levantar = New System.Windows.Forms.TextBox()
        Me.bt_limpiar_incidencias = New System.Windows.Forms.Button()
        Me.bt_todas_incidencias = New System.Windows.Forms.Button()
        Me.gb_incidendia = New System.Windows.Forms.GroupBox()
        Me.tlp_datos_incidencia = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_causa_bajadefinitiva = New System.Windows.Forms.Button()
        Me.gb_tripleA = New System.Windows.Forms.GroupBox()
        Me.rb_3a = New System.Windows.Forms.RadioButton()
        Me.rb_2a = New System.Windows.Forms.RadioButton()
        Me.rb_1a = New System.Windows.Forms.RadioButton()
        Me.gv_centro_trabajo = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lbx_centro_trabajo = New System.Windows.Forms.ListBox()
        Me.tb_centro_trabajo = New System.Windows.Forms.TextBox()
        Me.gb_cliente = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lbx_cliente = New System.Windows.Forms.ListBox()
        Me.tb_cliente = New System.Windows.Forms.TextBox()
        Me.gb_centro_incidencia = New System.Windows.Forms.GroupBox()
        Me.tlp_centro_incidencia = New System.Windows.Forms.TableLayoutPanel()
        Me.lbx_centro_incidencia = New System.Windows.Forms.ListBox()
        Me.tb_centro_incidencia = New System.Windows.Forms.TextBox()
        Me.gb_abierta_por = New System.Windows.Forms.GroupBox()
        Me.tlp_abierta_por = New System.Windows.Forms.TableLayoutPanel()
        Me.lbx_abierta_por = New System.Windows.Forms.ListBox()
        Me.tb_abierta_por = New System.Windows.Forms.TextBox()
        Me.lb_titulo_incidencia = New System.Windows.Forms.Label()
        Me.bt_añadir_incidencia = New System.Windows.Forms.Button()
        Me.tb_incidencia = New System.Windows.Forms.TextBox()
        Me.tb_titulo = New System.Windows.Forms.TextBox()
        Me.lb_f_incidencia = New System.Windows.Forms.Label()
        Me.dtp_f_incidencia = New System.Windows.Forms.DateTimePicker()
        Me.ck_no_contratar = New System.Windows.Forms.CheckBox()
        Me.gb_empleado = New System.Windows.Forms.GroupBox()
        Me.tlp_datos_empleado = New System.Windows.Forms.TableLayoutPanel()
        Me.tb_estado = New System.Windows.Forms.TextBox()
        Me.tb_delegacion = New System.Windows.Forms.TextBox()
        Me.tb_categoria = New System.Windows.Forms.TextBox()
        Me.tb_dni = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lb_delegacion = New System.Windows.Forms.Label()
        Me.lb_categoria = New System.Windows.Forms.Label()
        Me.tb_buscar_empleado = New System.Windows.Forms.TextBox()
        Me.lbx_buscar_empleado = New System.Windows.Forms.ListBox()
        Me.bt_seleccionar_empleado = New System.Windows.Forms.Button()
        Me.bt_empleado_sin_codigo = New System.Windows.Forms.Button()
        Me.lb_dni = New System.Windows.Forms.Label()
        Me.dtg_incidencias = New System.Windows.Forms.DataGridView()
        Me.BackgroundWorker_empleados = New System.ComponentModel.BackgroundWorker()
        Me.tlp_incidencias.SuspendLayout()
        Me.gb_levantar_incidencia.SuspendLayout()
        Me.tlp_levantar_incidencia.SuspendLayout()
        Me.gb_levantada_por.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.gb_incidendia.SuspendLayout()
        Me.tlp_datos_incidencia.SuspendLayout()
        Me.gb_tripleA.SuspendLayout()
        Me.gv_centro_trabajo.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.gb_cliente.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.gb_centro_incidencia.SuspendLayout()
        Me.tlp_centro_incidencia.SuspendLayout()
        Me.gb_abierta_por.SuspendLayout()
        Me.tlp_abierta_por.SuspendLayout()
        Me.gb_empleado.SuspendLayout()
        Me.tlp_datos_empleado.SuspendLayout()
        CType(Me.dtg_incidencias, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tlp_incidencias
        '
        Me.tlp_incidencias.ColumnCount = 12
        Me.tlp_incidencias.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_incidencias.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_incidencias.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_incidencias.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_incidencias.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_incidencias.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_incidencias.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_incidencias.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_incidencias.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_incidencias.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_incidencias.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_incidencias.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_incidencias.Controls.Add(Me.gb_levantar_incidencia, 9, 0)
        Me.tlp_incidencias.Controls.Add(Me.bt_limpiar_incidencias, 8, 3)
        Me.tlp_incidencias.Controls.Add(Me.bt_todas_incidencias, 8, 0)
        Me.tlp_incidencias.Controls.Add(Me.gb_incidendia, 0, 5)
        Me.tlp_incidencias.Controls.Add(Me.gb_empleado, 0, 0)
        Me.tlp_incidencias.Controls.Add(Me.dtg_incidencias, 0, 10)
        Me.tlp_incidencias.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_incidencias.Location = New System.Drawing.Point(0, 0)
        Me.tlp_incidencias.Name = "tlp_incidencias"
        Me.tlp_incidencias.RowCount = 20
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_incidencias.Size = New System.Drawing.Size(1165, 580)
        Me.tlp_incidencias.TabIndex = 0
        '
        'gb_levantar_incidencia
        '
        Me.tlp_incidencias.SetColumnSpan(Me.gb_levantar_incidencia, 3)
        Me.gb_levantar_incidencia.Controls.Add(Me.tlp_levantar_incidencia)
        Me.gb_levantar_incidencia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_levantar_incidencia.Location = New System.Drawing.Point(876, 3)
        Me.gb_levantar_incidencia.Name = "gb_levantar_incidencia"
        Me.tlp_incidencias.SetRowSpan(Me.gb_levantar_incidencia, 5)
        Me.gb_levantar_incidencia.Size = New System.Drawing.Size(286, 139)
        Me.gb_levantar_incidencia.TabIndex = 200
        Me.gb_levantar_incidencia.TabStop = False
        Me.gb_levantar_incidencia.Text = "Levantar Incidencia"
        '
        'tlp_levantar_incidencia
        '
        Me.tlp_levantar_incidencia.ColumnCount = 2
        Me.tlp_levantar_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 75.0!))
        Me.tlp_levantar_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_levantar_incidencia.Controls.Add(Me.bt_levantar, 0, 2)
        Me.tlp_levantar_incidencia.Controls.Add(Me.dtp_f_levantar, 0, 0)
        Me.tlp_levantar_incidencia.Controls.Add(Me.gb_levantada_por, 0, 0)
        Me.tlp_levantar_incidencia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_levantar_incidencia.Location = New System.Drawing.Point(3, 16)
        Me.tlp_levantar_incidencia.Name = "tlp_levantar_incidencia"
        Me.tlp_levantar_incidencia.RowCount = 4
        Me.tlp_levantar_incidencia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_levantar_incidencia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_levantar_incidencia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_levantar_incidencia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_levantar_incidencia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_levantar_incidencia.Size = New System.Drawing.Size(280, 120)
        Me.tlp_levantar_incidencia.TabIndex = 117
        '
        'bt_levantar
        '
        Me.bt_levantar.BackgroundImage = My.Resources.Resources.checkverde
        Me.bt_levantar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_levantar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_levantar.Location = New System.Drawing.Point(213, 63)
        Me.bt_levantar.Name = "bt_levantar"
        Me.tlp_levantar_incidencia.SetRowSpan(Me.bt_levantar, 2)
        Me.bt_levantar.Size = New System.Drawing.Size(64, 54)
        Me.bt_levantar.TabIndex = 115
        Me.bt_levantar.UseVisualStyleBackColor = True
        '
        'dtp_f_levantar
        '
        Me.dtp_f_levantar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_f_levantar.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_f_levantar.Location = New System.Drawing.Point(213, 3)
        Me.dtp_f_levantar.Name = "dtp_f_levantar"
        Me.dtp_f_levantar.Size = New System.Drawing.Size(64, 20)
        Me.dtp_f_levantar.TabIndex = 114
        '
        'gb_levantada_por
        '
        Me.gb_levantada_por.Controls.Add(Me.TableLayoutPanel3)
        Me.gb_levantada_por.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_levantada_por.Location = New System.Drawing.Point(3, 3)
        Me.gb_levantada_por.Name = "gb_levantada_por"
        Me.tlp_levantar_incidencia.SetRowSpan(Me.gb_levantada_por, 4)
        Me.gb_levantada_por.Size = New System.Drawing.Size(204, 114)
        Me.gb_levantada_por.TabIndex = 112
        Me.gb_levantada_por.TabStop = False
        Me.gb_levantada_por.Text = "levantada por"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.lbx_levantar, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.tb_levantar, 0, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(198, 95)
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'lbx_levantar
        '
        Me.TableLayoutPanel3.SetColumnSpan(Me.lbx_levantar, 2)
        Me.lbx_levantar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbx_levantar.FormattingEnabled = True
        Me.lbx_levantar.Location = New System.Drawing.Point(3, 28)
        Me.lbx_levantar.Name = "lbx_levantar"
        Me.lbx_levantar.Size = New System.Drawing.Size(192, 64)
        Me.lbx_levantar.TabIndex = 116
        Me.lbx_levantar.Visible = False
        '
        'tb_levantar
        '
        Me.TableLayoutPanel3.SetColumnSpan(Me.tb_levantar, 2)
        Me.tb_levantar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_levantar.Location = New System.Drawing.Point(3, 3)
        Me.tb_levantar.Name = "tb_levantar"
        Me.tb_levantar.Size = New System.Drawing.Size(192, 20)
        Me.tb_levantar.TabIndex = 113
        '
        'bt_limpiar_incidencias
        '
        Me.bt_limpiar_incidencias.BackgroundImage = My.Resources.Resources.limpiar
        Me.bt_limpiar_incidencias.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_limpiar_incidencias.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_limpiar_incidencias.Location = New System.Drawing.Point(779, 90)
        Me.bt_limpiar_incidencias.Name = "bt_limpiar_incidencias"
        Me.tlp_incidencias.SetRowSpan(Me.bt_limpiar_incidencias, 2)
        Me.bt_limpiar_incidencias.Size = New System.Drawing.Size(91, 52)
        Me.bt_limpiar_incidencias.TabIndex = 0
        Me.bt_limpiar_incidencias.UseVisualStyleBackColor = True
        '
        'bt_todas_incidencias
        '
        Me.bt_todas_incidencias.BackgroundImage = My.Resources.Resources.notas
        Me.bt_todas_incidencias.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_todas_incidencias.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_todas_incidencias.Location = New System.Drawing.Point(779, 3)
        Me.bt_todas_incidencias.Name = "bt_todas_incidencias"
        Me.tlp_incidencias.SetRowSpan(Me.bt_todas_incidencias, 3)
        Me.bt_todas_incidencias.Size = New System.Drawing.Size(91, 81)
        Me.bt_todas_incidencias.TabIndex = 15
        Me.bt_todas_incidencias.UseVisualStyleBackColor = True
        '
        'gb_incidendia
        '
        Me.tlp_incidencias.SetColumnSpan(Me.gb_incidendia, 12)
        Me.gb_incidendia.Controls.Add(Me.tlp_datos_incidencia)
        Me.gb_incidendia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_incidendia.Location = New System.Drawing.Point(3, 148)
        Me.gb_incidendia.Name = "gb_incidendia"
        Me.tlp_incidencias.SetRowSpan(Me.gb_incidendia, 5)
        Me.gb_incidendia.Size = New System.Drawing.Size(1159, 139)
        Me.gb_incidendia.TabIndex = 130
        Me.gb_incidendia.TabStop = False
        Me.gb_incidendia.Text = "Incidencia"
        '
        'tlp_datos_incidencia
        '
        Me.tlp_datos_incidencia.ColumnCount = 21
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.761905!))
        Me.tlp_datos_incidencia.Controls.Add(Me.bt_causa_bajadefinitiva, 20, 1)
        Me.tlp_datos_incidencia.Controls.Add(Me.gb_tripleA, 14, 1)
        Me.tlp_datos_incidencia.Controls.Add(Me.gv_centro_trabajo, 18, 0)
        Me.tlp_datos_incidencia.Controls.Add(Me.gb_cliente, 15, 0)
        Me.tlp_datos_incidencia.Controls.Add(Me.gb_centro_incidencia, 3, 0)
        Me.tlp_datos_incidencia.Controls.Add(Me.gb_abierta_por, 0, 0)
        Me.tlp_datos_incidencia.Controls.Add(Me.lb_titulo_incidencia, 8, 0)
        Me.tlp_datos_incidencia.Controls.Add(Me.bt_añadir_incidencia, 20, 2)
        Me.tlp_datos_incidencia.Controls.Add(Me.tb_incidencia, 5, 1)
        Me.tlp_datos_incidencia.Controls.Add(Me.tb_titulo, 9, 0)
        Me.tlp_datos_incidencia.Controls.Add(Me.lb_f_incidencia, 6, 0)
        Me.tlp_datos_incidencia.Controls.Add(Me.dtp_f_incidencia, 7, 0)
        Me.tlp_datos_incidencia.Controls.Add(Me.ck_no_contratar, 20, 0)
        Me.tlp_datos_incidencia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_datos_incidencia.Location = New System.Drawing.Point(3, 16)
        Me.tlp_datos_incidencia.Name = "tlp_datos_incidencia"
        Me.tlp_datos_incidencia.RowCount = 4
        Me.tlp_datos_incidencia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_datos_incidencia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_datos_incidencia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_datos_incidencia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_datos_incidencia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datos_incidencia.Size = New System.Drawing.Size(1153, 120)
        Me.tlp_datos_incidencia.TabIndex = 2
        '
        'bt_causa_bajadefinitiva
        '
        Me.bt_causa_bajadefinitiva.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_causa_bajadefinitiva.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_causa_bajadefinitiva.Location = New System.Drawing.Point(1080, 30)
        Me.bt_causa_bajadefinitiva.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_causa_bajadefinitiva.Name = "bt_causa_bajadefinitiva"
        Me.bt_causa_bajadefinitiva.Size = New System.Drawing.Size(73, 30)
        Me.bt_causa_bajadefinitiva.TabIndex = 152
        Me.bt_causa_bajadefinitiva.Tag = "SELECT id_causa_bajadefinitiva as id, cod_causa_bajadefinitiva as cod FROM cptcn_" & _
    "causas_bajadefinitiva WHERE f_eliminar IS NULL "
        Me.bt_causa_bajadefinitiva.Text = "(4) Incidencia Grave"
        Me.bt_causa_bajadefinitiva.UseVisualStyleBackColor = True
        Me.bt_causa_bajadefinitiva.Visible = False
        '
        'gb_tripleA
        '
        Me.gb_tripleA.Controls.Add(Me.rb_3a)
        Me.gb_tripleA.Controls.Add(Me.rb_2a)
        Me.gb_tripleA.Controls.Add(Me.rb_1a)
        Me.gb_tripleA.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_tripleA.Location = New System.Drawing.Point(756, 30)
        Me.gb_tripleA.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_tripleA.Name = "gb_tripleA"
        Me.tlp_datos_incidencia.SetRowSpan(Me.gb_tripleA, 3)
        Me.gb_tripleA.Size = New System.Drawing.Size(54, 90)
        Me.gb_tripleA.TabIndex = 140
        Me.gb_tripleA.TabStop = False
        Me.gb_tripleA.Text = "Triple A"
        '
        'rb_3a
        '
        Me.rb_3a.AutoSize = True
        Me.rb_3a.Enabled = False
        Me.rb_3a.Location = New System.Drawing.Point(6, 65)
        Me.rb_3a.Name = "rb_3a"
        Me.rb_3a.Size = New System.Drawing.Size(46, 17)
        Me.rb_3a.TabIndex = 12
        Me.rb_3a.TabStop = True
        Me.rb_3a.Tag = "3"
        Me.rb_3a.Text = "AAA"
        Me.rb_3a.UseVisualStyleBackColor = True
        '
        'rb_2a
        '
        Me.rb_2a.AutoSize = True
        Me.rb_2a.Enabled = False
        Me.rb_2a.Location = New System.Drawing.Point(6, 42)
        Me.rb_2a.Name = "rb_2a"
        Me.rb_2a.Size = New System.Drawing.Size(39, 17)
        Me.rb_2a.TabIndex = 11
        Me.rb_2a.TabStop = True
        Me.rb_2a.Tag = "2"
        Me.rb_2a.Text = "AA"
        Me.rb_2a.UseVisualStyleBackColor = True
        '
        'rb_1a
        '
        Me.rb_1a.AutoSize = True
        Me.rb_1a.Enabled = False
        Me.rb_1a.Location = New System.Drawing.Point(6, 19)
        Me.rb_1a.Name = "rb_1a"
        Me.rb_1a.Size = New System.Drawing.Size(32, 17)
        Me.rb_1a.TabIndex = 10
        Me.rb_1a.TabStop = True
        Me.rb_1a.Tag = "1"
        Me.rb_1a.Text = "A"
        Me.rb_1a.UseVisualStyleBackColor = True
        '
        'gv_centro_trabajo
        '
        Me.tlp_datos_incidencia.SetColumnSpan(Me.gv_centro_trabajo, 2)
        Me.gv_centro_trabajo.Controls.Add(Me.TableLayoutPanel2)
        Me.gv_centro_trabajo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gv_centro_trabajo.Location = New System.Drawing.Point(975, 3)
        Me.gv_centro_trabajo.Name = "gv_centro_trabajo"
        Me.tlp_datos_incidencia.SetRowSpan(Me.gv_centro_trabajo, 4)
        Me.gv_centro_trabajo.Size = New System.Drawing.Size(102, 114)
        Me.gv_centro_trabajo.TabIndex = 151
        Me.gv_centro_trabajo.TabStop = False
        Me.gv_centro_trabajo.Text = "Centro de trabajo"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.lbx_centro_trabajo, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.tb_centro_trabajo, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(96, 95)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'lbx_centro_trabajo
        '
        Me.lbx_centro_trabajo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbx_centro_trabajo.FormattingEnabled = True
        Me.lbx_centro_trabajo.Location = New System.Drawing.Point(3, 28)
        Me.lbx_centro_trabajo.Name = "lbx_centro_trabajo"
        Me.lbx_centro_trabajo.Size = New System.Drawing.Size(90, 64)
        Me.lbx_centro_trabajo.TabIndex = 19
        Me.lbx_centro_trabajo.Visible = False
        '
        'tb_centro_trabajo
        '
        Me.tb_centro_trabajo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_centro_trabajo.Location = New System.Drawing.Point(3, 3)
        Me.tb_centro_trabajo.Name = "tb_centro_trabajo"
        Me.tb_centro_trabajo.Size = New System.Drawing.Size(90, 20)
        Me.tb_centro_trabajo.TabIndex = 14
        '
        'gb_cliente
        '
        Me.tlp_datos_incidencia.SetColumnSpan(Me.gb_cliente, 3)
        Me.gb_cliente.Controls.Add(Me.TableLayoutPanel1)
        Me.gb_cliente.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_cliente.Location = New System.Drawing.Point(813, 3)
        Me.gb_cliente.Name = "gb_cliente"
        Me.tlp_datos_incidencia.SetRowSpan(Me.gb_cliente, 4)
        Me.gb_cliente.Size = New System.Drawing.Size(156, 114)
        Me.gb_cliente.TabIndex = 150
        Me.gb_cliente.TabStop = False
        Me.gb_cliente.Text = "Cliente"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lbx_cliente, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.tb_cliente, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(150, 95)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'lbx_cliente
        '
        Me.lbx_cliente.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbx_cliente.FormattingEnabled = True
        Me.lbx_cliente.Location = New System.Drawing.Point(3, 28)
        Me.lbx_cliente.Name = "lbx_cliente"
        Me.lbx_cliente.Size = New System.Drawing.Size(144, 64)
        Me.lbx_cliente.TabIndex = 19
        Me.lbx_cliente.Visible = False
        '
        'tb_cliente
        '
        Me.tb_cliente.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_cliente.Location = New System.Drawing.Point(3, 3)
        Me.tb_cliente.Name = "tb_cliente"
        Me.tb_cliente.Size = New System.Drawing.Size(144, 20)
        Me.tb_cliente.TabIndex = 13
        '
        'gb_centro_incidencia
        '
        Me.tlp_datos_incidencia.SetColumnSpan(Me.gb_centro_incidencia, 2)
        Me.gb_centro_incidencia.Controls.Add(Me.tlp_centro_incidencia)
        Me.gb_centro_incidencia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_centro_incidencia.Location = New System.Drawing.Point(165, 3)
        Me.gb_centro_incidencia.Name = "gb_centro_incidencia"
        Me.tlp_datos_incidencia.SetRowSpan(Me.gb_centro_incidencia, 4)
        Me.gb_centro_incidencia.Size = New System.Drawing.Size(102, 114)
        Me.gb_centro_incidencia.TabIndex = 120
        Me.gb_centro_incidencia.TabStop = False
        Me.gb_centro_incidencia.Text = "Centro incidencia"
        '
        'tlp_centro_incidencia
        '
        Me.tlp_centro_incidencia.ColumnCount = 1
        Me.tlp_centro_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_centro_incidencia.Controls.Add(Me.lbx_centro_incidencia, 0, 1)
        Me.tlp_centro_incidencia.Controls.Add(Me.tb_centro_incidencia, 0, 0)
        Me.tlp_centro_incidencia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_centro_incidencia.Location = New System.Drawing.Point(3, 16)
        Me.tlp_centro_incidencia.Name = "tlp_centro_incidencia"
        Me.tlp_centro_incidencia.RowCount = 2
        Me.tlp_centro_incidencia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlp_centro_incidencia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_centro_incidencia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_centro_incidencia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_centro_incidencia.Size = New System.Drawing.Size(96, 95)
        Me.tlp_centro_incidencia.TabIndex = 0
        '
        'lbx_centro_incidencia
        '
        Me.lbx_centro_incidencia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbx_centro_incidencia.FormattingEnabled = True
        Me.lbx_centro_incidencia.Location = New System.Drawing.Point(3, 28)
        Me.lbx_centro_incidencia.Name = "lbx_centro_incidencia"
        Me.lbx_centro_incidencia.Size = New System.Drawing.Size(90, 64)
        Me.lbx_centro_incidencia.TabIndex = 19
        Me.lbx_centro_incidencia.Visible = False
        '
        'tb_centro_incidencia
        '
        Me.tb_centro_incidencia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_centro_incidencia.Location = New System.Drawing.Point(3, 3)
        Me.tb_centro_incidencia.Name = "tb_centro_incidencia"
        Me.tb_centro_incidencia.Size = New System.Drawing.Size(90, 20)
        Me.tb_centro_incidencia.TabIndex = 5
        '
        'gb_abierta_por
        '
        Me.tlp_datos_incidencia.SetColumnSpan(Me.gb_abierta_por, 3)
        Me.gb_abierta_por.Controls.Add(Me.tlp_abierta_por)
        Me.gb_abierta_por.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_abierta_por.Location = New System.Drawing.Point(3, 3)
        Me.gb_abierta_por.Name = "gb_abierta_por"
        Me.tlp_datos_incidencia.SetRowSpan(Me.gb_abierta_por, 4)
        Me.gb_abierta_por.Size = New System.Drawing.Size(156, 114)
        Me.gb_abierta_por.TabIndex = 110
        Me.gb_abierta_por.TabStop = False
        Me.gb_abierta_por.Text = "Abierta por"
        '
        'tlp_abierta_por
        '
        Me.tlp_abierta_por.ColumnCount = 1
        Me.tlp_abierta_por.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_abierta_por.Controls.Add(Me.lbx_abierta_por, 0, 1)
        Me.tlp_abierta_por.Controls.Add(Me.tb_abierta_por, 0, 0)
        Me.tlp_abierta_por.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_abierta_por.Location = New System.Drawing.Point(3, 16)
        Me.tlp_abierta_por.Name = "tlp_abierta_por"
        Me.tlp_abierta_por.RowCount = 2
        Me.tlp_abierta_por.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlp_abierta_por.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_abierta_por.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_abierta_por.Size = New System.Drawing.Size(150, 95)
        Me.tlp_abierta_por.TabIndex = 0
        '
        'lbx_abierta_por
        '
        Me.tlp_abierta_por.SetColumnSpan(Me.lbx_abierta_por, 2)
        Me.lbx_abierta_por.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbx_abierta_por.FormattingEnabled = True
        Me.lbx_abierta_por.Location = New System.Drawing.Point(3, 28)
        Me.lbx_abierta_por.Name = "lbx_abierta_por"
        Me.lbx_abierta_por.Size = New System.Drawing.Size(144, 64)
        Me.lbx_abierta_por.TabIndex = 18
        Me.lbx_abierta_por.Visible = False
        '
        'tb_abierta_por
        '
        Me.tlp_abierta_por.SetColumnSpan(Me.tb_abierta_por, 2)
        Me.tb_abierta_por.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_abierta_por.Location = New System.Drawing.Point(3, 3)
        Me.tb_abierta_por.Name = "tb_abierta_por"
        Me.tb_abierta_por.Size = New System.Drawing.Size(144, 20)
        Me.tb_abierta_por.TabIndex = 4
        '
        'lb_titulo_incidencia
        '
        Me.lb_titulo_incidencia.AutoSize = True
        Me.lb_titulo_incidencia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_titulo_incidencia.Location = New System.Drawing.Point(435, 0)
        Me.lb_titulo_incidencia.Name = "lb_titulo_incidencia"
        Me.lb_titulo_incidencia.Size = New System.Drawing.Size(48, 30)
        Me.lb_titulo_incidencia.TabIndex = 17
        Me.lb_titulo_incidencia.Text = "Título"
        Me.lb_titulo_incidencia.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'bt_añadir_incidencia
        '
        Me.bt_añadir_incidencia.BackgroundImage = My.Resources.Resources.mas1
        Me.bt_añadir_incidencia.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_añadir_incidencia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_añadir_incidencia.Location = New System.Drawing.Point(1083, 63)
        Me.bt_añadir_incidencia.Name = "bt_añadir_incidencia"
        Me.tlp_datos_incidencia.SetRowSpan(Me.bt_añadir_incidencia, 2)
        Me.bt_añadir_incidencia.Size = New System.Drawing.Size(67, 54)
        Me.bt_añadir_incidencia.TabIndex = 16
        Me.bt_añadir_incidencia.UseVisualStyleBackColor = True
        '
        'tb_incidencia
        '
        Me.tlp_datos_incidencia.SetColumnSpan(Me.tb_incidencia, 9)
        Me.tb_incidencia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_incidencia.Location = New System.Drawing.Point(273, 33)
        Me.tb_incidencia.Multiline = True
        Me.tb_incidencia.Name = "tb_incidencia"
        Me.tlp_datos_incidencia.SetRowSpan(Me.tb_incidencia, 3)
        Me.tb_incidencia.Size = New System.Drawing.Size(480, 84)
        Me.tb_incidencia.TabIndex = 8
        '
        'tb_titulo
        '
        Me.tlp_datos_incidencia.SetColumnSpan(Me.tb_titulo, 6)
        Me.tb_titulo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_titulo.Location = New System.Drawing.Point(489, 3)
        Me.tb_titulo.Name = "tb_titulo"
        Me.tb_titulo.Size = New System.Drawing.Size(318, 20)
        Me.tb_titulo.TabIndex = 7
        '
        'lb_f_incidencia
        '
        Me.lb_f_incidencia.AutoSize = True
        Me.lb_f_incidencia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_f_incidencia.Location = New System.Drawing.Point(327, 0)
        Me.lb_f_incidencia.Name = "lb_f_incidencia"
        Me.lb_f_incidencia.Size = New System.Drawing.Size(48, 30)
        Me.lb_f_incidencia.TabIndex = 4
        Me.lb_f_incidencia.Text = "Fecha Incidencia"
        Me.lb_f_incidencia.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dtp_f_incidencia
        '
        Me.dtp_f_incidencia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_f_incidencia.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_f_incidencia.Location = New System.Drawing.Point(381, 3)
        Me.dtp_f_incidencia.Name = "dtp_f_incidencia"
        Me.dtp_f_incidencia.Size = New System.Drawing.Size(48, 20)
        Me.dtp_f_incidencia.TabIndex = 6
        '
        'ck_no_contratar
        '
        Me.ck_no_contratar.AutoSize = True
        Me.ck_no_contratar.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ck_no_contratar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ck_no_contratar.Location = New System.Drawing.Point(1083, 3)
        Me.ck_no_contratar.Name = "ck_no_contratar"
        Me.ck_no_contratar.Size = New System.Drawing.Size(67, 24)
        Me.ck_no_contratar.TabIndex = 15
        Me.ck_no_contratar.Text = "No contratar"
        Me.ck_no_contratar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ck_no_contratar.UseVisualStyleBackColor = True
        '
        'gb_empleado
        '
        Me.tlp_incidencias.SetColumnSpan(Me.gb_empleado, 8)
        Me.gb_empleado.Controls.Add(Me.tlp_datos_empleado)
        Me.gb_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_empleado.Location = New System.Drawing.Point(3, 3)
        Me.gb_empleado.Name = "gb_empleado"
        Me.tlp_incidencias.SetRowSpan(Me.gb_empleado, 5)
        Me.gb_empleado.Size = New System.Drawing.Size(770, 139)
        Me.gb_empleado.TabIndex = 100
        Me.gb_empleado.TabStop = False
        Me.gb_empleado.Text = "Empleado"
        '
        'tlp_datos_empleado
        '
        Me.tlp_datos_empleado.ColumnCount = 7
        Me.tlp_datos_empleado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 19.0!))
        Me.tlp_datos_empleado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 19.0!))
        Me.tlp_datos_empleado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tlp_datos_empleado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.tlp_datos_empleado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 19.0!))
        Me.tlp_datos_empleado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.tlp_datos_empleado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 19.0!))
        Me.tlp_datos_empleado.Controls.Add(Me.tb_estado, 6, 1)
        Me.tlp_datos_empleado.Controls.Add(Me.tb_delegacion, 4, 1)
        Me.tlp_datos_empleado.Controls.Add(Me.tb_categoria, 6, 0)
        Me.tlp_datos_empleado.Controls.Add(Me.tb_dni, 4, 0)
        Me.tlp_datos_empleado.Controls.Add(Me.Label1, 5, 1)
        Me.tlp_datos_empleado.Controls.Add(Me.lb_delegacion, 3, 1)
        Me.tlp_datos_empleado.Controls.Add(Me.lb_categoria, 5, 0)
        Me.tlp_datos_empleado.Controls.Add(Me.tb_buscar_empleado, 0, 0)
        Me.tlp_datos_empleado.Controls.Add(Me.lbx_buscar_empleado, 0, 1)
        Me.tlp_datos_empleado.Controls.Add(Me.bt_seleccionar_empleado, 2, 0)
        Me.tlp_datos_empleado.Controls.Add(Me.bt_empleado_sin_codigo, 2, 1)
        Me.tlp_datos_empleado.Controls.Add(Me.lb_dni, 3, 0)
        Me.tlp_datos_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_datos_empleado.Location = New System.Drawing.Point(3, 16)
        Me.tlp_datos_empleado.Name = "tlp_datos_empleado"
        Me.tlp_datos_empleado.RowCount = 4
        Me.tlp_datos_empleado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_datos_empleado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_datos_empleado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_datos_empleado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_datos_empleado.Size = New System.Drawing.Size(764, 120)
        Me.tlp_datos_empleado.TabIndex = 109
        '
        'tb_estado
        '
        Me.tb_estado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_estado.Enabled = False
        Me.tb_estado.Location = New System.Drawing.Point(626, 33)
        Me.tb_estado.Name = "tb_estado"
        Me.tb_estado.Size = New System.Drawing.Size(135, 20)
        Me.tb_estado.TabIndex = 104
        '
        'tb_delegacion
        '
        Me.tb_delegacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_delegacion.Enabled = False
        Me.tb_delegacion.Location = New System.Drawing.Point(403, 33)
        Me.tb_delegacion.Name = "tb_delegacion"
        Me.tb_delegacion.Size = New System.Drawing.Size(131, 20)
        Me.tb_delegacion.TabIndex = 102
        '
        'tb_categoria
        '
        Me.tb_categoria.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_categoria.Enabled = False
        Me.tb_categoria.Location = New System.Drawing.Point(626, 3)
        Me.tb_categoria.Name = "tb_categoria"
        Me.tb_categoria.Size = New System.Drawing.Size(135, 20)
        Me.tb_categoria.TabIndex = 103
        '
        'tb_dni
        '
        Me.tb_dni.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_dni.Enabled = False
        Me.tb_dni.Location = New System.Drawing.Point(403, 3)
        Me.tb_dni.Name = "tb_dni"
        Me.tb_dni.Size = New System.Drawing.Size(131, 20)
        Me.tb_dni.TabIndex = 101
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(540, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 30)
        Me.Label1.TabIndex = 108
        Me.Label1.Text = "Estado"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_delegacion
        '
        Me.lb_delegacion.AutoSize = True
        Me.lb_delegacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_delegacion.Location = New System.Drawing.Point(317, 30)
        Me.lb_delegacion.Name = "lb_delegacion"
        Me.lb_delegacion.Size = New System.Drawing.Size(80, 30)
        Me.lb_delegacion.TabIndex = 106
        Me.lb_delegacion.Text = "Delegación"
        Me.lb_delegacion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_categoria
        '
        Me.lb_categoria.AutoSize = True
        Me.lb_categoria.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_categoria.Location = New System.Drawing.Point(540, 0)
        Me.lb_categoria.Name = "lb_categoria"
        Me.lb_categoria.Size = New System.Drawing.Size(80, 30)
        Me.lb_categoria.TabIndex = 107
        Me.lb_categoria.Text = "Categoria"
        Me.lb_categoria.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tb_buscar_empleado
        '
        Me.tlp_datos_empleado.SetColumnSpan(Me.tb_buscar_empleado, 2)
        Me.tb_buscar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_buscar_empleado.Location = New System.Drawing.Point(3, 3)
        Me.tb_buscar_empleado.Name = "tb_buscar_empleado"
        Me.tb_buscar_empleado.Size = New System.Drawing.Size(268, 20)
        Me.tb_buscar_empleado.TabIndex = 0
        '
        'lbx_buscar_empleado
        '
        Me.tlp_datos_empleado.SetColumnSpan(Me.lbx_buscar_empleado, 2)
        Me.lbx_buscar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbx_buscar_empleado.FormattingEnabled = True
        Me.lbx_buscar_empleado.Location = New System.Drawing.Point(3, 33)
        Me.lbx_buscar_empleado.Name = "lbx_buscar_empleado"
        Me.tlp_datos_empleado.SetRowSpan(Me.lbx_buscar_empleado, 3)
        Me.lbx_buscar_empleado.Size = New System.Drawing.Size(268, 84)
        Me.lbx_buscar_empleado.TabIndex = 100
        Me.lbx_buscar_empleado.Visible = False
        '
        'bt_seleccionar_empleado
        '
        Me.bt_seleccionar_empleado.BackgroundImage = My.Resources.Resources.play
        Me.bt_seleccionar_empleado.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_seleccionar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_seleccionar_empleado.Location = New System.Drawing.Point(274, 0)
        Me.bt_seleccionar_empleado.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_seleccionar_empleado.Name = "bt_seleccionar_empleado"
        Me.bt_seleccionar_empleado.Size = New System.Drawing.Size(40, 30)
        Me.bt_seleccionar_empleado.TabIndex = 1
        Me.bt_seleccionar_empleado.UseVisualStyleBackColor = True
        '
        'bt_empleado_sin_codigo
        '
        Me.bt_empleado_sin_codigo.BackgroundImage = My.Resources.Resources.limpiar
        Me.bt_empleado_sin_codigo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_empleado_sin_codigo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_empleado_sin_codigo.Location = New System.Drawing.Point(274, 30)
        Me.bt_empleado_sin_codigo.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_empleado_sin_codigo.Name = "bt_empleado_sin_codigo"
        Me.bt_empleado_sin_codigo.Size = New System.Drawing.Size(40, 30)
        Me.bt_empleado_sin_codigo.TabIndex = 3
        Me.bt_empleado_sin_codigo.UseVisualStyleBackColor = True
        '
        'lb_dni
        '
        Me.lb_dni.AutoSize = True
        Me.lb_dni.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_dni.Location = New System.Drawing.Point(317, 0)
        Me.lb_dni.Name = "lb_dni"
        Me.lb_dni.Size = New System.Drawing.Size(80, 30)
        Me.lb_dni.TabIndex = 105
        Me.lb_dni.Text = "D.N.I."
        Me.lb_dni.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dtg_incidencias
        '
        Me.dtg_incidencias.AllowUserToAddRows = False
        Me.dtg_incidencias.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dtg_incidencias.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.tlp_incidencias.SetColumnSpan(Me.dtg_incidencias, 12)
        Me.dtg_incidencias.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtg_incidencias.Location = New System.Drawing.Point(3, 293)
        Me.dtg_incidencias.Name = "dtg_incidencias"
        Me.tlp_incidencias.SetRowSpan(Me.dtg_incidencias, 10)
        Me.dtg_incidencias.Size = New System.Drawing.Size(1159, 284)
        Me.dtg_incidencias.TabIndex = 2
        Me.dtg_incidencias.Visible = False
        '
        'BackgroundWorker_empleados
        '
        '
        'Incidencias
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1165, 580)
        Me.Controls.Add(Me.tlp_incidencias)
        Me.Name = "Incidencias"
        Me.Text = "Incidencias"
        Me.tlp_incidencias.ResumeLayout(False)
        Me.gb_levantar_incidencia.ResumeLayout(False)
        Me.tlp_levantar_incidencia.ResumeLayout(False)
        Me.gb_levantada_por.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.gb_incidendia.ResumeLayout(False)
        Me.tlp_datos_incidencia.ResumeLayout(False)
        Me.tlp_datos_incidencia.PerformLayout()
        Me.gb_tripleA.ResumeLayout(False)
        Me.gb_tripleA.PerformLayout()
        Me.gv_centro_trabajo.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.gb_cliente.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.gb_centro_incidencia.ResumeLayout(False)
        Me.tlp_centro_incidencia.ResumeLayout(False)
        Me.tlp_centro_incidencia.PerformLayout()
        Me.gb_abierta_por.ResumeLayout(False)
        Me.tlp_abierta_por.ResumeLayout(False)
        Me.tlp_abierta_por.PerformLayout()
        Me.gb_empleado.ResumeLayout(False)
        Me.tlp_datos_empleado.ResumeLayout(False)
        Me.tlp_datos_empleado.PerformLayout()
        CType(Me.dtg_incidencias, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlp_incidencias As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents gb_incidendia As System.Windows.Forms.GroupBox
    Friend WithEvents gb_empleado As System.Windows.Forms.GroupBox
    Friend WithEvents dtg_incidencias As System.Windows.Forms.DataGridView
    Friend WithEvents tlp_datos_incidencia As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tb_incidencia As System.Windows.Forms.TextBox
    Friend WithEvents tb_titulo As System.Windows.Forms.TextBox
    Friend WithEvents lb_f_incidencia As System.Windows.Forms.Label
    Friend WithEvents dtp_f_incidencia As System.Windows.Forms.DateTimePicker
    Friend WithEvents tlp_datos_empleado As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tb_estado As System.Windows.Forms.TextBox
    Friend WithEvents tb_delegacion As System.Windows.Forms.TextBox
    Friend WithEvents tb_categoria As System.Windows.Forms.TextBox
    Friend WithEvents tb_dni As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lb_delegacion As System.Windows.Forms.Label
    Friend WithEvents lb_categoria As System.Windows.Forms.Label
    Friend WithEvents tb_buscar_empleado As System.Windows.Forms.TextBox
    Friend WithEvents lbx_buscar_empleado As System.Windows.Forms.ListBox
    Friend WithEvents bt_seleccionar_empleado As System.Windows.Forms.Button
    Friend WithEvents bt_empleado_sin_codigo As System.Windows.Forms.Button
    Friend WithEvents lb_dni As System.Windows.Forms.Label
    Friend WithEvents bt_limpiar_incidencias As System.Windows.Forms.Button
    Friend WithEvents bt_todas_incidencias As System.Windows.Forms.Button
    Friend WithEvents bt_añadir_incidencia As Button
    Friend WithEvents BackgroundWorker_empleados As ComponentModel.BackgroundWorker
    Friend WithEvents lb_titulo_incidencia As System.Windows.Forms.Label
    Friend WithEvents gb_abierta_por As System.Windows.Forms.GroupBox
    Friend WithEvents tlp_abierta_por As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lbx_abierta_por As System.Windows.Forms.ListBox
    Friend WithEvents tb_abierta_por As System.Windows.Forms.TextBox
    Friend WithEvents gb_centro_incidencia As System.Windows.Forms.GroupBox
    Friend WithEvents tlp_centro_incidencia As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lbx_centro_incidencia As System.Windows.Forms.ListBox
    Friend WithEvents tb_centro_incidencia As System.Windows.Forms.TextBox
    Friend WithEvents ck_no_contratar As System.Windows.Forms.CheckBox
    Friend WithEvents gv_centro_trabajo As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lbx_centro_trabajo As System.Windows.Forms.ListBox
    Friend WithEvents tb_centro_trabajo As System.Windows.Forms.TextBox
    Friend WithEvents gb_cliente As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lbx_cliente As System.Windows.Forms.ListBox
    Friend WithEvents tb_cliente As System.Windows.Forms.TextBox
    Friend WithEvents gb_levantar_incidencia As System.Windows.Forms.GroupBox
    Friend WithEvents tlp_levantar_incidencia As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents bt_levantar As System.Windows.Forms.Button
    Friend WithEvents dtp_f_levantar As System.Windows.Forms.DateTimePicker
    Friend WithEvents gb_levantada_por As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lbx_levantar As System.Windows.Forms.ListBox
    Friend WithEvents tb_levantar As System.Windows.Forms.TextBox
    Friend WithEvents gb_tripleA As System.Windows.Forms.GroupBox
    Friend WithEvents rb_3a As System.Windows.Forms.RadioButton
    Friend WithEvents rb_2a As System.Windows.Forms.RadioButton
    Friend WithEvents rb_1a As System.Windows.Forms.RadioButton
    Friend WithEvents bt_causa_bajadefinitiva As System.Windows.Forms.Button
End Class
