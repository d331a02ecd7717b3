Partial Class Alta
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.BackgroundWorker_empleados = New System.ComponentModel.BackgroundWorker()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.bt_solicitar_vb = New System.Windows.Forms.Button()
        Me.bt_urgente = New System.Windows.Forms.Button()
        Me.gb_buscar_empleado = New System.Windows.Forms.GroupBox()
        Me.tlp_buscar_empleado = New System.Windows.Forms.TableLayoutPanel()
        Me.tb_buscar_empleado = New System.Windows.Forms.TextBox()
        Me.lbx_buscar_empleado = New System.Windows.Forms.ListBox()
        Me.bt_seleccionar_empleado = New System.Windows.Forms.Button()
        Me.bt_empleado_sin_codigo = New System.Windows.Forms.Button()
        Me.gb_datos_personales = New System.Windows.Forms.GroupBox()
        Me.tlp_datos_personales = New System.Windows.Forms.TableLayoutPanel()
        Me.ck_extranjero = New System.Windows.Forms.CheckBox()
        Me.tb_letra_ext = New System.Windows.Forms.TextBox()
        Me.lb_letra_ext = New System.Windows.Forms.Label()
        Me.tb_naf = New System.Windows.Forms.TextBox()
        Me.tb_nombre_empleado = New System.Windows.Forms.TextBox()
        Me.tb_codigo_empleado = New System.Windows.Forms.TextBox()
        Me.tb_nif = New System.Windows.Forms.TextBox()
        Me.lb_naf = New System.Windows.Forms.Label()
        Me.lb_cod_empleado = New System.Windows.Forms.Label()
        Me.lb_nombre_empleado = New System.Windows.Forms.Label()
        Me.lb_nif = New System.Windows.Forms.Label()
        Me.lb_f_nacimiento = New System.Windows.Forms.Label()
        Me.dtp_f_nacimiento = New System.Windows.Forms.DateTimePicker()
        Me.ck_nuevo_NAF = New System.Windows.Forms.CheckBox()
        Me.dtp_f_subrogacion = New System.Windows.Forms.DateTimePicker()
        Me.lb_f_subrogacion = New System.Windows.Forms.Label()
        Me.ck_subrogado = New System.Windows.Forms.CheckBox()
        Me.gb_datos_alta = New System.Windows.Forms.GroupBox()
        Me.tlp_datos_alta_puestos = New System.Windows.Forms.TableLayoutPanel()
        Me.lb_puestos = New System.Windows.Forms.Label()
        Me.lbx_puestos = New System.Windows.Forms.ListBox()
        Me.tb_puestos = New System.Windows.Forms.TextBox()
        Me.tlp_datos_alta = New System.Windows.Forms.TableLayoutPanel()
        Me.ck_llamamiento = New System.Windows.Forms.CheckBox()
        Me.lb_vencimiento = New System.Windows.Forms.Label()
        Me.lb_meses = New System.Windows.Forms.Label()
        Me.dtp_f_alta = New System.Windows.Forms.DateTimePicker()
        Me.lb_f_alta = New System.Windows.Forms.Label()
        Me.gb_observaciones = New System.Windows.Forms.GroupBox()
        Me.tb_observaciones = New System.Windows.Forms.TextBox()
        Me.lb_tc = New System.Windows.Forms.Label()
        Me.tb_tc = New System.Windows.Forms.TextBox()
        Me.lb_porcentaje_jornada = New System.Windows.Forms.Label()
        Me.tb_porcentaje_jornada = New System.Windows.Forms.TextBox()
        Me.lb_asunto = New System.Windows.Forms.Label()
        Me.lb_gc = New System.Windows.Forms.Label()
        Me.tb_gc = New System.Windows.Forms.TextBox()
        Me.tb_duracion = New System.Windows.Forms.TextBox()
        Me.lb_condiciones = New System.Windows.Forms.Label()
        Me.tb_condiciones = New System.Windows.Forms.TextBox()
        Me.lb_dias = New System.Windows.Forms.Label()
        Me.nud_dias = New System.Windows.Forms.NumericUpDown()
        Me.nud_meses = New System.Windows.Forms.NumericUpDown()
        Me.dtp_fin_contrato = New System.Windows.Forms.DateTimePicker()
        Me.gb_solicitud_alta = New System.Windows.Forms.GroupBox()
        Me.tlp_solicitud_alta = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_actualizar_solicitud = New System.Windows.Forms.Button()
        Me.gb_cuenta_cotizacion = New System.Windows.Forms.GroupBox()
        Me.tlp_cuenta_cotizacion = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_eliminar_solicitud = New System.Windows.Forms.Button()
        Me.tb_id_centro_cotizacion = New System.Windows.Forms.TextBox()
        Me.tb_ccc = New System.Windows.Forms.TextBox()
        Me.tlp_buscar_delegacion = New System.Windows.Forms.TableLayoutPanel()
        Me.tb_centro_cotizacion = New System.Windows.Forms.TextBox()
        Me.lbx_centro_cotizacion = New System.Windows.Forms.ListBox()
        Me.bt_nueva_solicitud = New System.Windows.Forms.Button()
        Me.gb_gestor_central = New System.Windows.Forms.GroupBox()
        Me.tlp_gestion_central = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_solicitar_autorizacion = New System.Windows.Forms.Button()
        Me.bt_solicitud_tramitada = New System.Windows.Forms.Button()
        Me.tb_codigo_autorizacion = New System.Windows.Forms.TextBox()
        Me.bt_codigo_autorizacion = New System.Windows.Forms.Button()
        Me.ck_tramitar_gestor_central = New System.Windows.Forms.CheckBox()
        Me.gb_adminstrativa = New System.Windows.Forms.GroupBox()
        Me.tlp_gestion_administrativa = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_ver_codigo = New System.Windows.Forms.Button()
        Me.ck_solicitar_sin_autorizacion = New System.Windows.Forms.CheckBox()
        Me.tb_codigo_vb = New System.Windows.Forms.TextBox()
        Me.bt_codigo_vb = New System.Windows.Forms.Button()
        Me.gb_datos_solicitud = New System.Windows.Forms.GroupBox()
        Me.tlp_datos_solicitud = New System.Windows.Forms.TableLayoutPanel()
        Me.tb_estado = New System.Windows.Forms.TextBox()
        Me.dtp_solicitud = New System.Windows.Forms.DateTimePicker()
        Me.tb_codigo = New System.Windows.Forms.TextBox()
        Me.tb_delegacion = New System.Windows.Forms.TextBox()
        Me.tb_empleado = New System.Windows.Forms.TextBox()
        Me.dtg_solicitudes = New System.Windows.Forms.DataGridView()
        Me.dtg_empleados = New System.Windows.Forms.DataGridView()
        Me.bt_añadir_empleado = New System.Windows.Forms.Button()
        Me.bt_eliminar_empleado = New System.Windows.Forms.Button()
        Me.bt_actualizar_empleado = New System.Windows.Forms.Button()
        Me.tlp_altas = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_anular_alta = New System.Windows.Forms.Button()
        Me.gb_otros_destinatarios = New System.Windows.Forms.GroupBox()
        Me.tlp_concopia = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_anadir_concopia = New System.Windows.Forms.Button()
        Me.lb_concopia = New System.Windows.Forms.Label()
        Me.tb_concopia = New System.Windows.Forms.TextBox()
        Me.gb_subrogacion = New System.Windows.Forms.GroupBox()
        Me.tlp_subrogacion = New System.Windows.Forms.TableLayoutPanel()
        Me.gb_tipos_subrogacion = New System.Windows.Forms.GroupBox()
        Me.tmr_actualizar_altas = New System.Windows.Forms.Timer(Me.components)
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorker2 = New System.ComponentModel.BackgroundWorker()
        Me.gb_log = New System.Windows.Forms.GroupBox()
        Me.flp_log = New System.Windows.Forms.FlowLayoutPanel()
        Me.gb_buscar_empleado.SuspendLayout()
        Me.tlp_buscar_empleado.SuspendLayout()
        Me.gb_datos_personales.SuspendLayout()
        Me.tlp_datos_personales.SuspendLayout()
        Me.gb_datos_alta.SuspendLayout()
        Me.tlp_datos_alta_puestos.SuspendLayout()
        Me.tlp_datos_alta.SuspendLayout()
        Me.gb_observaciones.SuspendLayout()
        CType(Me.nud_dias, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_meses, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb_solicitud_alta.SuspendLayout()
        Me.tlp_solicitud_alta.SuspendLayout()
        Me.gb_cuenta_cotizacion.SuspendLayout()
        Me.tlp_cuenta_cotizacion.SuspendLayout()
        Me.tlp_buscar_delegacion.SuspendLayout()
        Me.gb_gestor_central.SuspendLayout()
        Me.tlp_gestion_central.SuspendLayout()
        Me.gb_adminstrativa.SuspendLayout()
        Me.tlp_gestion_administrativa.SuspendLayout()
        Me.gb_datos_solicitud.SuspendLayout()
        Me.tlp_datos_solicitud.SuspendLayout()
        CType(Me.dtg_solicitudes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtg_empleados, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlp_altas.SuspendLayout()
        Me.gb_otros_destinatarios.SuspendLayout()
        Me.tlp_concopia.SuspendLayout()
        Me.gb_subrogacion.SuspendLayout()
        Me.tlp_subrogacion.SuspendLayout()
        Me.gb_log.SuspendLayout()
        Me.SuspendLayout()
        '
        'bt_solicitar_vb
        '
        Me.bt_solicitar_vb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_solicitar_vb.Enabled = False
        Me.bt_solicitar_vb.Location = New System.Drawing.Point(3, 3)
        Me.bt_solicitar_vb.Name = "bt_solicitar_vb"
        Me.bt_solicitar_vb.Size = New System.Drawing.Size(96, 21)
        Me.bt_solicitar_vb.TabIndex = 21
        Me.bt_solicitar_vb.Text = "Solicitar VºBº"
        Me.ToolTip1.SetToolTip(Me.bt_solicitar_vb, "Solicitar VºBº")
        Me.bt_solicitar_vb.UseVisualStyleBackColor = True
        '
        'bt_urgente
        '
        Me.bt_urgente.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_urgente.Enabled = False
        Me.bt_urgente.Location = New System.Drawing.Point(105, 27)
        Me.bt_urgente.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.bt_urgente.Name = "bt_urgente"
        Me.bt_urgente.Size = New System.Drawing.Size(96, 23)
        Me.bt_urgente.TabIndex = 34
        Me.bt_urgente.Tag = "0"
        Me.bt_urgente.Text = "Urgente"
        Me.ToolTip1.SetToolTip(Me.bt_urgente, "Solicitar VºBº")
        Me.bt_urgente.UseVisualStyleBackColor = True
        '
        'gb_buscar_empleado
        '
        Me.tlp_altas.SetColumnSpan(Me.gb_buscar_empleado, 2)
        Me.gb_buscar_empleado.Controls.Add(Me.tlp_buscar_empleado)
        Me.gb_buscar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_buscar_empleado.Location = New System.Drawing.Point(345, 3)
        Me.gb_buscar_empleado.Name = "gb_buscar_empleado"
        Me.gb_buscar_empleado.Size = New System.Drawing.Size(226, 134)
        Me.gb_buscar_empleado.TabIndex = 0
        Me.gb_buscar_empleado.TabStop = False
        Me.gb_buscar_empleado.Text = "Buscar Empleado"
        '
        'tlp_buscar_empleado
        '
        Me.tlp_buscar_empleado.ColumnCount = 2
        Me.tlp_buscar_empleado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_buscar_empleado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tlp_buscar_empleado.Controls.Add(Me.tb_buscar_empleado, 0, 0)
        Me.tlp_buscar_empleado.Controls.Add(Me.lbx_buscar_empleado, 0, 1)
        Me.tlp_buscar_empleado.Controls.Add(Me.bt_seleccionar_empleado, 1, 0)
        Me.tlp_buscar_empleado.Controls.Add(Me.bt_empleado_sin_codigo, 1, 1)
        Me.tlp_buscar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_buscar_empleado.Location = New System.Drawing.Point(3, 16)
        Me.tlp_buscar_empleado.Name = "tlp_buscar_empleado"
        Me.tlp_buscar_empleado.RowCount = 3
        Me.tlp_buscar_empleado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlp_buscar_empleado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlp_buscar_empleado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_buscar_empleado.Size = New System.Drawing.Size(220, 115)
        Me.tlp_buscar_empleado.TabIndex = 0
        '
        'tb_buscar_empleado
        '
        Me.tb_buscar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_buscar_empleado.Location = New System.Drawing.Point(3, 3)
        Me.tb_buscar_empleado.Name = "tb_buscar_empleado"
        Me.tb_buscar_empleado.Size = New System.Drawing.Size(174, 20)
        Me.tb_buscar_empleado.TabIndex = 0
        '
        'lbx_buscar_empleado
        '
        Me.lbx_buscar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbx_buscar_empleado.FormattingEnabled = True
        Me.lbx_buscar_empleado.Location = New System.Drawing.Point(3, 33)
        Me.lbx_buscar_empleado.Name = "lbx_buscar_empleado"
        Me.tlp_buscar_empleado.SetRowSpan(Me.lbx_buscar_empleado, 2)
        Me.lbx_buscar_empleado.Size = New System.Drawing.Size(174, 79)
        Me.lbx_buscar_empleado.TabIndex = 1
        Me.lbx_buscar_empleado.Visible = False
        '
        'bt_seleccionar_empleado
        '
        Me.bt_seleccionar_empleado.BackgroundImage = My.Resources.Resources.play
        Me.bt_seleccionar_empleado.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_seleccionar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_seleccionar_empleado.Location = New System.Drawing.Point(180, 0)
        Me.bt_seleccionar_empleado.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_seleccionar_empleado.Name = "bt_seleccionar_empleado"
        Me.bt_seleccionar_empleado.Size = New System.Drawing.Size(40, 30)
        Me.bt_seleccionar_empleado.TabIndex = 2
        Me.bt_seleccionar_empleado.UseVisualStyleBackColor = True
        '
        'bt_empleado_sin_codigo
        '
        Me.bt_empleado_sin_codigo.BackgroundImage = My.Resources.Resources.limpiar
        Me.bt_empleado_sin_codigo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_empleado_sin_codigo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_empleado_sin_codigo.Location = New System.Drawing.Point(180, 30)
        Me.bt_empleado_sin_codigo.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_empleado_sin_codigo.Name = "bt_empleado_sin_codigo"
        Me.bt_empleado_sin_codigo.Size = New System.Drawing.Size(40, 30)
        Me.bt_empleado_sin_codigo.TabIndex = 3
        Me.bt_empleado_sin_codigo.UseVisualStyleBackColor = True
        '
        'gb_datos_personales
        '
        Me.tlp_altas.SetColumnSpan(Me.gb_datos_personales, 2)
        Me.gb_datos_personales.Controls.Add(Me.tlp_datos_personales)
        Me.gb_datos_personales.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_datos_personales.Location = New System.Drawing.Point(577, 3)
        Me.gb_datos_personales.Name = "gb_datos_personales"
        Me.gb_datos_personales.Size = New System.Drawing.Size(226, 134)
        Me.gb_datos_personales.TabIndex = 13
        Me.gb_datos_personales.TabStop = False
        Me.gb_datos_personales.Text = "Datos Empleados"
        '
        'tlp_datos_personales
        '
        Me.tlp_datos_personales.ColumnCount = 3
        Me.tlp_datos_personales.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.tlp_datos_personales.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.tlp_datos_personales.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.tlp_datos_personales.Controls.Add(Me.ck_extranjero, 0, 2)
        Me.tlp_datos_personales.Controls.Add(Me.tb_letra_ext, 2, 2)
        Me.tlp_datos_personales.Controls.Add(Me.lb_letra_ext, 1, 2)
        Me.tlp_datos_personales.Controls.Add(Me.tb_naf, 1, 4)
        Me.tlp_datos_personales.Controls.Add(Me.tb_nombre_empleado, 1, 1)
        Me.tlp_datos_personales.Controls.Add(Me.tb_codigo_empleado, 0, 1)
        Me.tlp_datos_personales.Controls.Add(Me.tb_nif, 0, 4)
        Me.tlp_datos_personales.Controls.Add(Me.lb_naf, 1, 3)
        Me.tlp_datos_personales.Controls.Add(Me.lb_cod_empleado, 0, 0)
        Me.tlp_datos_personales.Controls.Add(Me.lb_nombre_empleado, 1, 0)
        Me.tlp_datos_personales.Controls.Add(Me.lb_nif, 0, 3)
        Me.tlp_datos_personales.Controls.Add(Me.lb_f_nacimiento, 2, 3)
        Me.tlp_datos_personales.Controls.Add(Me.dtp_f_nacimiento, 2, 4)
        Me.tlp_datos_personales.Controls.Add(Me.ck_nuevo_NAF, 2, 0)
        Me.tlp_datos_personales.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_datos_personales.Location = New System.Drawing.Point(3, 16)
        Me.tlp_datos_personales.Name = "tlp_datos_personales"
        Me.tlp_datos_personales.RowCount = 5
        Me.tlp_datos_personales.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_datos_personales.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_datos_personales.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_datos_personales.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_datos_personales.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_datos_personales.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datos_personales.Size = New System.Drawing.Size(220, 115)
        Me.tlp_datos_personales.TabIndex = 0
        '
        'ck_extranjero
        '
        Me.ck_extranjero.AutoSize = True
        Me.ck_extranjero.Enabled = False
        Me.ck_extranjero.Location = New System.Drawing.Point(3, 49)
        Me.ck_extranjero.Name = "ck_extranjero"
        Me.ck_extranjero.Size = New System.Drawing.Size(60, 17)
        Me.ck_extranjero.TabIndex = 11
        Me.ck_extranjero.Text = "Extranjero"
        Me.ck_extranjero.UseVisualStyleBackColor = True
        '
        'tb_letra_ext
        '
        Me.tb_letra_ext.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_letra_ext.Enabled = False
        Me.tb_letra_ext.Location = New System.Drawing.Point(146, 49)
        Me.tb_letra_ext.MaxLength = 1
        Me.tb_letra_ext.Name = "tb_letra_ext"
        Me.tb_letra_ext.Size = New System.Drawing.Size(71, 20)
        Me.tb_letra_ext.TabIndex = 0
        '
        'lb_letra_ext
        '
        Me.lb_letra_ext.AutoSize = True
        Me.lb_letra_ext.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_letra_ext.Location = New System.Drawing.Point(69, 46)
        Me.lb_letra_ext.Name = "lb_letra_ext"
        Me.lb_letra_ext.Size = New System.Drawing.Size(71, 23)
        Me.lb_letra_ext.TabIndex = 9
        Me.lb_letra_ext.Text = "Letra Ext.:"
        Me.lb_letra_ext.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tb_naf
        '
        Me.tb_naf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_naf.Enabled = False
        Me.tb_naf.Location = New System.Drawing.Point(69, 95)
        Me.tb_naf.MaxLength = 12
        Me.tb_naf.Name = "tb_naf"
        Me.tb_naf.Size = New System.Drawing.Size(71, 20)
        Me.tb_naf.TabIndex = 2
        '
        'tb_nombre_empleado
        '
        Me.tlp_datos_personales.SetColumnSpan(Me.tb_nombre_empleado, 2)
        Me.tb_nombre_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_nombre_empleado.Enabled = False
        Me.tb_nombre_empleado.Location = New System.Drawing.Point(69, 26)
        Me.tb_nombre_empleado.Name = "tb_nombre_empleado"
        Me.tb_nombre_empleado.Size = New System.Drawing.Size(148, 20)
        Me.tb_nombre_empleado.TabIndex = 3
        '
        'tb_codigo_empleado
        '
        Me.tb_codigo_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_codigo_empleado.Enabled = False
        Me.tb_codigo_empleado.Location = New System.Drawing.Point(3, 26)
        Me.tb_codigo_empleado.Name = "tb_codigo_empleado"
        Me.tb_codigo_empleado.Size = New System.Drawing.Size(60, 20)
        Me.tb_codigo_empleado.TabIndex = 1
        '
        'tb_nif
        '
        Me.tb_nif.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_nif.Enabled = False
        Me.tb_nif.Location = New System.Drawing.Point(3, 95)
        Me.tb_nif.MaxLength = 10
        Me.tb_nif.Name = "tb_nif"
        Me.tb_nif.Size = New System.Drawing.Size(60, 20)
        Me.tb_nif.TabIndex = 1
        '
        'lb_naf
        '
        Me.lb_naf.AutoSize = True
        Me.lb_naf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_naf.Location = New System.Drawing.Point(69, 69)
        Me.lb_naf.Name = "lb_naf"
        Me.lb_naf.Size = New System.Drawing.Size(71, 23)
        Me.lb_naf.TabIndex = 7
        Me.lb_naf.Text = "N.A.F.  (S.S.)"
        Me.lb_naf.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lb_cod_empleado
        '
        Me.lb_cod_empleado.AutoSize = True
        Me.lb_cod_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_cod_empleado.Location = New System.Drawing.Point(3, 0)
        Me.lb_cod_empleado.Name = "lb_cod_empleado"
        Me.lb_cod_empleado.Size = New System.Drawing.Size(60, 23)
        Me.lb_cod_empleado.TabIndex = 1
        Me.lb_cod_empleado.Text = "Código Empleado"
        Me.lb_cod_empleado.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lb_nombre_empleado
        '
        Me.lb_nombre_empleado.AutoSize = True
        Me.lb_nombre_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_nombre_empleado.Location = New System.Drawing.Point(69, 0)
        Me.lb_nombre_empleado.Name = "lb_nombre_empleado"
        Me.lb_nombre_empleado.Size = New System.Drawing.Size(71, 23)
        Me.lb_nombre_empleado.TabIndex = 2
        Me.lb_nombre_empleado.Text = "Nombre Empleado"
        Me.lb_nombre_empleado.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lb_nif
        '
        Me.lb_nif.AutoSize = True
        Me.lb_nif.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_nif.Location = New System.Drawing.Point(3, 69)
        Me.lb_nif.Name = "lb_nif"
        Me.lb_nif.Size = New System.Drawing.Size(60, 23)
        Me.lb_nif.TabIndex = 4
        Me.lb_nif.Text = "NIF / NIE"
        Me.lb_nif.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lb_f_nacimiento
        '
        Me.lb_f_nacimiento.AutoSize = True
        Me.lb_f_nacimiento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_f_nacimiento.Location = New System.Drawing.Point(146, 69)
        Me.lb_f_nacimiento.Name = "lb_f_nacimiento"
        Me.lb_f_nacimiento.Size = New System.Drawing.Size(71, 23)
        Me.lb_f_nacimiento.TabIndex = 3
        Me.lb_f_nacimiento.Text = "Fecha Nacimiento"
        Me.lb_f_nacimiento.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'dtp_f_nacimiento
        '
        Me.dtp_f_nacimiento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_f_nacimiento.Enabled = False
        Me.dtp_f_nacimiento.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_f_nacimiento.Location = New System.Drawing.Point(146, 95)
        Me.dtp_f_nacimiento.Name = "dtp_f_nacimiento"
        Me.dtp_f_nacimiento.Size = New System.Drawing.Size(71, 20)
        Me.dtp_f_nacimiento.TabIndex = 4
        '
        'ck_nuevo_NAF
        '
        Me.ck_nuevo_NAF.AutoSize = True
        Me.ck_nuevo_NAF.Location = New System.Drawing.Point(146, 3)
        Me.ck_nuevo_NAF.Name = "ck_nuevo_NAF"
        Me.ck_nuevo_NAF.Size = New System.Drawing.Size(71, 17)
        Me.ck_nuevo_NAF.TabIndex = 8
        Me.ck_nuevo_NAF.Text = "Nuevo N.A.F. (S.S.)"
        Me.ck_nuevo_NAF.UseVisualStyleBackColor = True
        '
        'dtp_f_subrogacion
        '
        Me.tlp_subrogacion.SetColumnSpan(Me.dtp_f_subrogacion, 3)
        Me.dtp_f_subrogacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_f_subrogacion.Enabled = False
        Me.dtp_f_subrogacion.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_f_subrogacion.Location = New System.Drawing.Point(30, 26)
        Me.dtp_f_subrogacion.Name = "dtp_f_subrogacion"
        Me.dtp_f_subrogacion.Size = New System.Drawing.Size(78, 20)
        Me.dtp_f_subrogacion.TabIndex = 11
        '
        'lb_f_subrogacion
        '
        Me.lb_f_subrogacion.AutoSize = True
        Me.tlp_subrogacion.SetColumnSpan(Me.lb_f_subrogacion, 2)
        Me.lb_f_subrogacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_f_subrogacion.Enabled = False
        Me.lb_f_subrogacion.Location = New System.Drawing.Point(57, 0)
        Me.lb_f_subrogacion.Name = "lb_f_subrogacion"
        Me.lb_f_subrogacion.Size = New System.Drawing.Size(51, 23)
        Me.lb_f_subrogacion.TabIndex = 10
        Me.lb_f_subrogacion.Text = "Antiguedad"
        Me.lb_f_subrogacion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ck_subrogado
        '
        Me.ck_subrogado.AutoSize = True
        Me.tlp_subrogacion.SetColumnSpan(Me.ck_subrogado, 2)
        Me.ck_subrogado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ck_subrogado.Location = New System.Drawing.Point(3, 3)
        Me.ck_subrogado.Name = "ck_subrogado"
        Me.ck_subrogado.Size = New System.Drawing.Size(48, 17)
        Me.ck_subrogado.TabIndex = 9
        Me.ck_subrogado.Text = "Subrogado"
        Me.ck_subrogado.UseVisualStyleBackColor = True
        '
        'gb_datos_alta
        '
        Me.tlp_altas.SetColumnSpan(Me.gb_datos_alta, 4)
        Me.gb_datos_alta.Controls.Add(Me.tlp_datos_alta_puestos)
        Me.gb_datos_alta.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_datos_alta.Location = New System.Drawing.Point(932, 3)
        Me.gb_datos_alta.Name = "gb_datos_alta"
        Me.tlp_altas.SetRowSpan(Me.gb_datos_alta, 2)
        Me.gb_datos_alta.Size = New System.Drawing.Size(435, 214)
        Me.gb_datos_alta.TabIndex = 14
        Me.gb_datos_alta.TabStop = False
        Me.gb_datos_alta.Text = "Datos Alta"
        '
        'tlp_datos_alta_puestos
        '
        Me.tlp_datos_alta_puestos.ColumnCount = 2
        Me.tlp_datos_alta_puestos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45.0!))
        Me.tlp_datos_alta_puestos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 55.0!))
        Me.tlp_datos_alta_puestos.Controls.Add(Me.lb_puestos, 0, 0)
        Me.tlp_datos_alta_puestos.Controls.Add(Me.lbx_puestos, 0, 2)
        Me.tlp_datos_alta_puestos.Controls.Add(Me.tb_puestos, 0, 1)
        Me.tlp_datos_alta_puestos.Controls.Add(Me.tlp_datos_alta, 1, 0)
        Me.tlp_datos_alta_puestos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_datos_alta_puestos.Location = New System.Drawing.Point(3, 16)
        Me.tlp_datos_alta_puestos.Margin = New System.Windows.Forms.Padding(1)
        Me.tlp_datos_alta_puestos.Name = "tlp_datos_alta_puestos"
        Me.tlp_datos_alta_puestos.RowCount = 4
        Me.tlp_datos_alta_puestos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlp_datos_alta_puestos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlp_datos_alta_puestos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_datos_alta_puestos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_datos_alta_puestos.Size = New System.Drawing.Size(429, 195)
        Me.tlp_datos_alta_puestos.TabIndex = 0
        '
        'lb_puestos
        '
        Me.lb_puestos.AutoSize = True
        Me.lb_puestos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_puestos.Location = New System.Drawing.Point(3, 0)
        Me.lb_puestos.Name = "lb_puestos"
        Me.lb_puestos.Size = New System.Drawing.Size(187, 25)
        Me.lb_puestos.TabIndex = 32
        Me.lb_puestos.Text = "Seleccionar Puesto"
        Me.lb_puestos.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lbx_puestos
        '
        Me.lbx_puestos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbx_puestos.FormattingEnabled = True
        Me.lbx_puestos.Location = New System.Drawing.Point(3, 53)
        Me.lbx_puestos.Name = "lbx_puestos"
        Me.tlp_datos_alta_puestos.SetRowSpan(Me.lbx_puestos, 2)
        Me.lbx_puestos.Size = New System.Drawing.Size(187, 139)
        Me.lbx_puestos.TabIndex = 31
        Me.lbx_puestos.Visible = False
        '
        'tb_puestos
        '
        Me.tb_puestos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_puestos.Location = New System.Drawing.Point(3, 28)
        Me.tb_puestos.Name = "tb_puestos"
        Me.tb_puestos.Size = New System.Drawing.Size(187, 20)
        Me.tb_puestos.TabIndex = 0
        '
        'tlp_datos_alta
        '
        Me.tlp_datos_alta.ColumnCount = 7
        Me.tlp_datos_alta.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.tlp_datos_alta.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.tlp_datos_alta.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.tlp_datos_alta.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.tlp_datos_alta.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.tlp_datos_alta.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.tlp_datos_alta.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.tlp_datos_alta.Controls.Add(Me.ck_llamamiento, 3, 2)
        Me.tlp_datos_alta.Controls.Add(Me.lb_vencimiento, 5, 0)
        Me.tlp_datos_alta.Controls.Add(Me.lb_meses, 3, 0)
        Me.tlp_datos_alta.Controls.Add(Me.dtp_f_alta, 0, 1)
        Me.tlp_datos_alta.Controls.Add(Me.lb_f_alta, 0, 0)
        Me.tlp_datos_alta.Controls.Add(Me.gb_observaciones, 0, 5)
        Me.tlp_datos_alta.Controls.Add(Me.lb_tc, 0, 3)
        Me.tlp_datos_alta.Controls.Add(Me.tb_tc, 0, 4)
        Me.tlp_datos_alta.Controls.Add(Me.lb_porcentaje_jornada, 1, 3)
        Me.tlp_datos_alta.Controls.Add(Me.tb_porcentaje_jornada, 1, 4)
        Me.tlp_datos_alta.Controls.Add(Me.lb_asunto, 2, 3)
        Me.tlp_datos_alta.Controls.Add(Me.lb_gc, 2, 0)
        Me.tlp_datos_alta.Controls.Add(Me.tb_gc, 2, 1)
        Me.tlp_datos_alta.Controls.Add(Me.tb_duracion, 2, 4)
        Me.tlp_datos_alta.Controls.Add(Me.lb_condiciones, 5, 3)
        Me.tlp_datos_alta.Controls.Add(Me.tb_condiciones, 5, 4)
        Me.tlp_datos_alta.Controls.Add(Me.lb_dias, 4, 0)
        Me.tlp_datos_alta.Controls.Add(Me.nud_dias, 4, 1)
        Me.tlp_datos_alta.Controls.Add(Me.nud_meses, 3, 1)
        Me.tlp_datos_alta.Controls.Add(Me.dtp_fin_contrato, 5, 1)
        Me.tlp_datos_alta.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_datos_alta.Location = New System.Drawing.Point(193, 0)
        Me.tlp_datos_alta.Margin = New System.Windows.Forms.Padding(0)
        Me.tlp_datos_alta.Name = "tlp_datos_alta"
        Me.tlp_datos_alta.RowCount = 6
        Me.tlp_datos_alta_puestos.SetRowSpan(Me.tlp_datos_alta, 4)
        Me.tlp_datos_alta.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datos_alta.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datos_alta.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlp_datos_alta.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datos_alta.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datos_alta.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_datos_alta.Size = New System.Drawing.Size(236, 195)
        Me.tlp_datos_alta.TabIndex = 0
        '
        'ck_llamamiento
        '
        Me.ck_llamamiento.AutoSize = True
        Me.tlp_datos_alta.SetColumnSpan(Me.ck_llamamiento, 3)
        Me.ck_llamamiento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ck_llamamiento.Location = New System.Drawing.Point(102, 43)
        Me.ck_llamamiento.Name = "ck_llamamiento"
        Me.ck_llamamiento.Size = New System.Drawing.Size(93, 19)
        Me.ck_llamamiento.TabIndex = 4
        Me.ck_llamamiento.Text = "Llamamiento"
        Me.ck_llamamiento.UseVisualStyleBackColor = True
        '
        'lb_vencimiento
        '
        Me.lb_vencimiento.AutoSize = True
        Me.tlp_datos_alta.SetColumnSpan(Me.lb_vencimiento, 2)
        Me.lb_vencimiento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_vencimiento.Location = New System.Drawing.Point(168, 0)
        Me.lb_vencimiento.Name = "lb_vencimiento"
        Me.lb_vencimiento.Size = New System.Drawing.Size(65, 20)
        Me.lb_vencimiento.TabIndex = 28
        Me.lb_vencimiento.Text = "Último día"
        Me.lb_vencimiento.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lb_meses
        '
        Me.lb_meses.AutoSize = True
        Me.lb_meses.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_meses.Location = New System.Drawing.Point(102, 0)
        Me.lb_meses.Name = "lb_meses"
        Me.lb_meses.Size = New System.Drawing.Size(27, 20)
        Me.lb_meses.TabIndex = 27
        Me.lb_meses.Text = "Meses"
        Me.lb_meses.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'dtp_f_alta
        '
        Me.tlp_datos_alta.SetColumnSpan(Me.dtp_f_alta, 2)
        Me.dtp_f_alta.CustomFormat = ""
        Me.dtp_f_alta.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_f_alta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_f_alta.Location = New System.Drawing.Point(3, 23)
        Me.dtp_f_alta.Name = "dtp_f_alta"
        Me.dtp_f_alta.Size = New System.Drawing.Size(60, 20)
        Me.dtp_f_alta.TabIndex = 1
        '
        'lb_f_alta
        '
        Me.lb_f_alta.AutoSize = True
        Me.tlp_datos_alta.SetColumnSpan(Me.lb_f_alta, 2)
        Me.lb_f_alta.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_f_alta.Location = New System.Drawing.Point(3, 0)
        Me.lb_f_alta.Name = "lb_f_alta"
        Me.lb_f_alta.Size = New System.Drawing.Size(60, 20)
        Me.lb_f_alta.TabIndex = 7
        Me.lb_f_alta.Text = "F. Real Alta"
        Me.lb_f_alta.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'gb_observaciones
        '
        Me.tlp_datos_alta.SetColumnSpan(Me.gb_observaciones, 7)
        Me.gb_observaciones.Controls.Add(Me.tb_observaciones)
        Me.gb_observaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_observaciones.Location = New System.Drawing.Point(3, 108)
        Me.gb_observaciones.Name = "gb_observaciones"
        Me.gb_observaciones.Size = New System.Drawing.Size(230, 84)
        Me.gb_observaciones.TabIndex = 23
        Me.gb_observaciones.TabStop = False
        Me.gb_observaciones.Text = "Observaciones"
        '
        'tb_observaciones
        '
        Me.tb_observaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_observaciones.Location = New System.Drawing.Point(3, 16)
        Me.tb_observaciones.Multiline = True
        Me.tb_observaciones.Name = "tb_observaciones"
        Me.tb_observaciones.Size = New System.Drawing.Size(224, 65)
        Me.tb_observaciones.TabIndex = 9
        '
        'lb_tc
        '
        Me.lb_tc.AutoSize = True
        Me.lb_tc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_tc.Location = New System.Drawing.Point(3, 65)
        Me.lb_tc.Name = "lb_tc"
        Me.lb_tc.Size = New System.Drawing.Size(27, 20)
        Me.lb_tc.TabIndex = 10
        Me.lb_tc.Text = "TC"
        Me.lb_tc.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'tb_tc
        '
        Me.tb_tc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_tc.Location = New System.Drawing.Point(3, 88)
        Me.tb_tc.Name = "tb_tc"
        Me.tb_tc.Size = New System.Drawing.Size(27, 20)
        Me.tb_tc.TabIndex = 5
        '
        'lb_porcentaje_jornada
        '
        Me.lb_porcentaje_jornada.AutoSize = True
        Me.lb_porcentaje_jornada.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_porcentaje_jornada.Location = New System.Drawing.Point(36, 65)
        Me.lb_porcentaje_jornada.Name = "lb_porcentaje_jornada"
        Me.lb_porcentaje_jornada.Size = New System.Drawing.Size(27, 20)
        Me.lb_porcentaje_jornada.TabIndex = 24
        Me.lb_porcentaje_jornada.Text = "%"
        Me.lb_porcentaje_jornada.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'tb_porcentaje_jornada
        '
        Me.tb_porcentaje_jornada.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_porcentaje_jornada.Enabled = False
        Me.tb_porcentaje_jornada.Location = New System.Drawing.Point(36, 88)
        Me.tb_porcentaje_jornada.Name = "tb_porcentaje_jornada"
        Me.tb_porcentaje_jornada.Size = New System.Drawing.Size(27, 20)
        Me.tb_porcentaje_jornada.TabIndex = 6
        '
        'lb_asunto
        '
        Me.lb_asunto.AutoSize = True
        Me.tlp_datos_alta.SetColumnSpan(Me.lb_asunto, 3)
        Me.lb_asunto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_asunto.Location = New System.Drawing.Point(69, 65)
        Me.lb_asunto.Name = "lb_asunto"
        Me.lb_asunto.Size = New System.Drawing.Size(93, 20)
        Me.lb_asunto.TabIndex = 11
        Me.lb_asunto.Text = "DURACION (402-420)"
        Me.lb_asunto.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lb_gc
        '
        Me.lb_gc.AutoSize = True
        Me.lb_gc.Location = New System.Drawing.Point(69, 0)
        Me.lb_gc.Name = "lb_gc"
        Me.lb_gc.Size = New System.Drawing.Size(22, 13)
        Me.lb_gc.TabIndex = 9
        Me.lb_gc.Text = "GC"
        Me.lb_gc.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.lb_gc.Visible = False
        '
        'tb_gc
        '
        Me.tb_gc.Location = New System.Drawing.Point(69, 23)
        Me.tb_gc.Name = "tb_gc"
        Me.tb_gc.Size = New System.Drawing.Size(23, 20)
        Me.tb_gc.TabIndex = 25
        Me.tb_gc.Visible = False
        '
        'tb_duracion
        '
        Me.tlp_datos_alta.SetColumnSpan(Me.tb_duracion, 3)
        Me.tb_duracion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_duracion.Location = New System.Drawing.Point(69, 88)
        Me.tb_duracion.Name = "tb_duracion"
        Me.tb_duracion.Size = New System.Drawing.Size(93, 20)
        Me.tb_duracion.TabIndex = 7
        '
        'lb_condiciones
        '
        Me.lb_condiciones.AutoSize = True
        Me.tlp_datos_alta.SetColumnSpan(Me.lb_condiciones, 2)
        Me.lb_condiciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_condiciones.Location = New System.Drawing.Point(168, 65)
        Me.lb_condiciones.Name = "lb_condiciones"
        Me.lb_condiciones.Size = New System.Drawing.Size(65, 20)
        Me.lb_condiciones.TabIndex = 12
        Me.lb_condiciones.Text = "SALARIO"
        Me.lb_condiciones.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'tb_condiciones
        '
        Me.tlp_datos_alta.SetColumnSpan(Me.tb_condiciones, 2)
        Me.tb_condiciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_condiciones.Location = New System.Drawing.Point(168, 88)
        Me.tb_condiciones.Name = "tb_condiciones"
        Me.tb_condiciones.Size = New System.Drawing.Size(65, 20)
        Me.tb_condiciones.TabIndex = 8
        '
        'lb_dias
        '
        Me.lb_dias.AutoSize = True
        Me.lb_dias.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_dias.Location = New System.Drawing.Point(135, 0)
        Me.lb_dias.Name = "lb_dias"
        Me.lb_dias.Size = New System.Drawing.Size(27, 20)
        Me.lb_dias.TabIndex = 26
        Me.lb_dias.Text = "Días"
        Me.lb_dias.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'nud_dias
        '
        Me.nud_dias.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nud_dias.Location = New System.Drawing.Point(132, 20)
        Me.nud_dias.Margin = New System.Windows.Forms.Padding(0)
        Me.nud_dias.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nud_dias.Name = "nud_dias"
        Me.nud_dias.Size = New System.Drawing.Size(33, 20)
        Me.nud_dias.TabIndex = 3
        '
        'nud_meses
        '
        Me.nud_meses.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nud_meses.Location = New System.Drawing.Point(99, 20)
        Me.nud_meses.Margin = New System.Windows.Forms.Padding(0)
        Me.nud_meses.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.nud_meses.Name = "nud_meses"
        Me.nud_meses.Size = New System.Drawing.Size(33, 20)
        Me.nud_meses.TabIndex = 2
        '
        'dtp_fin_contrato
        '
        Me.tlp_datos_alta.SetColumnSpan(Me.dtp_fin_contrato, 2)
        Me.dtp_fin_contrato.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_fin_contrato.Enabled = False
        Me.dtp_fin_contrato.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_fin_contrato.Location = New System.Drawing.Point(168, 23)
        Me.dtp_fin_contrato.Name = "dtp_fin_contrato"
        Me.dtp_fin_contrato.Size = New System.Drawing.Size(65, 20)
        Me.dtp_fin_contrato.TabIndex = 31
        '
        'gb_solicitud_alta
        '
        Me.tlp_altas.SetColumnSpan(Me.gb_solicitud_alta, 3)
        Me.gb_solicitud_alta.Controls.Add(Me.tlp_solicitud_alta)
        Me.gb_solicitud_alta.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_solicitud_alta.Location = New System.Drawing.Point(3, 3)
        Me.gb_solicitud_alta.Name = "gb_solicitud_alta"
        Me.tlp_altas.SetRowSpan(Me.gb_solicitud_alta, 11)
        Me.gb_solicitud_alta.Size = New System.Drawing.Size(336, 695)
        Me.gb_solicitud_alta.TabIndex = 17
        Me.gb_solicitud_alta.TabStop = False
        Me.gb_solicitud_alta.Text = "Solicitud de Alta Nueva"
        '
        'tlp_solicitud_alta
        '
        Me.tlp_solicitud_alta.ColumnCount = 4
        Me.tlp_solicitud_alta.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_solicitud_alta.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_solicitud_alta.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_solicitud_alta.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_solicitud_alta.Controls.Add(Me.bt_actualizar_solicitud, 3, 3)
        Me.tlp_solicitud_alta.Controls.Add(Me.gb_cuenta_cotizacion, 0, 1)
        Me.tlp_solicitud_alta.Controls.Add(Me.gb_gestor_central, 0, 4)
        Me.tlp_solicitud_alta.Controls.Add(Me.gb_adminstrativa, 0, 3)
        Me.tlp_solicitud_alta.Controls.Add(Me.gb_datos_solicitud, 0, 0)
        Me.tlp_solicitud_alta.Controls.Add(Me.dtg_solicitudes, 0, 5)
        Me.tlp_solicitud_alta.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_solicitud_alta.Location = New System.Drawing.Point(3, 16)
        Me.tlp_solicitud_alta.Name = "tlp_solicitud_alta"
        Me.tlp_solicitud_alta.RowCount = 10
        Me.tlp_solicitud_alta.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 85.0!))
        Me.tlp_solicitud_alta.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 85.0!))
        Me.tlp_solicitud_alta.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.tlp_solicitud_alta.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.tlp_solicitud_alta.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.tlp_solicitud_alta.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_solicitud_alta.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_solicitud_alta.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_solicitud_alta.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_solicitud_alta.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_solicitud_alta.Size = New System.Drawing.Size(330, 676)
        Me.tlp_solicitud_alta.TabIndex = 0
        '
        'bt_actualizar_solicitud
        '
        Me.bt_actualizar_solicitud.BackgroundImage = My.Resources.Resources.actualizar1
        Me.bt_actualizar_solicitud.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_actualizar_solicitud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_actualizar_solicitud.Location = New System.Drawing.Point(249, 208)
        Me.bt_actualizar_solicitud.Name = "bt_actualizar_solicitud"
        Me.bt_actualizar_solicitud.Size = New System.Drawing.Size(78, 69)
        Me.bt_actualizar_solicitud.TabIndex = 33
        Me.bt_actualizar_solicitud.UseVisualStyleBackColor = True
        '
        'gb_cuenta_cotizacion
        '
        Me.tlp_solicitud_alta.SetColumnSpan(Me.gb_cuenta_cotizacion, 4)
        Me.gb_cuenta_cotizacion.Controls.Add(Me.tlp_cuenta_cotizacion)
        Me.gb_cuenta_cotizacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_cuenta_cotizacion.Location = New System.Drawing.Point(3, 88)
        Me.gb_cuenta_cotizacion.Name = "gb_cuenta_cotizacion"
        Me.tlp_solicitud_alta.SetRowSpan(Me.gb_cuenta_cotizacion, 2)
        Me.gb_cuenta_cotizacion.Size = New System.Drawing.Size(324, 114)
        Me.gb_cuenta_cotizacion.TabIndex = 32
        Me.gb_cuenta_cotizacion.TabStop = False
        Me.gb_cuenta_cotizacion.Text = "Delegación / CCC"
        '
        'tlp_cuenta_cotizacion
        '
        Me.tlp_cuenta_cotizacion.ColumnCount = 3
        Me.tlp_cuenta_cotizacion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45.0!))
        Me.tlp_cuenta_cotizacion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45.0!))
        Me.tlp_cuenta_cotizacion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_cuenta_cotizacion.Controls.Add(Me.bt_eliminar_solicitud, 2, 1)
        Me.tlp_cuenta_cotizacion.Controls.Add(Me.tb_id_centro_cotizacion, 2, 0)
        Me.tlp_cuenta_cotizacion.Controls.Add(Me.tb_ccc, 1, 0)
        Me.tlp_cuenta_cotizacion.Controls.Add(Me.tlp_buscar_delegacion, 0, 0)
        Me.tlp_cuenta_cotizacion.Controls.Add(Me.bt_nueva_solicitud, 1, 1)
        Me.tlp_cuenta_cotizacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_cuenta_cotizacion.Location = New System.Drawing.Point(3, 16)
        Me.tlp_cuenta_cotizacion.Name = "tlp_cuenta_cotizacion"
        Me.tlp_cuenta_cotizacion.RowCount = 2
        Me.tlp_cuenta_cotizacion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlp_cuenta_cotizacion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_cuenta_cotizacion.Size = New System.Drawing.Size(318, 95)
        Me.tlp_cuenta_cotizacion.TabIndex = 0
        '
        'bt_eliminar_solicitud
        '
        Me.bt_eliminar_solicitud.BackgroundImage = My.Resources.Resources.menos1
        Me.bt_eliminar_solicitud.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_eliminar_solicitud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_eliminar_solicitud.Location = New System.Drawing.Point(289, 33)
        Me.bt_eliminar_solicitud.Name = "bt_eliminar_solicitud"
        Me.bt_eliminar_solicitud.Size = New System.Drawing.Size(26, 59)
        Me.bt_eliminar_solicitud.TabIndex = 27
        Me.bt_eliminar_solicitud.UseVisualStyleBackColor = True
        '
        'tb_id_centro_cotizacion
        '
        Me.tb_id_centro_cotizacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_id_centro_cotizacion.Enabled = False
        Me.tb_id_centro_cotizacion.Location = New System.Drawing.Point(289, 3)
        Me.tb_id_centro_cotizacion.Name = "tb_id_centro_cotizacion"
        Me.tb_id_centro_cotizacion.Size = New System.Drawing.Size(26, 20)
        Me.tb_id_centro_cotizacion.TabIndex = 3
        '
        'tb_ccc
        '
        Me.tb_ccc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_ccc.Enabled = False
        Me.tb_ccc.Location = New System.Drawing.Point(146, 3)
        Me.tb_ccc.Name = "tb_ccc"
        Me.tb_ccc.Size = New System.Drawing.Size(137, 20)
        Me.tb_ccc.TabIndex = 2
        '
        'tlp_buscar_delegacion
        '
        Me.tlp_buscar_delegacion.ColumnCount = 1
        Me.tlp_buscar_delegacion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_buscar_delegacion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_buscar_delegacion.Controls.Add(Me.tb_centro_cotizacion, 0, 0)
        Me.tlp_buscar_delegacion.Controls.Add(Me.lbx_centro_cotizacion, 0, 1)
        Me.tlp_buscar_delegacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_buscar_delegacion.Location = New System.Drawing.Point(0, 0)
        Me.tlp_buscar_delegacion.Margin = New System.Windows.Forms.Padding(0)
        Me.tlp_buscar_delegacion.Name = "tlp_buscar_delegacion"
        Me.tlp_buscar_delegacion.RowCount = 2
        Me.tlp_cuenta_cotizacion.SetRowSpan(Me.tlp_buscar_delegacion, 2)
        Me.tlp_buscar_delegacion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlp_buscar_delegacion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_buscar_delegacion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_buscar_delegacion.Size = New System.Drawing.Size(143, 95)
        Me.tlp_buscar_delegacion.TabIndex = 4
        '
        'tb_centro_cotizacion
        '
        Me.tb_centro_cotizacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_centro_cotizacion.Location = New System.Drawing.Point(3, 3)
        Me.tb_centro_cotizacion.Name = "tb_centro_cotizacion"
        Me.tb_centro_cotizacion.Size = New System.Drawing.Size(137, 20)
        Me.tb_centro_cotizacion.TabIndex = 1
        '
        'lbx_centro_cotizacion
        '
        Me.lbx_centro_cotizacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbx_centro_cotizacion.FormattingEnabled = True
        Me.lbx_centro_cotizacion.Location = New System.Drawing.Point(3, 33)
        Me.lbx_centro_cotizacion.Name = "lbx_centro_cotizacion"
        Me.lbx_centro_cotizacion.Size = New System.Drawing.Size(137, 59)
        Me.lbx_centro_cotizacion.TabIndex = 2
        Me.lbx_centro_cotizacion.Visible = False
        '
        'bt_nueva_solicitud
        '
        Me.bt_nueva_solicitud.BackgroundImage = My.Resources.Resources.mas1
        Me.bt_nueva_solicitud.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_nueva_solicitud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_nueva_solicitud.Location = New System.Drawing.Point(146, 33)
        Me.bt_nueva_solicitud.Name = "bt_nueva_solicitud"
        Me.bt_nueva_solicitud.Size = New System.Drawing.Size(137, 59)
        Me.bt_nueva_solicitud.TabIndex = 24
        Me.bt_nueva_solicitud.UseVisualStyleBackColor = True
        '
        'gb_gestor_central
        '
        Me.tlp_solicitud_alta.SetColumnSpan(Me.gb_gestor_central, 4)
        Me.gb_gestor_central.Controls.Add(Me.tlp_gestion_central)
        Me.gb_gestor_central.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_gestor_central.Location = New System.Drawing.Point(3, 283)
        Me.gb_gestor_central.Name = "gb_gestor_central"
        Me.gb_gestor_central.Size = New System.Drawing.Size(324, 69)
        Me.gb_gestor_central.TabIndex = 31
        Me.gb_gestor_central.TabStop = False
        Me.gb_gestor_central.Text = "Gestion Central"
        '
        'tlp_gestion_central
        '
        Me.tlp_gestion_central.ColumnCount = 4
        Me.tlp_gestion_central.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 32.5!))
        Me.tlp_gestion_central.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 32.5!))
        Me.tlp_gestion_central.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_gestion_central.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_gestion_central.Controls.Add(Me.bt_solicitar_autorizacion, 0, 0)
        Me.tlp_gestion_central.Controls.Add(Me.bt_solicitud_tramitada, 3, 0)
        Me.tlp_gestion_central.Controls.Add(Me.tb_codigo_autorizacion, 1, 0)
        Me.tlp_gestion_central.Controls.Add(Me.bt_codigo_autorizacion, 2, 0)
        Me.tlp_gestion_central.Controls.Add(Me.ck_tramitar_gestor_central, 0, 1)
        Me.tlp_gestion_central.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_gestion_central.Location = New System.Drawing.Point(3, 16)
        Me.tlp_gestion_central.Name = "tlp_gestion_central"
        Me.tlp_gestion_central.RowCount = 2
        Me.tlp_gestion_central.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 55.0!))
        Me.tlp_gestion_central.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 45.0!))
        Me.tlp_gestion_central.Size = New System.Drawing.Size(318, 50)
        Me.tlp_gestion_central.TabIndex = 0
        '
        'bt_solicitar_autorizacion
        '
        Me.bt_solicitar_autorizacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_solicitar_autorizacion.Enabled = False
        Me.bt_solicitar_autorizacion.Location = New System.Drawing.Point(3, 3)
        Me.bt_solicitar_autorizacion.Name = "bt_solicitar_autorizacion"
        Me.bt_solicitar_autorizacion.Size = New System.Drawing.Size(97, 21)
        Me.bt_solicitar_autorizacion.TabIndex = 30
        Me.bt_solicitar_autorizacion.Text = "Autorizar"
        Me.bt_solicitar_autorizacion.UseVisualStyleBackColor = True
        '
        'bt_solicitud_tramitada
        '
        Me.bt_solicitud_tramitada.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_solicitud_tramitada.Enabled = False
        Me.bt_solicitud_tramitada.Location = New System.Drawing.Point(240, 3)
        Me.bt_solicitud_tramitada.Name = "bt_solicitud_tramitada"
        Me.tlp_gestion_central.SetRowSpan(Me.bt_solicitud_tramitada, 2)
        Me.bt_solicitud_tramitada.Size = New System.Drawing.Size(75, 44)
        Me.bt_solicitud_tramitada.TabIndex = 29
        Me.bt_solicitud_tramitada.Text = "Tramitada"
        Me.bt_solicitud_tramitada.UseVisualStyleBackColor = True
        '
        'tb_codigo_autorizacion
        '
        Me.tb_codigo_autorizacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_codigo_autorizacion.Enabled = False
        Me.tb_codigo_autorizacion.Location = New System.Drawing.Point(106, 3)
        Me.tb_codigo_autorizacion.Name = "tb_codigo_autorizacion"
        Me.tb_codigo_autorizacion.Size = New System.Drawing.Size(97, 20)
        Me.tb_codigo_autorizacion.TabIndex = 22
        '
        'bt_codigo_autorizacion
        '
        Me.bt_codigo_autorizacion.BackgroundImage = My.Resources.Resources.checkverde
        Me.bt_codigo_autorizacion.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_codigo_autorizacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_codigo_autorizacion.Enabled = False
        Me.bt_codigo_autorizacion.Location = New System.Drawing.Point(206, 0)
        Me.bt_codigo_autorizacion.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_codigo_autorizacion.Name = "bt_codigo_autorizacion"
        Me.bt_codigo_autorizacion.Size = New System.Drawing.Size(31, 27)
        Me.bt_codigo_autorizacion.TabIndex = 23
        Me.bt_codigo_autorizacion.UseVisualStyleBackColor = True
        '
        'ck_tramitar_gestor_central
        '
        Me.ck_tramitar_gestor_central.AutoSize = True
        Me.tlp_gestion_central.SetColumnSpan(Me.ck_tramitar_gestor_central, 3)
        Me.ck_tramitar_gestor_central.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ck_tramitar_gestor_central.Location = New System.Drawing.Point(3, 30)
        Me.ck_tramitar_gestor_central.Name = "ck_tramitar_gestor_central"
        Me.ck_tramitar_gestor_central.Size = New System.Drawing.Size(231, 17)
        Me.ck_tramitar_gestor_central.TabIndex = 31
        Me.ck_tramitar_gestor_central.Text = "Tramitar sin pasar por gestor central"
        Me.ck_tramitar_gestor_central.UseVisualStyleBackColor = True
        '
        'gb_adminstrativa
        '
        Me.tlp_solicitud_alta.SetColumnSpan(Me.gb_adminstrativa, 3)
        Me.gb_adminstrativa.Controls.Add(Me.tlp_gestion_administrativa)
        Me.gb_adminstrativa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_adminstrativa.Location = New System.Drawing.Point(3, 208)
        Me.gb_adminstrativa.Name = "gb_adminstrativa"
        Me.gb_adminstrativa.Size = New System.Drawing.Size(240, 69)
        Me.gb_adminstrativa.TabIndex = 30
        Me.gb_adminstrativa.TabStop = False
        Me.gb_adminstrativa.Text = "Gestion Administrativa de Solicitud"
        '
        'tlp_gestion_administrativa
        '
        Me.tlp_gestion_administrativa.ColumnCount = 3
        Me.tlp_gestion_administrativa.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 44.0!))
        Me.tlp_gestion_administrativa.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 44.0!))
        Me.tlp_gestion_administrativa.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.tlp_gestion_administrativa.Controls.Add(Me.bt_urgente, 1, 1)
        Me.tlp_gestion_administrativa.Controls.Add(Me.bt_ver_codigo, 2, 1)
        Me.tlp_gestion_administrativa.Controls.Add(Me.ck_solicitar_sin_autorizacion, 0, 1)
        Me.tlp_gestion_administrativa.Controls.Add(Me.tb_codigo_vb, 1, 0)
        Me.tlp_gestion_administrativa.Controls.Add(Me.bt_solicitar_vb, 0, 0)
        Me.tlp_gestion_administrativa.Controls.Add(Me.bt_codigo_vb, 2, 0)
        Me.tlp_gestion_administrativa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_gestion_administrativa.Location = New System.Drawing.Point(3, 16)
        Me.tlp_gestion_administrativa.Name = "tlp_gestion_administrativa"
        Me.tlp_gestion_administrativa.RowCount = 2
        Me.tlp_gestion_administrativa.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 55.0!))
        Me.tlp_gestion_administrativa.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 45.0!))
        Me.tlp_gestion_administrativa.Size = New System.Drawing.Size(234, 50)
        Me.tlp_gestion_administrativa.TabIndex = 0
        '
        'bt_ver_codigo
        '
        Me.bt_ver_codigo.BackgroundImage = My.Resources.Resources.boton_down
        Me.bt_ver_codigo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_ver_codigo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_ver_codigo.Enabled = False
        Me.bt_ver_codigo.Location = New System.Drawing.Point(204, 27)
        Me.bt_ver_codigo.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_ver_codigo.Name = "bt_ver_codigo"
        Me.bt_ver_codigo.Size = New System.Drawing.Size(30, 23)
        Me.bt_ver_codigo.TabIndex = 33
        Me.bt_ver_codigo.UseVisualStyleBackColor = True
        Me.bt_ver_codigo.Visible = False
        '
        'ck_solicitar_sin_autorizacion
        '
        Me.ck_solicitar_sin_autorizacion.AutoSize = True
        Me.ck_solicitar_sin_autorizacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ck_solicitar_sin_autorizacion.Location = New System.Drawing.Point(3, 30)
        Me.ck_solicitar_sin_autorizacion.Name = "ck_solicitar_sin_autorizacion"
        Me.ck_solicitar_sin_autorizacion.Size = New System.Drawing.Size(96, 17)
        Me.ck_solicitar_sin_autorizacion.TabIndex = 32
        Me.ck_solicitar_sin_autorizacion.Text = "Solicitar sin Autorización"
        Me.ck_solicitar_sin_autorizacion.UseVisualStyleBackColor = True
        '
        'tb_codigo_vb
        '
        Me.tb_codigo_vb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_codigo_vb.Enabled = False
        Me.tb_codigo_vb.Location = New System.Drawing.Point(105, 3)
        Me.tb_codigo_vb.Name = "tb_codigo_vb"
        Me.tb_codigo_vb.Size = New System.Drawing.Size(96, 20)
        Me.tb_codigo_vb.TabIndex = 22
        '
        'bt_codigo_vb
        '
        Me.bt_codigo_vb.BackgroundImage = My.Resources.Resources.checkverde
        Me.bt_codigo_vb.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_codigo_vb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_codigo_vb.Enabled = False
        Me.bt_codigo_vb.Location = New System.Drawing.Point(204, 0)
        Me.bt_codigo_vb.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_codigo_vb.Name = "bt_codigo_vb"
        Me.bt_codigo_vb.Size = New System.Drawing.Size(30, 27)
        Me.bt_codigo_vb.TabIndex = 23
        Me.bt_codigo_vb.UseVisualStyleBackColor = True
        '
        'gb_datos_solicitud
        '
        Me.tlp_solicitud_alta.SetColumnSpan(Me.gb_datos_solicitud, 4)
        Me.gb_datos_solicitud.Controls.Add(Me.tlp_datos_solicitud)
        Me.gb_datos_solicitud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_datos_solicitud.Location = New System.Drawing.Point(3, 3)
        Me.gb_datos_solicitud.Name = "gb_datos_solicitud"
        Me.gb_datos_solicitud.Size = New System.Drawing.Size(324, 79)
        Me.gb_datos_solicitud.TabIndex = 29
        Me.gb_datos_solicitud.TabStop = False
        Me.gb_datos_solicitud.Text = "Solicitud de alta"
        '
        'tlp_datos_solicitud
        '
        Me.tlp_datos_solicitud.ColumnCount = 3
        Me.tlp_datos_solicitud.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 36.33242!))
        Me.tlp_datos_solicitud.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.33202!))
        Me.tlp_datos_solicitud.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33556!))
        Me.tlp_datos_solicitud.Controls.Add(Me.tb_estado, 2, 1)
        Me.tlp_datos_solicitud.Controls.Add(Me.dtp_solicitud, 1, 1)
        Me.tlp_datos_solicitud.Controls.Add(Me.tb_codigo, 0, 1)
        Me.tlp_datos_solicitud.Controls.Add(Me.tb_delegacion, 2, 0)
        Me.tlp_datos_solicitud.Controls.Add(Me.tb_empleado, 0, 0)
        Me.tlp_datos_solicitud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_datos_solicitud.Location = New System.Drawing.Point(3, 16)
        Me.tlp_datos_solicitud.Name = "tlp_datos_solicitud"
        Me.tlp_datos_solicitud.RowCount = 2
        Me.tlp_datos_solicitud.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_datos_solicitud.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_datos_solicitud.Size = New System.Drawing.Size(318, 60)
        Me.tlp_datos_solicitud.TabIndex = 0
        '
        'tb_estado
        '
        Me.tb_estado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_estado.Enabled = False
        Me.tb_estado.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_estado.Location = New System.Drawing.Point(214, 33)
        Me.tb_estado.Name = "tb_estado"
        Me.tb_estado.Size = New System.Drawing.Size(101, 24)
        Me.tb_estado.TabIndex = 20
        Me.tb_estado.Tag = "0"
        '
        'dtp_solicitud
        '
        Me.dtp_solicitud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_solicitud.Enabled = False
        Me.dtp_solicitud.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtp_solicitud.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_solicitud.Location = New System.Drawing.Point(118, 33)
        Me.dtp_solicitud.Name = "dtp_solicitud"
        Me.dtp_solicitud.Size = New System.Drawing.Size(90, 26)
        Me.dtp_solicitud.TabIndex = 19
        '
        'tb_codigo
        '
        Me.tb_codigo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_codigo.Enabled = False
        Me.tb_codigo.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_codigo.Location = New System.Drawing.Point(3, 33)
        Me.tb_codigo.Name = "tb_codigo"
        Me.tb_codigo.Size = New System.Drawing.Size(109, 24)
        Me.tb_codigo.TabIndex = 18
        '
        'tb_delegacion
        '
        Me.tb_delegacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_delegacion.Enabled = False
        Me.tb_delegacion.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_delegacion.Location = New System.Drawing.Point(214, 3)
        Me.tb_delegacion.Name = "tb_delegacion"
        Me.tb_delegacion.Size = New System.Drawing.Size(101, 26)
        Me.tb_delegacion.TabIndex = 17
        '
        'tb_empleado
        '
        Me.tlp_datos_solicitud.SetColumnSpan(Me.tb_empleado, 2)
        Me.tb_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_empleado.Enabled = False
        Me.tb_empleado.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_empleado.Location = New System.Drawing.Point(3, 3)
        Me.tb_empleado.Name = "tb_empleado"
        Me.tb_empleado.Size = New System.Drawing.Size(205, 26)
        Me.tb_empleado.TabIndex = 16
        '
        'dtg_solicitudes
        '
        Me.dtg_solicitudes.AllowUserToAddRows = False
        Me.dtg_solicitudes.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dtg_solicitudes.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dtg_solicitudes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.tlp_solicitud_alta.SetColumnSpan(Me.dtg_solicitudes, 4)
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dtg_solicitudes.DefaultCellStyle = DataGridViewCellStyle2
        Me.dtg_solicitudes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtg_solicitudes.Location = New System.Drawing.Point(3, 358)
        Me.dtg_solicitudes.Name = "dtg_solicitudes"
        Me.dtg_solicitudes.ReadOnly = True
        Me.tlp_solicitud_alta.SetRowSpan(Me.dtg_solicitudes, 5)
        Me.dtg_solicitudes.Size = New System.Drawing.Size(324, 315)
        Me.dtg_solicitudes.TabIndex = 23
        '
        'dtg_empleados
        '
        Me.dtg_empleados.AllowUserToAddRows = False
        Me.dtg_empleados.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dtg_empleados.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dtg_empleados.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.tlp_altas.SetColumnSpan(Me.dtg_empleados, 9)
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dtg_empleados.DefaultCellStyle = DataGridViewCellStyle4
        Me.dtg_empleados.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtg_empleados.Location = New System.Drawing.Point(345, 323)
        Me.dtg_empleados.Name = "dtg_empleados"
        Me.dtg_empleados.ReadOnly = True
        Me.tlp_altas.SetRowSpan(Me.dtg_empleados, 8)
        Me.dtg_empleados.Size = New System.Drawing.Size(1022, 375)
        Me.dtg_empleados.TabIndex = 24
        '
        'bt_añadir_empleado
        '
        Me.bt_añadir_empleado.BackgroundImage = My.Resources.Resources.mas1
        Me.bt_añadir_empleado.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_añadir_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_añadir_empleado.Enabled = False
        Me.bt_añadir_empleado.Location = New System.Drawing.Point(1041, 223)
        Me.bt_añadir_empleado.Name = "bt_añadir_empleado"
        Me.bt_añadir_empleado.Size = New System.Drawing.Size(103, 94)
        Me.bt_añadir_empleado.TabIndex = 7
        Me.bt_añadir_empleado.UseVisualStyleBackColor = True
        '
        'bt_eliminar_empleado
        '
        Me.bt_eliminar_empleado.BackgroundImage = My.Resources.Resources.menos1
        Me.bt_eliminar_empleado.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_eliminar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_eliminar_empleado.Enabled = False
        Me.bt_eliminar_empleado.Location = New System.Drawing.Point(1150, 223)
        Me.bt_eliminar_empleado.Name = "bt_eliminar_empleado"
        Me.bt_eliminar_empleado.Size = New System.Drawing.Size(103, 94)
        Me.bt_eliminar_empleado.TabIndex = 26
        Me.bt_eliminar_empleado.UseVisualStyleBackColor = True
        '
        'bt_actualizar_empleado
        '
        Me.bt_actualizar_empleado.BackgroundImage = My.Resources.Resources.actualizar1
        Me.bt_actualizar_empleado.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_actualizar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_actualizar_empleado.Enabled = False
        Me.bt_actualizar_empleado.Location = New System.Drawing.Point(1259, 223)
        Me.bt_actualizar_empleado.Name = "bt_actualizar_empleado"
        Me.bt_actualizar_empleado.Size = New System.Drawing.Size(108, 94)
        Me.bt_actualizar_empleado.TabIndex = 27
        Me.bt_actualizar_empleado.UseVisualStyleBackColor = True
        '
        'tlp_altas
        '
        Me.tlp_altas.ColumnCount = 12
        Me.tlp_altas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333843!))
        Me.tlp_altas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333843!))
        Me.tlp_altas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333843!))
        Me.tlp_altas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.499809!))
        Me.tlp_altas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.499809!))
        Me.tlp_altas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.499809!))
        Me.tlp_altas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.499809!))
        Me.tlp_altas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.99995!))
        Me.tlp_altas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.999821!))
        Me.tlp_altas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.999821!))
        Me.tlp_altas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.999821!))
        Me.tlp_altas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.999821!))
        Me.tlp_altas.Controls.Add(Me.bt_anular_alta, 8, 2)
        Me.tlp_altas.Controls.Add(Me.bt_actualizar_empleado, 11, 2)
        Me.tlp_altas.Controls.Add(Me.bt_eliminar_empleado, 10, 2)
        Me.tlp_altas.Controls.Add(Me.bt_añadir_empleado, 9, 2)
        Me.tlp_altas.Controls.Add(Me.dtg_empleados, 0, 3)
        Me.tlp_altas.Controls.Add(Me.gb_solicitud_alta, 0, 0)
        Me.tlp_altas.Controls.Add(Me.gb_datos_alta, 8, 0)
        Me.tlp_altas.Controls.Add(Me.gb_datos_personales, 5, 0)
        Me.tlp_altas.Controls.Add(Me.gb_buscar_empleado, 3, 0)
        Me.tlp_altas.Controls.Add(Me.gb_otros_destinatarios, 3, 2)
        Me.tlp_altas.Controls.Add(Me.gb_subrogacion, 7, 0)
        Me.tlp_altas.Controls.Add(Me.gb_log, 6, 2)
        Me.tlp_altas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_altas.Location = New System.Drawing.Point(0, 0)
        Me.tlp_altas.Name = "tlp_altas"
        Me.tlp_altas.RowCount = 11
        Me.tlp_altas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 140.0!))
        Me.tlp_altas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.tlp_altas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tlp_altas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlp_altas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlp_altas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlp_altas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlp_altas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlp_altas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlp_altas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlp_altas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlp_altas.Size = New System.Drawing.Size(1370, 701)
        Me.tlp_altas.TabIndex = 0
        '
        'bt_anular_alta
        '
        Me.bt_anular_alta.BackgroundImage = My.Resources.Resources.cancelar
        Me.bt_anular_alta.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_anular_alta.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_anular_alta.Enabled = False
        Me.bt_anular_alta.Location = New System.Drawing.Point(932, 223)
        Me.bt_anular_alta.Name = "bt_anular_alta"
        Me.bt_anular_alta.Size = New System.Drawing.Size(103, 94)
        Me.bt_anular_alta.TabIndex = 28
        Me.bt_anular_alta.UseVisualStyleBackColor = True
        '
        'gb_otros_destinatarios
        '
        Me.tlp_altas.SetColumnSpan(Me.gb_otros_destinatarios, 3)
        Me.gb_otros_destinatarios.Controls.Add(Me.tlp_concopia)
        Me.gb_otros_destinatarios.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_otros_destinatarios.Location = New System.Drawing.Point(345, 223)
        Me.gb_otros_destinatarios.Name = "gb_otros_destinatarios"
        Me.gb_otros_destinatarios.Size = New System.Drawing.Size(342, 94)
        Me.gb_otros_destinatarios.TabIndex = 29
        Me.gb_otros_destinatarios.TabStop = False
        Me.gb_otros_destinatarios.Text = "Añadir Destinatarios"
        '
        'tlp_concopia
        '
        Me.tlp_concopia.ColumnCount = 4
        Me.tlp_concopia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_concopia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tlp_concopia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tlp_concopia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_concopia.Controls.Add(Me.bt_anadir_concopia, 3, 0)
        Me.tlp_concopia.Controls.Add(Me.lb_concopia, 0, 0)
        Me.tlp_concopia.Controls.Add(Me.tb_concopia, 1, 0)
        Me.tlp_concopia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_concopia.Location = New System.Drawing.Point(3, 16)
        Me.tlp_concopia.Name = "tlp_concopia"
        Me.tlp_concopia.RowCount = 3
        Me.tlp_concopia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlp_concopia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlp_concopia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlp_concopia.Size = New System.Drawing.Size(336, 75)
        Me.tlp_concopia.TabIndex = 1
        '
        'bt_anadir_concopia
        '
        Me.bt_anadir_concopia.BackgroundImage = My.Resources.Resources.mas1
        Me.bt_anadir_concopia.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_anadir_concopia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_anadir_concopia.Location = New System.Drawing.Point(304, 3)
        Me.bt_anadir_concopia.Name = "bt_anadir_concopia"
        Me.bt_anadir_concopia.Size = New System.Drawing.Size(29, 18)
        Me.bt_anadir_concopia.TabIndex = 4
        Me.bt_anadir_concopia.UseVisualStyleBackColor = True
        '
        'lb_concopia
        '
        Me.lb_concopia.AutoSize = True
        Me.lb_concopia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_concopia.Location = New System.Drawing.Point(3, 0)
        Me.lb_concopia.Name = "lb_concopia"
        Me.lb_concopia.Size = New System.Drawing.Size(27, 24)
        Me.lb_concopia.TabIndex = 0
        Me.lb_concopia.Text = "C/C..."
        Me.lb_concopia.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tb_concopia
        '
        Me.tlp_concopia.SetColumnSpan(Me.tb_concopia, 2)
        Me.tb_concopia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_concopia.Location = New System.Drawing.Point(36, 3)
        Me.tb_concopia.Name = "tb_concopia"
        Me.tb_concopia.Size = New System.Drawing.Size(262, 20)
        Me.tb_concopia.TabIndex = 3
        Me.tb_concopia.Text = "@empresa.example"
        '
        'gb_subrogacion
        '
        Me.gb_subrogacion.Controls.Add(Me.tlp_subrogacion)
        Me.gb_subrogacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_subrogacion.Location = New System.Drawing.Point(809, 3)
        Me.gb_subrogacion.Name = "gb_subrogacion"
        Me.gb_subrogacion.Size = New System.Drawing.Size(117, 134)
        Me.gb_subrogacion.TabIndex = 30
        Me.gb_subrogacion.TabStop = False
        Me.gb_subrogacion.Text = "Subrogación"
        '
        'tlp_subrogacion
        '
        Me.tlp_subrogacion.ColumnCount = 4
        Me.tlp_subrogacion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_subrogacion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_subrogacion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_subrogacion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_subrogacion.Controls.Add(Me.dtp_f_subrogacion, 1, 1)
        Me.tlp_subrogacion.Controls.Add(Me.ck_subrogado, 0, 0)
        Me.tlp_subrogacion.Controls.Add(Me.lb_f_subrogacion, 2, 0)
        Me.tlp_subrogacion.Controls.Add(Me.gb_tipos_subrogacion, 0, 2)
        Me.tlp_subrogacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_subrogacion.Location = New System.Drawing.Point(3, 16)
        Me.tlp_subrogacion.Name = "tlp_subrogacion"
        Me.tlp_subrogacion.RowCount = 5
        Me.tlp_subrogacion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_subrogacion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_subrogacion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_subrogacion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_subrogacion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_subrogacion.Size = New System.Drawing.Size(111, 115)
        Me.tlp_subrogacion.TabIndex = 0
        '
        'gb_tipos_subrogacion
        '
        Me.tlp_subrogacion.SetColumnSpan(Me.gb_tipos_subrogacion, 4)
        Me.gb_tipos_subrogacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_tipos_subrogacion.Location = New System.Drawing.Point(3, 49)
        Me.gb_tipos_subrogacion.Name = "gb_tipos_subrogacion"
        Me.tlp_subrogacion.SetRowSpan(Me.gb_tipos_subrogacion, 3)
        Me.gb_tipos_subrogacion.Size = New System.Drawing.Size(105, 63)
        Me.gb_tipos_subrogacion.TabIndex = 12
        Me.gb_tipos_subrogacion.TabStop = False
        Me.gb_tipos_subrogacion.Text = "Origen Subrogación"
        '
        'gb_log
        '
        Me.tlp_altas.SetColumnSpan(Me.gb_log, 2)
        Me.gb_log.Controls.Add(Me.flp_log)
        Me.gb_log.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_log.Location = New System.Drawing.Point(693, 223)
        Me.gb_log.Name = "gb_log"
        Me.gb_log.Size = New System.Drawing.Size(233, 94)
        Me.gb_log.TabIndex = 31
        Me.gb_log.TabStop = False
        Me.gb_log.Text = "log"
        '
        'flp_log
        '
        Me.flp_log.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flp_log.Location = New System.Drawing.Point(3, 16)
        Me.flp_log.Name = "flp_log"
        Me.flp_log.Size = New System.Drawing.Size(227, 75)
        Me.flp_log.TabIndex = 0
        '
        'Alta
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1370, 701)
        Me.Controls.Add(Me.tlp_altas)
        Me.Name = "Alta"
        Me.Text = "Alta"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.gb_buscar_empleado.ResumeLayout(False)
        Me.tlp_buscar_empleado.ResumeLayout(False)
        Me.tlp_buscar_empleado.PerformLayout()
        Me.gb_datos_personales.ResumeLayout(False)
        Me.tlp_datos_personales.ResumeLayout(False)
        Me.tlp_datos_personales.PerformLayout()
        Me.gb_datos_alta.ResumeLayout(False)
        Me.tlp_datos_alta_puestos.ResumeLayout(False)
        Me.tlp_datos_alta_puestos.PerformLayout()
        Me.tlp_datos_alta.ResumeLayout(False)
        Me.tlp_datos_alta.PerformLayout()
        Me.gb_observaciones.ResumeLayout(False)
        Me.gb_observaciones.PerformLayout()
        CType(Me.nud_dias, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_meses, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb_solicitud_alta.ResumeLayout(False)
        Me.tlp_solicitud_alta.ResumeLayout(False)
        Me.gb_cuenta_cotizacion.ResumeLayout(False)
        Me.tlp_cuenta_cotizacion.ResumeLayout(False)
        Me.tlp_cuenta_cotizacion.PerformLayout()
        Me.tlp_buscar_delegacion.ResumeLayout(False)
        Me.tlp_buscar_delegacion.PerformLayout()
        Me.gb_gestor_central.ResumeLayout(False)
        Me.tlp_gestion_central.ResumeLayout(False)
        Me.tlp_gestion_central.PerformLayout()
        Me.gb_adminstrativa.ResumeLayout(False)
        Me.tlp_gestion_administrativa.ResumeLayout(False)
        Me.tlp_gestion_administrativa.PerformLayout()
        Me.gb_datos_solicitud.ResumeLayout(False)
        Me.tlp_datos_solicitud.ResumeLayout(False)
        Me.tlp_datos_solicitud.PerformLayout()
        CType(Me.dtg_solicitudes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtg_empleados, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlp_altas.ResumeLayout(False)
        Me.gb_otros_destinatarios.ResumeLayout(False)
        Me.tlp_concopia.ResumeLayout(False)
        Me.tlp_concopia.PerformLayout()
        Me.gb_subrogacion.ResumeLayout(False)
        Me.tlp_subrogacion.ResumeLayout(False)
        Me.tlp_subrogacion.PerformLayout()
        Me.gb_log.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
