Partial Class Nuevo_Alojamiento
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
        Me.tlp_nuevo_alojamiento = New System.Windows.Forms.TableLayoutPanel()
        Me.gb_multiple = New System.Windows.Forms.GroupBox()
        Me.gb_Solicitante = New System.Windows.Forms.GroupBox()
        Me.tlp_solicitante = New System.Windows.Forms.TableLayoutPanel()
        Me.cb_proceso_seleccion = New System.Windows.Forms.ComboBox()
        Me.tb_cod_solicitante = New System.Windows.Forms.TextBox()
        Me.lb_asunto = New System.Windows.Forms.Label()
        Me.lb_solicitante = New System.Windows.Forms.Label()
        Me.lb_f_solicitud = New System.Windows.Forms.Label()
        Me.dtp_f_solicitud = New System.Windows.Forms.DateTimePicker()
        Me.tb_solicitante = New System.Windows.Forms.TextBox()
        Me.cb_asunto = New System.Windows.Forms.ComboBox()
        Me.ck_proceso_seleccion = New System.Windows.Forms.CheckBox()
        Me.gb_gestionado_por = New System.Windows.Forms.GroupBox()
        Me.tlp_gestionado_por = New System.Windows.Forms.TableLayoutPanel()
        Me.lb_empleado_gestiona = New System.Windows.Forms.Label()
        Me.lb_fecha_gestion = New System.Windows.Forms.Label()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.tb_gestionado_por = New System.Windows.Forms.TextBox()
        Me.bt_limpiar_campos = New System.Windows.Forms.Button()
        Me.gb_datos_transporte = New System.Windows.Forms.GroupBox()
        Me.gb_regimen_alojamiento = New System.Windows.Forms.GroupBox()
        Me.gb_datos_reserva_hotel = New System.Windows.Forms.GroupBox()
        Me.gb_empleado = New System.Windows.Forms.GroupBox()
        Me.gb_hotel = New System.Windows.Forms.GroupBox()
        Me.gb_transporte = New System.Windows.Forms.GroupBox()
        Me.gb_observaciones = New System.Windows.Forms.GroupBox()
        Me.tlp_nuevo_alojamiento.SuspendLayout()
        Me.gb_Solicitante.SuspendLayout()
        Me.tlp_solicitante.SuspendLayout()
        Me.gb_gestionado_por.SuspendLayout()
        Me.tlp_gestionado_por.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlp_nuevo_alojamiento
        '
        Me.tlp_nuevo_alojamiento.ColumnCount = 12
        Me.tlp_nuevo_alojamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.tlp_nuevo_alojamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.tlp_nuevo_alojamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.tlp_nuevo_alojamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.tlp_nuevo_alojamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.tlp_nuevo_alojamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.tlp_nuevo_alojamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.tlp_nuevo_alojamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.tlp_nuevo_alojamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.tlp_nuevo_alojamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.tlp_nuevo_alojamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.tlp_nuevo_alojamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.tlp_nuevo_alojamiento.Controls.Add(Me.gb_multiple, 8, 4)
        Me.tlp_nuevo_alojamiento.Controls.Add(Me.gb_Solicitante, 7, 0)
        Me.tlp_nuevo_alojamiento.Controls.Add(Me.gb_gestionado_por, 10, 0)
        Me.tlp_nuevo_alojamiento.Controls.Add(Me.gb_datos_transporte, 4, 4)
        Me.tlp_nuevo_alojamiento.Controls.Add(Me.gb_regimen_alojamiento, 4, 1)
        Me.tlp_nuevo_alojamiento.Controls.Add(Me.gb_datos_reserva_hotel, 4, 0)
        Me.tlp_nuevo_alojamiento.Controls.Add(Me.gb_empleado, 0, 0)
        Me.tlp_nuevo_alojamiento.Controls.Add(Me.gb_hotel, 0, 2)
        Me.tlp_nuevo_alojamiento.Controls.Add(Me.gb_transporte, 0, 4)
        Me.tlp_nuevo_alojamiento.Controls.Add(Me.gb_observaciones, 8, 1)
        Me.tlp_nuevo_alojamiento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_nuevo_alojamiento.Location = New System.Drawing.Point(0, 0)
        Me.tlp_nuevo_alojamiento.Name = "tlp_nuevo_alojamiento"
        Me.tlp_nuevo_alojamiento.RowCount = 12
        Me.tlp_nuevo_alojamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_nuevo_alojamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_nuevo_alojamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_nuevo_alojamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_nuevo_alojamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_nuevo_alojamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_nuevo_alojamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_nuevo_alojamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_nuevo_alojamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_nuevo_alojamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_nuevo_alojamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_nuevo_alojamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_nuevo_alojamiento.Size = New System.Drawing.Size(1474, 655)
        Me.tlp_nuevo_alojamiento.TabIndex = 0
        '
        'gb_multiple
        '
        Me.tlp_nuevo_alojamiento.SetColumnSpan(Me.gb_multiple, 4)
        Me.gb_multiple.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_multiple.Location = New System.Drawing.Point(979, 219)
        Me.gb_multiple.Name = "gb_multiple"
        Me.tlp_nuevo_alojamiento.SetRowSpan(Me.gb_multiple, 2)
        Me.gb_multiple.Size = New System.Drawing.Size(492, 102)
        Me.gb_multiple.TabIndex = 9
        Me.gb_multiple.TabStop = False
        Me.gb_multiple.Text = "Multiple / Compartido"
        '
        'gb_Solicitante
        '
        Me.tlp_nuevo_alojamiento.SetColumnSpan(Me.gb_Solicitante, 3)
        Me.gb_Solicitante.Controls.Add(Me.tlp_solicitante)
        Me.gb_Solicitante.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_Solicitante.Location = New System.Drawing.Point(855, 1)
        Me.gb_Solicitante.Margin = New System.Windows.Forms.Padding(1)
        Me.gb_Solicitante.Name = "gb_Solicitante"
        Me.gb_Solicitante.Padding = New System.Windows.Forms.Padding(1)
        Me.gb_Solicitante.Size = New System.Drawing.Size(364, 52)
        Me.gb_Solicitante.TabIndex = 8
        Me.gb_Solicitante.TabStop = False
        Me.gb_Solicitante.Text = "Solicitante"
        '
        'tlp_solicitante
        '
        Me.tlp_solicitante.ColumnCount = 9
        Me.tlp_solicitante.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.tlp_solicitante.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.tlp_solicitante.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.tlp_solicitante.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.tlp_solicitante.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.tlp_solicitante.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.tlp_solicitante.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.tlp_solicitante.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.tlp_solicitante.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.tlp_solicitante.Controls.Add(Me.cb_proceso_seleccion, 6, 0)
        Me.tlp_solicitante.Controls.Add(Me.tb_cod_solicitante, 4, 1)
        Me.tlp_solicitante.Controls.Add(Me.lb_asunto, 5, 1)
        Me.tlp_solicitante.Controls.Add(Me.lb_solicitante, 0, 0)
        Me.tlp_solicitante.Controls.Add(Me.lb_f_solicitud, 1, 0)
        Me.tlp_solicitante.Controls.Add(Me.dtp_f_solicitud, 2, 0)
        Me.tlp_solicitante.Controls.Add(Me.tb_solicitante, 0, 1)
        Me.tlp_solicitante.Controls.Add(Me.cb_asunto, 6, 1)
        Me.tlp_solicitante.Controls.Add(Me.ck_proceso_seleccion, 4, 0)
        Me.tlp_solicitante.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_solicitante.Location = New System.Drawing.Point(1, 14)
        Me.tlp_solicitante.Margin = New System.Windows.Forms.Padding(1)
        Me.tlp_solicitante.Name = "tlp_solicitante"
        Me.tlp_solicitante.Padding = New System.Windows.Forms.Padding(1)
        Me.tlp_solicitante.RowCount = 2
        Me.tlp_solicitante.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_solicitante.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_solicitante.Size = New System.Drawing.Size(362, 37)
        Me.tlp_solicitante.TabIndex = 0
        '
        'cb_proceso_seleccion
        '
        Me.cb_proceso_seleccion.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_proceso_seleccion.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.tlp_solicitante.SetColumnSpan(Me.cb_proceso_seleccion, 3)
        Me.cb_proceso_seleccion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_proceso_seleccion.DropDownHeight = 250
        Me.cb_proceso_seleccion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_proceso_seleccion.DropDownWidth = 450
        Me.cb_proceso_seleccion.Enabled = False
        Me.cb_proceso_seleccion.FormattingEnabled = True
        Me.cb_proceso_seleccion.IntegralHeight = False
        Me.cb_proceso_seleccion.Location = New System.Drawing.Point(244, 4)
        Me.cb_proceso_seleccion.Name = "cb_proceso_seleccion"
        Me.cb_proceso_seleccion.Size = New System.Drawing.Size(114, 21)
        Me.cb_proceso_seleccion.TabIndex = 8
        '
        'tb_cod_solicitante
        '
        Me.tb_cod_solicitante.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_cod_solicitante.Enabled = False
        Me.tb_cod_solicitante.Location = New System.Drawing.Point(162, 19)
        Me.tb_cod_solicitante.Margin = New System.Windows.Forms.Padding(1)
        Me.tb_cod_solicitante.Name = "tb_cod_solicitante"
        Me.tb_cod_solicitante.Size = New System.Drawing.Size(38, 20)
        Me.tb_cod_solicitante.TabIndex = 6
        '
        'lb_asunto
        '
        Me.lb_asunto.AutoSize = True
        Me.lb_asunto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_asunto.Location = New System.Drawing.Point(202, 19)
        Me.lb_asunto.Margin = New System.Windows.Forms.Padding(1)
        Me.lb_asunto.Name = "lb_asunto"
        Me.lb_asunto.Size = New System.Drawing.Size(38, 16)
        Me.lb_asunto.TabIndex = 4
        Me.lb_asunto.Text = "Asunto"
        Me.lb_asunto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lb_solicitante
        '
        Me.lb_solicitante.AutoSize = True
        Me.lb_solicitante.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_solicitante.Location = New System.Drawing.Point(2, 2)
        Me.lb_solicitante.Margin = New System.Windows.Forms.Padding(1)
        Me.lb_solicitante.Name = "lb_solicitante"
        Me.lb_solicitante.Size = New System.Drawing.Size(38, 15)
        Me.lb_solicitante.TabIndex = 0
        Me.lb_solicitante.Text = "Nombre"
        Me.lb_solicitante.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lb_f_solicitud
        '
        Me.lb_f_solicitud.AutoSize = True
        Me.lb_f_solicitud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_f_solicitud.Location = New System.Drawing.Point(42, 2)
        Me.lb_f_solicitud.Margin = New System.Windows.Forms.Padding(1)
        Me.lb_f_solicitud.Name = "lb_f_solicitud"
        Me.lb_f_solicitud.Size = New System.Drawing.Size(38, 15)
        Me.lb_f_solicitud.TabIndex = 1
        Me.lb_f_solicitud.Text = "Fecha Solicitud"
        Me.lb_f_solicitud.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtp_f_solicitud
        '
        Me.tlp_solicitante.SetColumnSpan(Me.dtp_f_solicitud, 2)
        Me.dtp_f_solicitud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_f_solicitud.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_f_solicitud.Location = New System.Drawing.Point(81, 1)
        Me.dtp_f_solicitud.Margin = New System.Windows.Forms.Padding(0)
        Me.dtp_f_solicitud.Name = "dtp_f_solicitud"
        Me.dtp_f_solicitud.Size = New System.Drawing.Size(80, 20)
        Me.dtp_f_solicitud.TabIndex = 2
        '
        'tb_solicitante
        '
        Me.tlp_solicitante.SetColumnSpan(Me.tb_solicitante, 4)
        Me.tb_solicitante.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_solicitante.Enabled = False
        Me.tb_solicitante.Location = New System.Drawing.Point(2, 19)
        Me.tb_solicitante.Margin = New System.Windows.Forms.Padding(1)
        Me.tb_solicitante.Name = "tb_solicitante"
        Me.tb_solicitante.Size = New System.Drawing.Size(158, 20)
        Me.tb_solicitante.TabIndex = 3
        '
        'cb_asunto
        '
        Me.cb_asunto.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_asunto.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.tlp_solicitante.SetColumnSpan(Me.cb_asunto, 3)
        Me.cb_asunto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_asunto.FormattingEnabled = True
        Me.cb_asunto.Location = New System.Drawing.Point(244, 21)
        Me.cb_asunto.Name = "cb_asunto"
        Me.cb_asunto.Size = New System.Drawing.Size(114, 21)
        Me.cb_asunto.TabIndex = 5
        '
        'ck_proceso_seleccion
        '
        Me.ck_proceso_seleccion.AutoSize = True
        Me.tlp_solicitante.SetColumnSpan(Me.ck_proceso_seleccion, 2)
        Me.ck_proceso_seleccion.Location = New System.Drawing.Point(164, 4)
        Me.ck_proceso_seleccion.Name = "ck_proceso_seleccion"
        Me.ck_proceso_seleccion.Size = New System.Drawing.Size(74, 11)
        Me.ck_proceso_seleccion.TabIndex = 7
        Me.ck_proceso_seleccion.Text = "Pr. Selección"
        Me.ck_proceso_seleccion.UseVisualStyleBackColor = True
        '
        'gb_gestionado_por
        '
        Me.tlp_nuevo_alojamiento.SetColumnSpan(Me.gb_gestionado_por, 2)
        Me.gb_gestionado_por.Controls.Add(Me.tlp_gestionado_por)
        Me.gb_gestionado_por.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_gestionado_por.Location = New System.Drawing.Point(1221, 1)
        Me.gb_gestionado_por.Margin = New System.Windows.Forms.Padding(1)
        Me.gb_gestionado_por.Name = "gb_gestionado_por"
        Me.gb_gestionado_por.Padding = New System.Windows.Forms.Padding(1)
        Me.gb_gestionado_por.Size = New System.Drawing.Size(252, 52)
        Me.gb_gestionado_por.TabIndex = 7
        Me.gb_gestionado_por.TabStop = False
        Me.gb_gestionado_por.Text = "Gestionado Por"
        '
        'tlp_gestionado_por
        '
        Me.tlp_gestionado_por.ColumnCount = 5
        Me.tlp_gestionado_por.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_gestionado_por.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_gestionado_por.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.tlp_gestionado_por.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.tlp_gestionado_por.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 67.0!))
        Me.tlp_gestionado_por.Controls.Add(Me.lb_empleado_gestiona, 0, 0)
        Me.tlp_gestionado_por.Controls.Add(Me.lb_fecha_gestion, 0, 1)
        Me.tlp_gestionado_por.Controls.Add(Me.DateTimePicker1, 1, 1)
        Me.tlp_gestionado_por.Controls.Add(Me.tb_gestionado_por, 1, 0)
        Me.tlp_gestionado_por.Controls.Add(Me.bt_limpiar_campos, 4, 0)
        Me.tlp_gestionado_por.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_gestionado_por.Location = New System.Drawing.Point(1, 14)
        Me.tlp_gestionado_por.Margin = New System.Windows.Forms.Padding(1)
        Me.tlp_gestionado_por.Name = "tlp_gestionado_por"
        Me.tlp_gestionado_por.Padding = New System.Windows.Forms.Padding(1)
        Me.tlp_gestionado_por.RowCount = 2
        Me.tlp_gestionado_por.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_gestionado_por.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_gestionado_por.Size = New System.Drawing.Size(250, 37)
        Me.tlp_gestionado_por.TabIndex = 0
        '
        'lb_empleado_gestiona
        '
        Me.lb_empleado_gestiona.AutoSize = True
        Me.lb_empleado_gestiona.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_empleado_gestiona.Location = New System.Drawing.Point(2, 2)
        Me.lb_empleado_gestiona.Margin = New System.Windows.Forms.Padding(1)
        Me.lb_empleado_gestiona.Name = "lb_empleado_gestiona"
        Me.lb_empleado_gestiona.Size = New System.Drawing.Size(43, 15)
        Me.lb_empleado_gestiona.TabIndex = 0
        Me.lb_empleado_gestiona.Text = "Nombre"
        Me.lb_empleado_gestiona.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lb_fecha_gestion
        '
        Me.lb_fecha_gestion.AutoSize = True
        Me.lb_fecha_gestion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_fecha_gestion.Location = New System.Drawing.Point(2, 19)
        Me.lb_fecha_gestion.Margin = New System.Windows.Forms.Padding(1)
        Me.lb_fecha_gestion.Name = "lb_fecha_gestion"
        Me.lb_fecha_gestion.Size = New System.Drawing.Size(43, 16)
        Me.lb_fecha_gestion.TabIndex = 1
        Me.lb_fecha_gestion.Text = "Fecha Gestión"
        Me.lb_fecha_gestion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DateTimePicker1
        '
        Me.tlp_gestionado_por.SetColumnSpan(Me.DateTimePicker1, 2)
        Me.DateTimePicker1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DateTimePicker1.Enabled = False
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePicker1.Location = New System.Drawing.Point(46, 18)
        Me.DateTimePicker1.Margin = New System.Windows.Forms.Padding(0)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(72, 20)
        Me.DateTimePicker1.TabIndex = 2
        '
        'tb_gestionado_por
        '
        Me.tlp_gestionado_por.SetColumnSpan(Me.tb_gestionado_por, 3)
        Me.tb_gestionado_por.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_gestionado_por.Enabled = False
        Me.tb_gestionado_por.Location = New System.Drawing.Point(47, 2)
        Me.tb_gestionado_por.Margin = New System.Windows.Forms.Padding(1)
        Me.tb_gestionado_por.Name = "tb_gestionado_por"
        Me.tb_gestionado_por.Size = New System.Drawing.Size(133, 20)
        Me.tb_gestionado_por.TabIndex = 3
        '
        'bt_limpiar_campos
        '
        Me.bt_limpiar_campos.BackgroundImage = My.Resources.Resources.limpiar
        Me.bt_limpiar_campos.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_limpiar_campos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_limpiar_campos.Location = New System.Drawing.Point(184, 4)
        Me.bt_limpiar_campos.Name = "bt_limpiar_campos"
        Me.tlp_gestionado_por.SetRowSpan(Me.bt_limpiar_campos, 2)
        Me.bt_limpiar_campos.Size = New System.Drawing.Size(62, 29)
        Me.bt_limpiar_campos.TabIndex = 4
        Me.bt_limpiar_campos.Tag = "Limpia todos los campos del formulario"
        Me.bt_limpiar_campos.UseVisualStyleBackColor = True
        '
        'gb_datos_transporte
        '
        Me.tlp_nuevo_alojamiento.SetColumnSpan(Me.gb_datos_transporte, 4)
        Me.gb_datos_transporte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_datos_transporte.Location = New System.Drawing.Point(491, 219)
        Me.gb_datos_transporte.Name = "gb_datos_transporte"
        Me.tlp_nuevo_alojamiento.SetRowSpan(Me.gb_datos_transporte, 2)
        Me.gb_datos_transporte.Size = New System.Drawing.Size(482, 102)
        Me.gb_datos_transporte.TabIndex = 6
        Me.gb_datos_transporte.TabStop = False
        Me.gb_datos_transporte.Text = "Datos trasnsporte"
        '
        'gb_regimen_alojamiento
        '
        Me.tlp_nuevo_alojamiento.SetColumnSpan(Me.gb_regimen_alojamiento, 4)
        Me.gb_regimen_alojamiento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_regimen_alojamiento.Location = New System.Drawing.Point(491, 57)
        Me.gb_regimen_alojamiento.Name = "gb_regimen_alojamiento"
        Me.tlp_nuevo_alojamiento.SetRowSpan(Me.gb_regimen_alojamiento, 3)
        Me.gb_regimen_alojamiento.Size = New System.Drawing.Size(482, 156)
        Me.gb_regimen_alojamiento.TabIndex = 4
        Me.gb_regimen_alojamiento.TabStop = False
        Me.gb_regimen_alojamiento.Text = "Regimen Alojamiento"
        '
        'gb_datos_reserva_hotel
        '
        Me.tlp_nuevo_alojamiento.SetColumnSpan(Me.gb_datos_reserva_hotel, 3)
        Me.gb_datos_reserva_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_datos_reserva_hotel.Location = New System.Drawing.Point(491, 3)
        Me.gb_datos_reserva_hotel.Name = "gb_datos_reserva_hotel"
        Me.gb_datos_reserva_hotel.Size = New System.Drawing.Size(360, 48)
        Me.gb_datos_reserva_hotel.TabIndex = 3
        Me.gb_datos_reserva_hotel.TabStop = False
        Me.gb_datos_reserva_hotel.Text = "Empleado / Hotel"
        '
        'gb_empleado
        '
        Me.tlp_nuevo_alojamiento.SetColumnSpan(Me.gb_empleado, 4)
        Me.gb_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_empleado.Location = New System.Drawing.Point(3, 3)
        Me.gb_empleado.Name = "gb_empleado"
        Me.tlp_nuevo_alojamiento.SetRowSpan(Me.gb_empleado, 2)
        Me.gb_empleado.Size = New System.Drawing.Size(482, 102)
        Me.gb_empleado.TabIndex = 0
        Me.gb_empleado.TabStop = False
        Me.gb_empleado.Text = "Empleado"
        '
        'gb_hotel
        '
        Me.tlp_nuevo_alojamiento.SetColumnSpan(Me.gb_hotel, 4)
        Me.gb_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_hotel.Location = New System.Drawing.Point(3, 111)
        Me.gb_hotel.Name = "gb_hotel"
        Me.tlp_nuevo_alojamiento.SetRowSpan(Me.gb_hotel, 2)
        Me.gb_hotel.Size = New System.Drawing.Size(482, 102)
        Me.gb_hotel.TabIndex = 1
        Me.gb_hotel.TabStop = False
        Me.gb_hotel.Text = "Hoteles"
        '
        'gb_transporte
        '
        Me.tlp_nuevo_alojamiento.SetColumnSpan(Me.gb_transporte, 4)
        Me.gb_transporte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_transporte.Location = New System.Drawing.Point(3, 219)
        Me.gb_transporte.Name = "gb_transporte"
        Me.tlp_nuevo_alojamiento.SetRowSpan(Me.gb_transporte, 2)
        Me.gb_transporte.Size = New System.Drawing.Size(482, 102)
        Me.gb_transporte.TabIndex = 2
        Me.gb_transporte.TabStop = False
        Me.gb_transporte.Text = "Transporte / Compañia"
        '
        'gb_observaciones
        '
        Me.tlp_nuevo_alojamiento.SetColumnSpan(Me.gb_observaciones, 4)
        Me.gb_observaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_observaciones.Location = New System.Drawing.Point(979, 57)
        Me.gb_observaciones.Name = "gb_observaciones"
        Me.tlp_nuevo_alojamiento.SetRowSpan(Me.gb_observaciones, 3)
        Me.gb_observaciones.Size = New System.Drawing.Size(492, 156)
        Me.gb_observaciones.TabIndex = 5
        Me.gb_observaciones.TabStop = False
        Me.gb_observaciones.Text = "Observaciones"
        '
        'Nuevo_Alojamiento
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1474, 655)
        Me.Controls.Add(Me.tlp_nuevo_alojamiento)
        Me.Name = "Nuevo_Alojamiento"
        Me.Text = "Nuevo_Alojamiento"
        Me.tlp_nuevo_alojamiento.ResumeLayout(False)
        Me.gb_Solicitante.ResumeLayout(False)
        Me.tlp_solicitante.ResumeLayout(False)
        Me.tlp_solicitante.PerformLayout()
        Me.gb_gestionado_por.ResumeLayout(False)
        Me.tlp_gestionado_por.ResumeLayout(False)
        Me.tlp_gestionado_por.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tlp_nuevo_alojamiento As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents gb_empleado As System.Windows.Forms.GroupBox
End Class
