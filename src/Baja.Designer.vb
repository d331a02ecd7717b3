Partial Class Baja
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.dtg_solicitudes = New System.Windows.Forms.DataGridView()
        Me.tlp_datos_baja = New System.Windows.Forms.TableLayoutPanel()
        Me.lb_centro_cotizacion_trabajador = New System.Windows.Forms.Label()
        Me.tb_centro_cotizacion_empleado = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cb_causas_baja = New System.Windows.Forms.ComboBox()
        Me.tb_f_fin_contrato = New System.Windows.Forms.TextBox()
        Me.tb_tc = New System.Windows.Forms.TextBox()
        Me.tb_categoria = New System.Windows.Forms.TextBox()
        Me.gb_puesto = New System.Windows.Forms.GroupBox()
        Me.tlp_puesto_solvirel = New System.Windows.Forms.TableLayoutPanel()
        Me.tb_puesto = New System.Windows.Forms.TextBox()
        Me.tb_especialidad = New System.Windows.Forms.TextBox()
        Me.lb_rama = New System.Windows.Forms.Label()
        Me.lb_especialidad = New System.Windows.Forms.Label()
        Me.lb_puesto = New System.Windows.Forms.Label()
        Me.tb_rama = New System.Windows.Forms.TextBox()
        Me.lb_tc = New System.Windows.Forms.Label()
        Me.lb_categoria = New System.Windows.Forms.Label()
        Me.dtp_f_baja = New System.Windows.Forms.DateTimePicker()
        Me.lb_f_baja = New System.Windows.Forms.Label()
        Me.lb_f_fin_contrato = New System.Windows.Forms.Label()
        Me.gb_observaciones = New System.Windows.Forms.GroupBox()
        Me.tb_observaciones = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.bt_solicitar_baja = New System.Windows.Forms.Button()
        Me.gb_datos_personales = New System.Windows.Forms.GroupBox()
        Me.tlp_datos_personales = New System.Windows.Forms.TableLayoutPanel()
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
        Me.gb_datos_baja = New System.Windows.Forms.GroupBox()
        Me.gb_buscar_empleado = New System.Windows.Forms.GroupBox()
        Me.tlp_buscar_empleado = New System.Windows.Forms.TableLayoutPanel()
        Me.tb_buscar_empleado = New System.Windows.Forms.TextBox()
        Me.lbx_buscar_empleado = New System.Windows.Forms.ListBox()
        Me.bt_seleccionar_empleado = New System.Windows.Forms.Button()
        Me.BackgroundWorker_empleados = New System.ComponentModel.BackgroundWorker()
        Me.bt_enviar_gestoria = New System.Windows.Forms.Button()
        Me.gb_gestor_central = New System.Windows.Forms.GroupBox()
        Me.tlp_gestion_central = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_solicitud_tramitada = New System.Windows.Forms.Button()
        Me.lbx_centro_cotizacion = New System.Windows.Forms.ListBox()
        Me.tb_centro_cotizacion = New System.Windows.Forms.TextBox()
        Me.tb_id_centro_cotizacion = New System.Windows.Forms.TextBox()
        Me.gb_cuenta_cotizacion = New System.Windows.Forms.GroupBox()
        Me.tlp_cuenta_cotizacion = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_eliminar_solicitud = New System.Windows.Forms.Button()
        Me.tb_ccc = New System.Windows.Forms.TextBox()
        Me.tlp_buscar_delegacion = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_nueva_solicitud = New System.Windows.Forms.Button()
        Me.tlp_solicitud_baja = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_actualizar_solicitud = New System.Windows.Forms.Button()
        Me.gb_adminstrativa = New System.Windows.Forms.GroupBox()
        Me.tlp_gestion_administrativa = New System.Windows.Forms.TableLayoutPanel()
        Me.gb_datos_solicitud = New System.Windows.Forms.GroupBox()
        Me.tlp_datos_solicitud = New System.Windows.Forms.TableLayoutPanel()
        Me.tb_estado = New System.Windows.Forms.TextBox()
        Me.dtp_solicitud = New System.Windows.Forms.DateTimePicker()
        Me.tb_codigo = New System.Windows.Forms.TextBox()
        Me.tb_delegacion = New System.Windows.Forms.TextBox()
        Me.tb_empleado = New System.Windows.Forms.TextBox()
        Me.bt_actualizar_empleado = New System.Windows.Forms.Button()
        Me.bt_eliminar_empleado = New System.Windows.Forms.Button()
        Me.bt_añadir_empleado = New System.Windows.Forms.Button()
        Me.dtg_empleados = New System.Windows.Forms.DataGridView()
        Me.gb_solicitud_baja = New System.Windows.Forms.GroupBox()
        Me.tlp_bajas = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_anular_baja = New System.Windows.Forms.Button()
        Me.gb_otros_destinatarios = New System.Windows.Forms.GroupBox()
        Me.tlp_concopia = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_anadir_concopia = New System.Windows.Forms.Button()
        Me.lb_concopia = New System.Windows.Forms.Label()
        Me.tb_concopia = New System.Windows.Forms.TextBox()
        Me.tmr_actualizar_bajas = New System.Windows.Forms.Timer(Me.components)
        Me.gb_log = New System.Windows.Forms.GroupBox()
        Me.flp_log = New System.Windows.Forms.FlowLayoutPanel()
        CType(Me.dtg_solicitudes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlp_datos_baja.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gb_puesto.SuspendLayout()
        Me.tlp_puesto_solvirel.SuspendLayout()
        Me.gb_observaciones.SuspendLayout()
        Me.gb_datos_personales.SuspendLayout()
        Me.tlp_datos_personales.SuspendLayout()
        Me.gb_datos_baja.SuspendLayout()
        Me.gb_buscar_empleado.SuspendLayout()
        Me.tlp_buscar_empleado.SuspendLayout()
        Me.gb_gestor_central.SuspendLayout()
        Me.tlp_gestion_central.SuspendLayout()
        Me.gb_cuenta_cotizacion.SuspendLayout()
        Me.tlp_cuenta_cotizacion.SuspendLayout()
        Me.tlp_buscar_delegacion.SuspendLayout()
        Me.tlp_solicitud_baja.SuspendLayout()
        Me.gb_adminstrativa.SuspendLayout()
        Me.tlp_gestion_administrativa.SuspendLayout()
        Me.gb_datos_solicitud.SuspendLayout()
        Me.tlp_datos_solicitud.SuspendLayout()
        CType(Me.dtg_empleados, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb_solicitud_baja.SuspendLayout()
        Me.tlp_bajas.SuspendLayout()
        Me.gb_otros_destinatarios.SuspendLayout()
        Me.tlp_concopia.SuspendLayout()
        Me.gb_log.SuspendLayout()
        Me.SuspendLayout()
        '
        'dtg_solicitudes
        '
        Me.dtg_solicitudes.AllowUserToAddRows = False
        Me.dtg_solicitudes.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.dtg_solicitudes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.tlp_solicitud_baja.SetColumnSpan(Me.dtg_solicitudes, 4)
        Me.dtg_solicitudes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtg_solicitudes.Location = New System.Drawing.Point(3, 338)
        Me.dtg_solicitudes.Name = "dtg_solicitudes"
        Me.dtg_solicitudes.ReadOnly = True
        Me.tlp_solicitud_baja.SetRowSpan(Me.dtg_solicitudes, 5)
        Me.dtg_solicitudes.Size = New System.Drawing.Size(336, 336)
        Me.dtg_solicitudes.TabIndex = 23
        '
        'tlp_datos_baja
        '
        Me.tlp_datos_baja.ColumnCount = 6
        Me.tlp_datos_baja.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 18.0!))
        Me.tlp_datos_baja.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 22.0!))
        Me.tlp_datos_baja.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.0!))
        Me.tlp_datos_baja.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.0!))
        Me.tlp_datos_baja.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 22.0!))
        Me.tlp_datos_baja.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 22.0!))
        Me.tlp_datos_baja.Controls.Add(Me.lb_centro_cotizacion_trabajador, 5, 1)
        Me.tlp_datos_baja.Controls.Add(Me.tb_centro_cotizacion_empleado, 5, 2)
        Me.tlp_datos_baja.Controls.Add(Me.GroupBox1, 0, 3)
        Me.tlp_datos_baja.Controls.Add(Me.tb_f_fin_contrato, 4, 2)
        Me.tlp_datos_baja.Controls.Add(Me.tb_tc, 3, 2)
        Me.tlp_datos_baja.Controls.Add(Me.tb_categoria, 1, 2)
        Me.tlp_datos_baja.Controls.Add(Me.gb_puesto, 0, 0)
        Me.tlp_datos_baja.Controls.Add(Me.lb_tc, 3, 1)
        Me.tlp_datos_baja.Controls.Add(Me.lb_categoria, 1, 1)
        Me.tlp_datos_baja.Controls.Add(Me.dtp_f_baja, 0, 2)
        Me.tlp_datos_baja.Controls.Add(Me.lb_f_baja, 0, 1)
        Me.tlp_datos_baja.Controls.Add(Me.lb_f_fin_contrato, 4, 1)
        Me.tlp_datos_baja.Controls.Add(Me.gb_observaciones, 3, 3)
        Me.tlp_datos_baja.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_datos_baja.Location = New System.Drawing.Point(3, 16)
        Me.tlp_datos_baja.Name = "tlp_datos_baja"
        Me.tlp_datos_baja.RowCount = 4
        Me.tlp_datos_baja.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.tlp_datos_baja.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlp_datos_baja.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlp_datos_baja.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_datos_baja.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datos_baja.Size = New System.Drawing.Size(463, 195)
        Me.tlp_datos_baja.TabIndex = 0
        '
        'lb_centro_cotizacion_trabajador
        '
        Me.lb_centro_cotizacion_trabajador.AutoSize = True
        Me.lb_centro_cotizacion_trabajador.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_centro_cotizacion_trabajador.Location = New System.Drawing.Point(362, 70)
        Me.lb_centro_cotizacion_trabajador.Name = "lb_centro_cotizacion_trabajador"
        Me.lb_centro_cotizacion_trabajador.Size = New System.Drawing.Size(98, 25)
        Me.lb_centro_cotizacion_trabajador.TabIndex = 26
        Me.lb_centro_cotizacion_trabajador.Text = "Centro Cotización empleado"
        Me.lb_centro_cotizacion_trabajador.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'tb_centro_cotizacion_empleado
        '
        Me.tb_centro_cotizacion_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_centro_cotizacion_empleado.Enabled = False
        Me.tb_centro_cotizacion_empleado.Location = New System.Drawing.Point(362, 98)
        Me.tb_centro_cotizacion_empleado.Name = "tb_centro_cotizacion_empleado"
        Me.tb_centro_cotizacion_empleado.Size = New System.Drawing.Size(98, 20)
        Me.tb_centro_cotizacion_empleado.TabIndex = 25
        '
        'GroupBox1
        '
        Me.tlp_datos_baja.SetColumnSpan(Me.GroupBox1, 3)
        Me.GroupBox1.Controls.Add(Me.cb_causas_baja)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 128)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(215, 64)
        Me.GroupBox1.TabIndex = 24
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Causa"
        '
        'cb_causas_baja
        '
        Me.cb_causas_baja.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_causas_baja.FormattingEnabled = True
        Me.cb_causas_baja.Location = New System.Drawing.Point(3, 16)
        Me.cb_causas_baja.Name = "cb_causas_baja"
        Me.cb_causas_baja.Size = New System.Drawing.Size(209, 21)
        Me.cb_causas_baja.TabIndex = 12
        '
        'tb_f_fin_contrato
        '
        Me.tb_f_fin_contrato.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_f_fin_contrato.Enabled = False
        Me.tb_f_fin_contrato.Location = New System.Drawing.Point(261, 98)
        Me.tb_f_fin_contrato.Name = "tb_f_fin_contrato"
        Me.tb_f_fin_contrato.Size = New System.Drawing.Size(95, 20)
        Me.tb_f_fin_contrato.TabIndex = 8
        '
        'tb_tc
        '
        Me.tb_tc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_tc.Enabled = False
        Me.tb_tc.Location = New System.Drawing.Point(224, 98)
        Me.tb_tc.Name = "tb_tc"
        Me.tb_tc.Size = New System.Drawing.Size(31, 20)
        Me.tb_tc.TabIndex = 7
        '
        'tb_categoria
        '
        Me.tlp_datos_baja.SetColumnSpan(Me.tb_categoria, 2)
        Me.tb_categoria.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_categoria.Enabled = False
        Me.tb_categoria.Location = New System.Drawing.Point(86, 98)
        Me.tb_categoria.Name = "tb_categoria"
        Me.tb_categoria.Size = New System.Drawing.Size(132, 20)
        Me.tb_categoria.TabIndex = 5
        '
        'gb_puesto
        '
        Me.tlp_datos_baja.SetColumnSpan(Me.gb_puesto, 6)
        Me.gb_puesto.Controls.Add(Me.tlp_puesto_solvirel)
        Me.gb_puesto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_puesto.Location = New System.Drawing.Point(3, 3)
        Me.gb_puesto.Name = "gb_puesto"
        Me.gb_puesto.Size = New System.Drawing.Size(457, 64)
        Me.gb_puesto.TabIndex = 17
        Me.gb_puesto.TabStop = False
        Me.gb_puesto.Text = "Puesto Solvirel"
        '
        'tlp_puesto_solvirel
        '
        Me.tlp_puesto_solvirel.ColumnCount = 3
        Me.tlp_puesto_solvirel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlp_puesto_solvirel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.tlp_puesto_solvirel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.tlp_puesto_solvirel.Controls.Add(Me.tb_puesto, 2, 1)
        Me.tlp_puesto_solvirel.Controls.Add(Me.tb_especialidad, 1, 1)
        Me.tlp_puesto_solvirel.Controls.Add(Me.lb_rama, 0, 0)
        Me.tlp_puesto_solvirel.Controls.Add(Me.lb_especialidad, 1, 0)
        Me.tlp_puesto_solvirel.Controls.Add(Me.lb_puesto, 2, 0)
        Me.tlp_puesto_solvirel.Controls.Add(Me.tb_rama, 0, 1)
        Me.tlp_puesto_solvirel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_puesto_solvirel.Location = New System.Drawing.Point(3, 16)
        Me.tlp_puesto_solvirel.Name = "tlp_puesto_solvirel"
        Me.tlp_puesto_solvirel.RowCount = 2
        Me.tlp_puesto_solvirel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_puesto_solvirel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlp_puesto_solvirel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_puesto_solvirel.Size = New System.Drawing.Size(451, 45)
        Me.tlp_puesto_solvirel.TabIndex = 0
        '
        'tb_puesto
        '
        Me.tb_puesto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_puesto.Enabled = False
        Me.tb_puesto.Location = New System.Drawing.Point(303, 23)
        Me.tb_puesto.Name = "tb_puesto"
        Me.tb_puesto.Size = New System.Drawing.Size(145, 20)
        Me.tb_puesto.TabIndex = 16
        '
        'tb_especialidad
        '
        Me.tb_especialidad.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_especialidad.Enabled = False
        Me.tb_especialidad.Location = New System.Drawing.Point(153, 23)
        Me.tb_especialidad.Name = "tb_especialidad"
        Me.tb_especialidad.Size = New System.Drawing.Size(144, 20)
        Me.tb_especialidad.TabIndex = 15
        '
        'lb_rama
        '
        Me.lb_rama.AutoSize = True
        Me.lb_rama.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_rama.Location = New System.Drawing.Point(3, 0)
        Me.lb_rama.Name = "lb_rama"
        Me.lb_rama.Size = New System.Drawing.Size(144, 20)
        Me.lb_rama.TabIndex = 7
        Me.lb_rama.Text = "Rama"
        Me.lb_rama.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lb_especialidad
        '
        Me.lb_especialidad.AutoSize = True
        Me.lb_especialidad.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_especialidad.Location = New System.Drawing.Point(153, 0)
        Me.lb_especialidad.Name = "lb_especialidad"
        Me.lb_especialidad.Size = New System.Drawing.Size(144, 20)
        Me.lb_especialidad.TabIndex = 9
        Me.lb_especialidad.Text = "Especialidad"
        Me.lb_especialidad.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lb_puesto
        '
        Me.lb_puesto.AutoSize = True
        Me.lb_puesto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_puesto.Location = New System.Drawing.Point(303, 0)
        Me.lb_puesto.Name = "lb_puesto"
        Me.lb_puesto.Size = New System.Drawing.Size(145, 20)
        Me.lb_puesto.TabIndex = 10
        Me.lb_puesto.Text = "Puesto"
        Me.lb_puesto.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'tb_rama
        '
        Me.tb_rama.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_rama.Enabled = False
        Me.tb_rama.Location = New System.Drawing.Point(3, 23)
        Me.tb_rama.Name = "tb_rama"
        Me.tb_rama.Size = New System.Drawing.Size(144, 20)
        Me.tb_rama.TabIndex = 14
        '
        'lb_tc
        '
        Me.lb_tc.AutoSize = True
        Me.lb_tc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_tc.Location = New System.Drawing.Point(224, 70)
        Me.lb_tc.Name = "lb_tc"
        Me.lb_tc.Size = New System.Drawing.Size(31, 25)
        Me.lb_tc.TabIndex = 10
        Me.lb_tc.Text = "TC"
        Me.lb_tc.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lb_categoria
        '
        Me.lb_categoria.AutoSize = True
        Me.lb_categoria.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_categoria.Location = New System.Drawing.Point(86, 70)
        Me.lb_categoria.Name = "lb_categoria"
        Me.lb_categoria.Size = New System.Drawing.Size(95, 25)
        Me.lb_categoria.TabIndex = 8
        Me.lb_categoria.Text = "Categoría (Puesto)"
        Me.lb_categoria.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'dtp_f_baja
        '
        Me.dtp_f_baja.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_f_baja.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_f_baja.Location = New System.Drawing.Point(3, 98)
        Me.dtp_f_baja.Name = "dtp_f_baja"
        Me.dtp_f_baja.Size = New System.Drawing.Size(77, 20)
        Me.dtp_f_baja.TabIndex = 4
        '
        'lb_f_baja
        '
        Me.lb_f_baja.AutoSize = True
        Me.lb_f_baja.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_f_baja.Location = New System.Drawing.Point(3, 70)
        Me.lb_f_baja.Name = "lb_f_baja"
        Me.lb_f_baja.Size = New System.Drawing.Size(77, 25)
        Me.lb_f_baja.TabIndex = 7
        Me.lb_f_baja.Text = "Fecha Real Baja"
        Me.lb_f_baja.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lb_f_fin_contrato
        '
        Me.lb_f_fin_contrato.AutoSize = True
        Me.lb_f_fin_contrato.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_f_fin_contrato.Location = New System.Drawing.Point(261, 70)
        Me.lb_f_fin_contrato.Name = "lb_f_fin_contrato"
        Me.lb_f_fin_contrato.Size = New System.Drawing.Size(95, 25)
        Me.lb_f_fin_contrato.TabIndex = 11
        Me.lb_f_fin_contrato.Text = "Fin Contrato"
        Me.lb_f_fin_contrato.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'gb_observaciones
        '
        Me.tlp_datos_baja.SetColumnSpan(Me.gb_observaciones, 3)
        Me.gb_observaciones.Controls.Add(Me.tb_observaciones)
        Me.gb_observaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_observaciones.Location = New System.Drawing.Point(224, 128)
        Me.gb_observaciones.Name = "gb_observaciones"
        Me.gb_observaciones.Size = New System.Drawing.Size(236, 64)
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
        Me.tb_observaciones.Size = New System.Drawing.Size(230, 45)
        Me.tb_observaciones.TabIndex = 10
        '
        'bt_solicitar_baja
        '
        Me.bt_solicitar_baja.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_solicitar_baja.Enabled = False
        Me.bt_solicitar_baja.Location = New System.Drawing.Point(3, 3)
        Me.bt_solicitar_baja.Name = "bt_solicitar_baja"
        Me.bt_solicitar_baja.Size = New System.Drawing.Size(100, 24)
        Me.bt_solicitar_baja.TabIndex = 21
        Me.bt_solicitar_baja.Text = "Solicitar Baja"
        Me.ToolTip1.SetToolTip(Me.bt_solicitar_baja, "Solicitar VºBº")
        Me.bt_solicitar_baja.UseVisualStyleBackColor = True
        '
        'gb_datos_personales
        '
        Me.tlp_bajas.SetColumnSpan(Me.gb_datos_personales, 3)
        Me.gb_datos_personales.Controls.Add(Me.tlp_datos_personales)
        Me.gb_datos_personales.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_datos_personales.Location = New System.Drawing.Point(593, 3)
        Me.gb_datos_personales.Name = "gb_datos_personales"
        Me.gb_datos_personales.Size = New System.Drawing.Size(348, 134)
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
        Me.tlp_datos_personales.Controls.Add(Me.tb_naf, 1, 3)
        Me.tlp_datos_personales.Controls.Add(Me.tb_nombre_empleado, 1, 1)
        Me.tlp_datos_personales.Controls.Add(Me.tb_codigo_empleado, 0, 1)
        Me.tlp_datos_personales.Controls.Add(Me.tb_nif, 0, 3)
        Me.tlp_datos_personales.Controls.Add(Me.lb_naf, 1, 2)
        Me.tlp_datos_personales.Controls.Add(Me.lb_cod_empleado, 0, 0)
        Me.tlp_datos_personales.Controls.Add(Me.lb_nombre_empleado, 1, 0)
        Me.tlp_datos_personales.Controls.Add(Me.lb_nif, 0, 2)
        Me.tlp_datos_personales.Controls.Add(Me.lb_f_nacimiento, 2, 2)
        Me.tlp_datos_personales.Controls.Add(Me.dtp_f_nacimiento, 2, 3)
        Me.tlp_datos_personales.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_datos_personales.Location = New System.Drawing.Point(3, 16)
        Me.tlp_datos_personales.Name = "tlp_datos_personales"
        Me.tlp_datos_personales.RowCount = 5
        Me.tlp_datos_personales.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlp_datos_personales.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlp_datos_personales.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlp_datos_personales.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlp_datos_personales.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_datos_personales.Size = New System.Drawing.Size(342, 115)
        Me.tlp_datos_personales.TabIndex = 0
        '
        'tb_naf
        '
        Me.tb_naf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_naf.Enabled = False
        Me.tb_naf.Location = New System.Drawing.Point(105, 83)
        Me.tb_naf.Name = "tb_naf"
        Me.tb_naf.Size = New System.Drawing.Size(113, 20)
        Me.tb_naf.TabIndex = 4
        '
        'tb_nombre_empleado
        '
        Me.tlp_datos_personales.SetColumnSpan(Me.tb_nombre_empleado, 2)
        Me.tb_nombre_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_nombre_empleado.Enabled = False
        Me.tb_nombre_empleado.Location = New System.Drawing.Point(105, 28)
        Me.tb_nombre_empleado.Name = "tb_nombre_empleado"
        Me.tb_nombre_empleado.Size = New System.Drawing.Size(234, 20)
        Me.tb_nombre_empleado.TabIndex = 2
        '
        'tb_codigo_empleado
        '
        Me.tb_codigo_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_codigo_empleado.Enabled = False
        Me.tb_codigo_empleado.Location = New System.Drawing.Point(3, 28)
        Me.tb_codigo_empleado.Name = "tb_codigo_empleado"
        Me.tb_codigo_empleado.Size = New System.Drawing.Size(96, 20)
        Me.tb_codigo_empleado.TabIndex = 1
        '
        'tb_nif
        '
        Me.tb_nif.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_nif.Enabled = False
        Me.tb_nif.Location = New System.Drawing.Point(3, 83)
        Me.tb_nif.Name = "tb_nif"
        Me.tb_nif.Size = New System.Drawing.Size(96, 20)
        Me.tb_nif.TabIndex = 3
        '
        'lb_naf
        '
        Me.lb_naf.AutoSize = True
        Me.lb_naf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_naf.Location = New System.Drawing.Point(105, 55)
        Me.lb_naf.Name = "lb_naf"
        Me.lb_naf.Size = New System.Drawing.Size(113, 25)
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
        Me.lb_cod_empleado.Size = New System.Drawing.Size(96, 25)
        Me.lb_cod_empleado.TabIndex = 1
        Me.lb_cod_empleado.Text = "Código Empleado"
        Me.lb_cod_empleado.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lb_nombre_empleado
        '
        Me.lb_nombre_empleado.AutoSize = True
        Me.lb_nombre_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_nombre_empleado.Location = New System.Drawing.Point(105, 0)
        Me.lb_nombre_empleado.Name = "lb_nombre_empleado"
        Me.lb_nombre_empleado.Size = New System.Drawing.Size(113, 25)
        Me.lb_nombre_empleado.TabIndex = 2
        Me.lb_nombre_empleado.Text = "Nombre Empleado"
        Me.lb_nombre_empleado.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lb_nif
        '
        Me.lb_nif.AutoSize = True
        Me.lb_nif.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_nif.Location = New System.Drawing.Point(3, 55)
        Me.lb_nif.Name = "lb_nif"
        Me.lb_nif.Size = New System.Drawing.Size(96, 25)
        Me.lb_nif.TabIndex = 4
        Me.lb_nif.Text = "NIF / NIE"
        Me.lb_nif.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lb_f_nacimiento
        '
        Me.lb_f_nacimiento.AutoSize = True
        Me.lb_f_nacimiento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_f_nacimiento.Location = New System.Drawing.Point(224, 55)
        Me.lb_f_nacimiento.Name = "lb_f_nacimiento"
        Me.lb_f_nacimiento.Size = New System.Drawing.Size(115, 25)
        Me.lb_f_nacimiento.TabIndex = 3
        Me.lb_f_nacimiento.Text = "Fecha Nacimiento"
        Me.lb_f_nacimiento.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'dtp_f_nacimiento
        '
        Me.dtp_f_nacimiento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_f_nacimiento.Enabled = False
        Me.dtp_f_nacimiento.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_f_nacimiento.Location = New System.Drawing.Point(224, 83)
        Me.dtp_f_nacimiento.Name = "dtp_f_nacimiento"
        Me.dtp_f_nacimiento.Size = New System.Drawing.Size(115, 20)
        Me.dtp_f_nacimiento.TabIndex = 5
        '
        'gb_datos_baja
        '
        Me.tlp_bajas.SetColumnSpan(Me.gb_datos_baja, 4)
        Me.gb_datos_baja.Controls.Add(Me.tlp_datos_baja)
        Me.gb_datos_baja.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_datos_baja.Location = New System.Drawing.Point(947, 3)
        Me.gb_datos_baja.Name = "gb_datos_baja"
        Me.tlp_bajas.SetRowSpan(Me.gb_datos_baja, 2)
        Me.gb_datos_baja.Size = New System.Drawing.Size(469, 214)
        Me.gb_datos_baja.TabIndex = 14
        Me.gb_datos_baja.TabStop = False
        Me.gb_datos_baja.Text = "Datos Baja"
        '
        'gb_buscar_empleado
        '
        Me.tlp_bajas.SetColumnSpan(Me.gb_buscar_empleado, 2)
        Me.gb_buscar_empleado.Controls.Add(Me.tlp_buscar_empleado)
        Me.gb_buscar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_buscar_empleado.Location = New System.Drawing.Point(357, 3)
        Me.gb_buscar_empleado.Name = "gb_buscar_empleado"
        Me.gb_buscar_empleado.Size = New System.Drawing.Size(230, 134)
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
        Me.tlp_buscar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_buscar_empleado.Location = New System.Drawing.Point(3, 16)
        Me.tlp_buscar_empleado.Name = "tlp_buscar_empleado"
        Me.tlp_buscar_empleado.RowCount = 3
        Me.tlp_buscar_empleado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlp_buscar_empleado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlp_buscar_empleado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_buscar_empleado.Size = New System.Drawing.Size(224, 115)
        Me.tlp_buscar_empleado.TabIndex = 0
        '
        'tb_buscar_empleado
        '
        Me.tb_buscar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_buscar_empleado.Location = New System.Drawing.Point(3, 3)
        Me.tb_buscar_empleado.Name = "tb_buscar_empleado"
        Me.tb_buscar_empleado.Size = New System.Drawing.Size(178, 20)
        Me.tb_buscar_empleado.TabIndex = 0
        '
        'lbx_buscar_empleado
        '
        Me.lbx_buscar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbx_buscar_empleado.FormattingEnabled = True
        Me.lbx_buscar_empleado.Location = New System.Drawing.Point(3, 33)
        Me.lbx_buscar_empleado.Name = "lbx_buscar_empleado"
        Me.tlp_buscar_empleado.SetRowSpan(Me.lbx_buscar_empleado, 2)
        Me.lbx_buscar_empleado.Size = New System.Drawing.Size(178, 79)
        Me.lbx_buscar_empleado.TabIndex = 1
        Me.lbx_buscar_empleado.Visible = False
        '
        'bt_seleccionar_empleado
        '
        Me.bt_seleccionar_empleado.BackgroundImage = My.Resources.Resources.play
        Me.bt_seleccionar_empleado.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_seleccionar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_seleccionar_empleado.Location = New System.Drawing.Point(184, 0)
        Me.bt_seleccionar_empleado.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_seleccionar_empleado.Name = "bt_seleccionar_empleado"
        Me.bt_seleccionar_empleado.Size = New System.Drawing.Size(40, 30)
        Me.bt_seleccionar_empleado.TabIndex = 2
        Me.bt_seleccionar_empleado.UseVisualStyleBackColor = True
        '
        'bt_enviar_gestoria
        '
        Me.bt_enviar_gestoria.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_enviar_gestoria.Enabled = False
        Me.bt_enviar_gestoria.Location = New System.Drawing.Point(3, 3)
        Me.bt_enviar_gestoria.Name = "bt_enviar_gestoria"
        Me.bt_enviar_gestoria.Size = New System.Drawing.Size(101, 21)
        Me.bt_enviar_gestoria.TabIndex = 30
        Me.bt_enviar_gestoria.Text = "Enviar Gestoría"
        Me.bt_enviar_gestoria.UseVisualStyleBackColor = True
        '
        'gb_gestor_central
        '
        Me.tlp_solicitud_baja.SetColumnSpan(Me.gb_gestor_central, 4)
        Me.gb_gestor_central.Controls.Add(Me.tlp_gestion_central)
        Me.gb_gestor_central.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_gestor_central.Location = New System.Drawing.Point(3, 263)
        Me.gb_gestor_central.Name = "gb_gestor_central"
        Me.gb_gestor_central.Size = New System.Drawing.Size(336, 69)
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
        Me.tlp_gestion_central.Controls.Add(Me.bt_enviar_gestoria, 0, 0)
        Me.tlp_gestion_central.Controls.Add(Me.bt_solicitud_tramitada, 3, 0)
        Me.tlp_gestion_central.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_gestion_central.Location = New System.Drawing.Point(3, 16)
        Me.tlp_gestion_central.Name = "tlp_gestion_central"
        Me.tlp_gestion_central.RowCount = 2
        Me.tlp_gestion_central.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 55.0!))
        Me.tlp_gestion_central.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 45.0!))
        Me.tlp_gestion_central.Size = New System.Drawing.Size(330, 50)
        Me.tlp_gestion_central.TabIndex = 0
        '
        'bt_solicitud_tramitada
        '
        Me.bt_solicitud_tramitada.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_solicitud_tramitada.Enabled = False
        Me.bt_solicitud_tramitada.Location = New System.Drawing.Point(250, 3)
        Me.bt_solicitud_tramitada.Name = "bt_solicitud_tramitada"
        Me.tlp_gestion_central.SetRowSpan(Me.bt_solicitud_tramitada, 2)
        Me.bt_solicitud_tramitada.Size = New System.Drawing.Size(77, 44)
        Me.bt_solicitud_tramitada.TabIndex = 29
        Me.bt_solicitud_tramitada.Text = "Tramitada"
        Me.bt_solicitud_tramitada.UseVisualStyleBackColor = True
        '
        'lbx_centro_cotizacion
        '
        Me.lbx_centro_cotizacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbx_centro_cotizacion.FormattingEnabled = True
        Me.lbx_centro_cotizacion.Location = New System.Drawing.Point(3, 33)
        Me.lbx_centro_cotizacion.Name = "lbx_centro_cotizacion"
        Me.lbx_centro_cotizacion.Size = New System.Drawing.Size(142, 59)
        Me.lbx_centro_cotizacion.TabIndex = 2
        Me.lbx_centro_cotizacion.Visible = False
        '
        'tb_centro_cotizacion
        '
        Me.tb_centro_cotizacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_centro_cotizacion.Location = New System.Drawing.Point(3, 3)
        Me.tb_centro_cotizacion.Name = "tb_centro_cotizacion"
        Me.tb_centro_cotizacion.Size = New System.Drawing.Size(142, 20)
        Me.tb_centro_cotizacion.TabIndex = 1
        '
        'tb_id_centro_cotizacion
        '
        Me.tb_id_centro_cotizacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_id_centro_cotizacion.Enabled = False
        Me.tb_id_centro_cotizacion.Location = New System.Drawing.Point(299, 3)
        Me.tb_id_centro_cotizacion.Name = "tb_id_centro_cotizacion"
        Me.tb_id_centro_cotizacion.Size = New System.Drawing.Size(28, 20)
        Me.tb_id_centro_cotizacion.TabIndex = 3
        '
        'gb_cuenta_cotizacion
        '
        Me.tlp_solicitud_baja.SetColumnSpan(Me.gb_cuenta_cotizacion, 4)
        Me.gb_cuenta_cotizacion.Controls.Add(Me.tlp_cuenta_cotizacion)
        Me.gb_cuenta_cotizacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_cuenta_cotizacion.Location = New System.Drawing.Point(3, 88)
        Me.gb_cuenta_cotizacion.Name = "gb_cuenta_cotizacion"
        Me.tlp_solicitud_baja.SetRowSpan(Me.gb_cuenta_cotizacion, 2)
        Me.gb_cuenta_cotizacion.Size = New System.Drawing.Size(336, 114)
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
        Me.tlp_cuenta_cotizacion.Size = New System.Drawing.Size(330, 95)
        Me.tlp_cuenta_cotizacion.TabIndex = 0
        '
        'bt_eliminar_solicitud
        '
        Me.bt_eliminar_solicitud.BackgroundImage = My.Resources.Resources.menos1
        Me.bt_eliminar_solicitud.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_eliminar_solicitud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_eliminar_solicitud.Location = New System.Drawing.Point(299, 33)
        Me.bt_eliminar_solicitud.Name = "bt_eliminar_solicitud"
        Me.bt_eliminar_solicitud.Size = New System.Drawing.Size(28, 59)
        Me.bt_eliminar_solicitud.TabIndex = 27
        Me.bt_eliminar_solicitud.UseVisualStyleBackColor = True
        '
        'tb_ccc
        '
        Me.tb_ccc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_ccc.Enabled = False
        Me.tb_ccc.Location = New System.Drawing.Point(151, 3)
        Me.tb_ccc.Name = "tb_ccc"
        Me.tb_ccc.Size = New System.Drawing.Size(142, 20)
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
        Me.tlp_buscar_delegacion.Size = New System.Drawing.Size(148, 95)
        Me.tlp_buscar_delegacion.TabIndex = 4
        '
        'bt_nueva_solicitud
        '
        Me.bt_nueva_solicitud.BackgroundImage = My.Resources.Resources.mas1
        Me.bt_nueva_solicitud.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_nueva_solicitud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_nueva_solicitud.Location = New System.Drawing.Point(151, 33)
        Me.bt_nueva_solicitud.Name = "bt_nueva_solicitud"
        Me.bt_nueva_solicitud.Size = New System.Drawing.Size(142, 59)
        Me.bt_nueva_solicitud.TabIndex = 24
        Me.bt_nueva_solicitud.UseVisualStyleBackColor = True
        '
        'tlp_solicitud_baja
        '
        Me.tlp_solicitud_baja.ColumnCount = 4
        Me.tlp_solicitud_baja.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_solicitud_baja.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_solicitud_baja.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_solicitud_baja.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_solicitud_baja.Controls.Add(Me.bt_actualizar_solicitud, 3, 3)
        Me.tlp_solicitud_baja.Controls.Add(Me.gb_cuenta_cotizacion, 0, 1)
        Me.tlp_solicitud_baja.Controls.Add(Me.gb_gestor_central, 0, 4)
        Me.tlp_solicitud_baja.Controls.Add(Me.gb_adminstrativa, 0, 3)
        Me.tlp_solicitud_baja.Controls.Add(Me.gb_datos_solicitud, 0, 0)
        Me.tlp_solicitud_baja.Controls.Add(Me.dtg_solicitudes, 0, 5)
        Me.tlp_solicitud_baja.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_solicitud_baja.Location = New System.Drawing.Point(3, 16)
        Me.tlp_solicitud_baja.Name = "tlp_solicitud_baja"
        Me.tlp_solicitud_baja.RowCount = 10
        Me.tlp_solicitud_baja.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 85.0!))
        Me.tlp_solicitud_baja.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 85.0!))
        Me.tlp_solicitud_baja.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.tlp_solicitud_baja.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 55.0!))
        Me.tlp_solicitud_baja.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.tlp_solicitud_baja.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_solicitud_baja.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_solicitud_baja.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_solicitud_baja.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_solicitud_baja.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_solicitud_baja.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_solicitud_baja.Size = New System.Drawing.Size(342, 677)
        Me.tlp_solicitud_baja.TabIndex = 0
        '
        'bt_actualizar_solicitud
        '
        Me.bt_actualizar_solicitud.BackgroundImage = My.Resources.Resources.actualizar1
        Me.bt_actualizar_solicitud.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_actualizar_solicitud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_actualizar_solicitud.Location = New System.Drawing.Point(258, 208)
        Me.bt_actualizar_solicitud.Name = "bt_actualizar_solicitud"
        Me.bt_actualizar_solicitud.Size = New System.Drawing.Size(81, 49)
        Me.bt_actualizar_solicitud.TabIndex = 34
        Me.bt_actualizar_solicitud.UseVisualStyleBackColor = True
        '
        'gb_adminstrativa
        '
        Me.tlp_solicitud_baja.SetColumnSpan(Me.gb_adminstrativa, 3)
        Me.gb_adminstrativa.Controls.Add(Me.tlp_gestion_administrativa)
        Me.gb_adminstrativa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_adminstrativa.Location = New System.Drawing.Point(3, 208)
        Me.gb_adminstrativa.Name = "gb_adminstrativa"
        Me.gb_adminstrativa.Size = New System.Drawing.Size(249, 49)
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
        Me.tlp_gestion_administrativa.Controls.Add(Me.bt_solicitar_baja, 0, 0)
        Me.tlp_gestion_administrativa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_gestion_administrativa.Location = New System.Drawing.Point(3, 16)
        Me.tlp_gestion_administrativa.Name = "tlp_gestion_administrativa"
        Me.tlp_gestion_administrativa.RowCount = 1
        Me.tlp_gestion_administrativa.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_gestion_administrativa.Size = New System.Drawing.Size(243, 30)
        Me.tlp_gestion_administrativa.TabIndex = 0
        '
        'gb_datos_solicitud
        '
        Me.tlp_solicitud_baja.SetColumnSpan(Me.gb_datos_solicitud, 4)
        Me.gb_datos_solicitud.Controls.Add(Me.tlp_datos_solicitud)
        Me.gb_datos_solicitud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_datos_solicitud.Location = New System.Drawing.Point(3, 3)
        Me.gb_datos_solicitud.Name = "gb_datos_solicitud"
        Me.gb_datos_solicitud.Size = New System.Drawing.Size(336, 79)
        Me.gb_datos_solicitud.TabIndex = 29
        Me.gb_datos_solicitud.TabStop = False
        Me.gb_datos_solicitud.Text = "Solicitud de baja"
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
        Me.tlp_datos_solicitud.Size = New System.Drawing.Size(330, 60)
        Me.tlp_datos_solicitud.TabIndex = 0
        '
        'tb_estado
        '
        Me.tb_estado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_estado.Enabled = False
        Me.tb_estado.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_estado.Location = New System.Drawing.Point(222, 33)
        Me.tb_estado.Name = "tb_estado"
        Me.tb_estado.Size = New System.Drawing.Size(105, 24)
        Me.tb_estado.TabIndex = 20
        Me.tb_estado.Tag = "0"
        '
        'dtp_solicitud
        '
        Me.dtp_solicitud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_solicitud.Enabled = False
        Me.dtp_solicitud.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtp_solicitud.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_solicitud.Location = New System.Drawing.Point(122, 33)
        Me.dtp_solicitud.Name = "dtp_solicitud"
        Me.dtp_solicitud.Size = New System.Drawing.Size(94, 26)
        Me.dtp_solicitud.TabIndex = 19
        '
        'tb_codigo
        '
        Me.tb_codigo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_codigo.Enabled = False
        Me.tb_codigo.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_codigo.Location = New System.Drawing.Point(3, 33)
        Me.tb_codigo.Name = "tb_codigo"
        Me.tb_codigo.Size = New System.Drawing.Size(113, 24)
        Me.tb_codigo.TabIndex = 18
        Me.tb_codigo.Tag = "-1"
        '
        'tb_delegacion
        '
        Me.tb_delegacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_delegacion.Enabled = False
        Me.tb_delegacion.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_delegacion.Location = New System.Drawing.Point(222, 3)
        Me.tb_delegacion.Name = "tb_delegacion"
        Me.tb_delegacion.Size = New System.Drawing.Size(105, 26)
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
        Me.tb_empleado.Size = New System.Drawing.Size(213, 26)
        Me.tb_empleado.TabIndex = 16
        '
        'bt_actualizar_empleado
        '
        Me.bt_actualizar_empleado.BackgroundImage = My.Resources.Resources.actualizar1
        Me.bt_actualizar_empleado.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_actualizar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_actualizar_empleado.Enabled = False
        Me.bt_actualizar_empleado.Location = New System.Drawing.Point(1301, 223)
        Me.bt_actualizar_empleado.Name = "bt_actualizar_empleado"
        Me.bt_actualizar_empleado.Size = New System.Drawing.Size(115, 94)
        Me.bt_actualizar_empleado.TabIndex = 27
        Me.bt_actualizar_empleado.UseVisualStyleBackColor = True
        '
        'bt_eliminar_empleado
        '
        Me.bt_eliminar_empleado.BackgroundImage = My.Resources.Resources.menos1
        Me.bt_eliminar_empleado.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_eliminar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_eliminar_empleado.Enabled = False
        Me.bt_eliminar_empleado.Location = New System.Drawing.Point(1183, 223)
        Me.bt_eliminar_empleado.Name = "bt_eliminar_empleado"
        Me.bt_eliminar_empleado.Size = New System.Drawing.Size(112, 94)
        Me.bt_eliminar_empleado.TabIndex = 26
        Me.bt_eliminar_empleado.UseVisualStyleBackColor = True
        '
        'bt_añadir_empleado
        '
        Me.bt_añadir_empleado.BackgroundImage = My.Resources.Resources.mas1
        Me.bt_añadir_empleado.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_añadir_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_añadir_empleado.Enabled = False
        Me.bt_añadir_empleado.Location = New System.Drawing.Point(1065, 223)
        Me.bt_añadir_empleado.Name = "bt_añadir_empleado"
        Me.bt_añadir_empleado.Size = New System.Drawing.Size(112, 94)
        Me.bt_añadir_empleado.TabIndex = 25
        Me.bt_añadir_empleado.UseVisualStyleBackColor = True
        '
        'dtg_empleados
        '
        Me.dtg_empleados.AllowUserToAddRows = False
        Me.dtg_empleados.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.dtg_empleados.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.tlp_bajas.SetColumnSpan(Me.dtg_empleados, 9)
        Me.dtg_empleados.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtg_empleados.Location = New System.Drawing.Point(357, 323)
        Me.dtg_empleados.Name = "dtg_empleados"
        Me.dtg_empleados.ReadOnly = True
        Me.tlp_bajas.SetRowSpan(Me.dtg_empleados, 8)
        Me.dtg_empleados.Size = New System.Drawing.Size(1059, 376)
        Me.dtg_empleados.TabIndex = 24
        '
        'gb_solicitud_baja
        '
        Me.tlp_bajas.SetColumnSpan(Me.gb_solicitud_baja, 3)
        Me.gb_solicitud_baja.Controls.Add(Me.tlp_solicitud_baja)
        Me.gb_solicitud_baja.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_solicitud_baja.Location = New System.Drawing.Point(3, 3)
        Me.gb_solicitud_baja.Name = "gb_solicitud_baja"
        Me.tlp_bajas.SetRowSpan(Me.gb_solicitud_baja, 11)
        Me.gb_solicitud_baja.Size = New System.Drawing.Size(348, 696)
        Me.gb_solicitud_baja.TabIndex = 17
        Me.gb_solicitud_baja.TabStop = False
        Me.gb_solicitud_baja.Text = "Solicitud de Baja"
        '
        'tlp_bajas
        '
        Me.tlp_bajas.ColumnCount = 12
        Me.tlp_bajas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_bajas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_bajas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_bajas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_bajas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_bajas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_bajas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_bajas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_bajas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_bajas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_bajas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_bajas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333332!))
        Me.tlp_bajas.Controls.Add(Me.gb_log, 6, 2)
        Me.tlp_bajas.Controls.Add(Me.bt_anular_baja, 8, 2)
        Me.tlp_bajas.Controls.Add(Me.bt_actualizar_empleado, 11, 2)
        Me.tlp_bajas.Controls.Add(Me.bt_eliminar_empleado, 10, 2)
        Me.tlp_bajas.Controls.Add(Me.bt_añadir_empleado, 9, 2)
        Me.tlp_bajas.Controls.Add(Me.dtg_empleados, 0, 3)
        Me.tlp_bajas.Controls.Add(Me.gb_solicitud_baja, 0, 0)
        Me.tlp_bajas.Controls.Add(Me.gb_datos_baja, 8, 0)
        Me.tlp_bajas.Controls.Add(Me.gb_datos_personales, 5, 0)
        Me.tlp_bajas.Controls.Add(Me.gb_buscar_empleado, 3, 0)
        Me.tlp_bajas.Controls.Add(Me.gb_otros_destinatarios, 3, 2)
        Me.tlp_bajas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_bajas.Location = New System.Drawing.Point(0, 0)
        Me.tlp_bajas.Name = "tlp_bajas"
        Me.tlp_bajas.RowCount = 11
        Me.tlp_bajas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 140.0!))
        Me.tlp_bajas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.tlp_bajas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tlp_bajas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlp_bajas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlp_bajas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlp_bajas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlp_bajas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlp_bajas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlp_bajas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlp_bajas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlp_bajas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_bajas.Size = New System.Drawing.Size(1419, 702)
        Me.tlp_bajas.TabIndex = 1
        '
        'bt_anular_baja
        '
        Me.bt_anular_baja.BackgroundImage = My.Resources.Resources.cancelar
        Me.bt_anular_baja.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_anular_baja.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_anular_baja.Enabled = False
        Me.bt_anular_baja.Location = New System.Drawing.Point(947, 223)
        Me.bt_anular_baja.Name = "bt_anular_baja"
        Me.bt_anular_baja.Size = New System.Drawing.Size(112, 94)
        Me.bt_anular_baja.TabIndex = 29
        Me.bt_anular_baja.UseVisualStyleBackColor = True
        '
        'gb_otros_destinatarios
        '
        Me.tlp_bajas.SetColumnSpan(Me.gb_otros_destinatarios, 3)
        Me.gb_otros_destinatarios.Controls.Add(Me.tlp_concopia)
        Me.gb_otros_destinatarios.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_otros_destinatarios.Location = New System.Drawing.Point(357, 223)
        Me.gb_otros_destinatarios.Name = "gb_otros_destinatarios"
        Me.gb_otros_destinatarios.Size = New System.Drawing.Size(348, 94)
        Me.gb_otros_destinatarios.TabIndex = 30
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
        Me.tlp_concopia.Size = New System.Drawing.Size(342, 75)
        Me.tlp_concopia.TabIndex = 2
        '
        'bt_anadir_concopia
        '
        Me.bt_anadir_concopia.BackgroundImage = My.Resources.Resources.mas1
        Me.bt_anadir_concopia.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_anadir_concopia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_anadir_concopia.Location = New System.Drawing.Point(309, 3)
        Me.bt_anadir_concopia.Name = "bt_anadir_concopia"
        Me.bt_anadir_concopia.Size = New System.Drawing.Size(30, 18)
        Me.bt_anadir_concopia.TabIndex = 4
        Me.bt_anadir_concopia.UseVisualStyleBackColor = True
        '
        'lb_concopia
        '
        Me.lb_concopia.AutoSize = True
        Me.lb_concopia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_concopia.Location = New System.Drawing.Point(3, 0)
        Me.lb_concopia.Name = "lb_concopia"
        Me.lb_concopia.Size = New System.Drawing.Size(28, 24)
        Me.lb_concopia.TabIndex = 0
        Me.lb_concopia.Text = "C/C..."
        Me.lb_concopia.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tb_concopia
        '
        Me.tlp_concopia.SetColumnSpan(Me.tb_concopia, 2)
        Me.tb_concopia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_concopia.Location = New System.Drawing.Point(37, 3)
        Me.tb_concopia.Name = "tb_concopia"
        Me.tb_concopia.Size = New System.Drawing.Size(266, 20)
        Me.tb_concopia.TabIndex = 3
        Me.tb_concopia.Text = "@empresa.example"
        '
        'gb_log
        '
        Me.tlp_bajas.SetColumnSpan(Me.gb_log, 2)
        Me.gb_log.Controls.Add(Me.flp_log)
        Me.gb_log.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_log.Location = New System.Drawing.Point(711, 223)
        Me.gb_log.Name = "gb_log"
        Me.gb_log.Size = New System.Drawing.Size(230, 94)
        Me.gb_log.TabIndex = 32
        Me.gb_log.TabStop = False
        Me.gb_log.Text = "log"
        '
        'flp_log
        '
        Me.flp_log.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flp_log.Location = New System.Drawing.Point(3, 16)
        Me.flp_log.Name = "flp_log"
        Me.flp_log.Size = New System.Drawing.Size(224, 75)
        Me.flp_log.TabIndex = 0
        '
        'Baja
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1419, 702)
        Me.Controls.Add(Me.tlp_bajas)
        Me.Name = "Baja"
        Me.Text = "Baja"
        CType(Me.dtg_solicitudes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlp_datos_baja.ResumeLayout(False)
        Me.tlp_datos_baja.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.gb_puesto.ResumeLayout(False)
        Me.tlp_puesto_solvirel.ResumeLayout(False)
        Me.tlp_puesto_solvirel.PerformLayout()
        Me.gb_observaciones.ResumeLayout(False)
        Me.gb_observaciones.PerformLayout()
        Me.gb_datos_personales.ResumeLayout(False)
        Me.tlp_datos_personales.ResumeLayout(False)
        Me.tlp_datos_personales.PerformLayout()
        Me.gb_datos_baja.ResumeLayout(False)
        Me.gb_buscar_empleado.ResumeLayout(False)
        Me.tlp_buscar_empleado.ResumeLayout(False)
        Me.tlp_buscar_empleado.PerformLayout()
        Me.gb_gestor_central.ResumeLayout(False)
        Me.tlp_gestion_central.ResumeLayout(False)
        Me.gb_cuenta_cotizacion.ResumeLayout(False)
        Me.tlp_cuenta_cotizacion.ResumeLayout(False)
        Me.tlp_cuenta_cotizacion.PerformLayout()
        Me.tlp_buscar_delegacion.ResumeLayout(False)
        Me.tlp_buscar_delegacion.PerformLayout()
        Me.tlp_solicitud_baja.ResumeLayout(False)
        Me.gb_adminstrativa.ResumeLayout(False)
        Me.tlp_gestion_administrativa.ResumeLayout(False)
        Me.gb_datos_solicitud.ResumeLayout(False)
        Me.tlp_datos_solicitud.ResumeLayout(False)
        Me.tlp_datos_solicitud.PerformLayout()
        CType(Me.dtg_empleados, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb_solicitud_baja.ResumeLayout(False)
        Me.tlp_bajas.ResumeLayout(False)
        Me.gb_otros_destinatarios.ResumeLayout(False)
        Me.tlp_concopia.ResumeLayout(False)
        Me.tlp_concopia.PerformLayout()
        Me.gb_log.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
