Partial Class empleados_para_proceso
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tlp_empleados_procesos = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_reserva = New System.Windows.Forms.Button()
        Me.bt_mover_empleado = New System.Windows.Forms.Button()
        Me.bt_zona = New System.Windows.Forms.Button()
        Me.bt_incorporado = New System.Windows.Forms.Button()
        Me.bt_fin = New System.Windows.Forms.Button()
        Me.bt_inicio = New System.Windows.Forms.Button()
        Me.bt_pendiente = New System.Windows.Forms.Button()
        Me.bt_confirmado = New System.Windows.Forms.Button()
        Me.bt_no_disponible = New System.Windows.Forms.Button()
        Me.bt_baja = New System.Windows.Forms.Button()
        Me.gb_procesos_seleccion = New System.Windows.Forms.GroupBox()
        Me.tlp_procesos_seleccion = New System.Windows.Forms.TableLayoutPanel()
        Me.dtg_procesos_seleccion = New System.Windows.Forms.DataGridView()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lb_ver_observa = New System.Windows.Forms.Label()
        Me.gb_llamadas = New System.Windows.Forms.GroupBox()
        Me.tlp_llamadas = New System.Windows.Forms.TableLayoutPanel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtg_llamadas = New System.Windows.Forms.DataGridView()
        Me.gb_incidencias = New System.Windows.Forms.GroupBox()
        Me.tlp_incidencias = New System.Windows.Forms.TableLayoutPanel()
        Me.gb_no_contratar = New System.Windows.Forms.GroupBox()
        Me.lb_motivo_no_contratar = New System.Windows.Forms.Label()
        Me.gb_triple_a = New System.Windows.Forms.GroupBox()
        Me.lb_triple_a = New System.Windows.Forms.Label()
        Me.gb_ultima_incidencia = New System.Windows.Forms.GroupBox()
        Me.tlp_ultima_incidencia = New System.Windows.Forms.TableLayoutPanel()
        Me.lb_cuenta_incidencias = New System.Windows.Forms.Label()
        Me.lb_abierta_por = New System.Windows.Forms.Label()
        Me.lb_f_incidencia = New System.Windows.Forms.Label()
        Me.lb_centro_trabajo = New System.Windows.Forms.Label()
        Me.gb_historal_laboral = New System.Windows.Forms.GroupBox()
        Me.tlp_historial_laboral = New System.Windows.Forms.TableLayoutPanel()
        Me.gb_categoria = New System.Windows.Forms.GroupBox()
        Me.lb_categoria = New System.Windows.Forms.Label()
        Me.gb_ultimo_contrato = New System.Windows.Forms.GroupBox()
        Me.tlp_ultimo_contrato = New System.Windows.Forms.TableLayoutPanel()
        Me.lb_inicio_u_contrato = New System.Windows.Forms.Label()
        Me.lb_codigo_u_contrato = New System.Windows.Forms.Label()
        Me.lb_fin_u_contrato = New System.Windows.Forms.Label()
        Me.lb_centro_cotizacion_u_c = New System.Windows.Forms.Label()
        Me.gb_estado = New System.Windows.Forms.GroupBox()
        Me.lb_estado = New System.Windows.Forms.Label()
        Me.gb_buscar_empleado = New System.Windows.Forms.GroupBox()
        Me.tlp_buscar_empleado = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_añadir_a_listado = New System.Windows.Forms.Button()
        Me.tb_buscar_empleado = New System.Windows.Forms.TextBox()
        Me.lbx_buscar_empleado = New System.Windows.Forms.ListBox()
        Me.bt_seleccionar_empleado = New System.Windows.Forms.Button()
        Me.bt_limpiar_datos = New System.Windows.Forms.Button()
        Me.gb_observaciones = New System.Windows.Forms.GroupBox()
        Me.tlp_observaciones = New System.Windows.Forms.TableLayoutPanel()
        Me.dtg_observaciones = New System.Windows.Forms.DataGridView()
        Me.bt_modificar_observacion = New System.Windows.Forms.Button()
        Me.bt_eliminar_observacion = New System.Windows.Forms.Button()
        Me.bt_añadir_observacion = New System.Windows.Forms.Button()
        Me.bt_duplicar_observacion = New System.Windows.Forms.Button()
        Me.tb_observaciones = New System.Windows.Forms.TextBox()
        Me.chk_observacion_general = New System.Windows.Forms.CheckBox()
        Me.tlp_vencimiento_observ = New System.Windows.Forms.TableLayoutPanel()
        Me.dtp_vencimiento_observ = New System.Windows.Forms.DateTimePicker()
        Me.chk_vencimiento_observ = New System.Windows.Forms.CheckBox()
        Me.gb_estructura_observ = New System.Windows.Forms.GroupBox()
        Me.bt_estructura_observ = New System.Windows.Forms.Button()
        Me.gb_capitulo_turno = New System.Windows.Forms.GroupBox()
        Me.bt_capitulo_turno_observ = New System.Windows.Forms.Button()
        Me.gb_subcapitulo_observ = New System.Windows.Forms.GroupBox()
        Me.bt_subcapitulo_observ = New System.Windows.Forms.Button()
        Me.gb_categoria_observ = New System.Windows.Forms.GroupBox()
        Me.bt_categoria_observ = New System.Windows.Forms.Button()
        Me.gb_turno_observ = New System.Windows.Forms.GroupBox()
        Me.bt_turno_observ = New System.Windows.Forms.Button()
        Me.gb_puntuaciones = New System.Windows.Forms.GroupBox()
        Me.tlp_puntuaciones = New System.Windows.Forms.TableLayoutPanel()
        Me.gb_punt_maxima = New System.Windows.Forms.GroupBox()
        Me.lb_punt_maxima = New System.Windows.Forms.Label()
        Me.gb_punt_minima = New System.Windows.Forms.GroupBox()
        Me.lb_punt_minima = New System.Windows.Forms.Label()
        Me.gb_cuenta_puntuaciones = New System.Windows.Forms.GroupBox()
        Me.lb_cuenta = New System.Windows.Forms.Label()
        Me.gb_ultima_puntuacion = New System.Windows.Forms.GroupBox()
        Me.tlp_ultima_puntuacion = New System.Windows.Forms.TableLayoutPanel()
        Me.lb_f_ultima_puntuacion = New System.Windows.Forms.Label()
        Me.lb_ultima_puntuacion = New System.Windows.Forms.Label()
        Me.lb_ultimo_asunto = New System.Windows.Forms.Label()
        Me.lb_ultimo_puntuador = New System.Windows.Forms.Label()
        Me.gb_puntuacion_media = New System.Windows.Forms.GroupBox()
        Me.lb_punt_media = New System.Windows.Forms.Label()
        Me.BackgroundWorker_empleados = New System.ComponentModel.BackgroundWorker()
        Me.tlp_empleados_procesos.SuspendLayout()
        Me.gb_procesos_seleccion.SuspendLayout()
        Me.tlp_procesos_seleccion.SuspendLayout()
        CType(Me.dtg_procesos_seleccion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb_llamadas.SuspendLayout()
        Me.tlp_llamadas.SuspendLayout()
        CType(Me.dtg_llamadas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb_incidencias.SuspendLayout()
        Me.tlp_incidencias.SuspendLayout()
        Me.gb_no_contratar.SuspendLayout()
        Me.gb_triple_a.SuspendLayout()
        Me.gb_ultima_incidencia.SuspendLayout()
        Me.tlp_ultima_incidencia.SuspendLayout()
        Me.gb_historal_laboral.SuspendLayout()
        Me.tlp_historial_laboral.SuspendLayout()
        Me.gb_categoria.SuspendLayout()
        Me.gb_ultimo_contrato.SuspendLayout()
        Me.tlp_ultimo_contrato.SuspendLayout()
        Me.gb_estado.SuspendLayout()
        Me.gb_buscar_empleado.SuspendLayout()
        Me.tlp_buscar_empleado.SuspendLayout()
        Me.gb_observaciones.SuspendLayout()
        Me.tlp_observaciones.SuspendLayout()
        CType(Me.dtg_observaciones, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlp_vencimiento_observ.SuspendLayout()
        Me.gb_estructura_observ.SuspendLayout()
        Me.gb_capitulo_turno.SuspendLayout()
        Me.gb_subcapitulo_observ.SuspendLayout()
        Me.gb_categoria_observ.SuspendLayout()
        Me.gb_turno_observ.SuspendLayout()
        Me.gb_puntuaciones.SuspendLayout()
        Me.tlp_puntuaciones.SuspendLayout()
        Me.gb_punt_maxima.SuspendLayout()
        Me.gb_punt_minima.SuspendLayout()
        Me.gb_cuenta_puntuaciones.SuspendLayout()
        Me.gb_ultima_puntuacion.SuspendLayout()
        Me.tlp_ultima_puntuacion.SuspendLayout()
        Me.gb_puntuacion_media.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlp_empleados_procesos
        '
        Me.tlp_empleados_procesos.ColumnCount = 12
        Me.tlp_empleados_procesos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 9.677423!))
        Me.tlp_empleados_procesos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 9.677423!))
        Me.tlp_empleados_procesos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.064517!))
        Me.tlp_empleados_procesos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.064517!))
        Me.tlp_empleados_procesos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.064517!))
        Me.tlp_empleados_procesos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.064517!))
        Me.tlp_empleados_procesos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.064517!))
        Me.tlp_empleados_procesos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.064517!))
        Me.tlp_empleados_procesos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.064517!))
        Me.tlp_empleados_procesos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.064517!))
        Me.tlp_empleados_procesos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.064517!))
        Me.tlp_empleados_procesos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.064517!))
        Me.tlp_empleados_procesos.Controls.Add(Me.bt_reserva, 0, 10)
        Me.tlp_empleados_procesos.Controls.Add(Me.bt_mover_empleado, 0, 11)
        Me.tlp_empleados_procesos.Controls.Add(Me.bt_zona, 1, 6)
        Me.tlp_empleados_procesos.Controls.Add(Me.bt_incorporado, 1, 9)
        Me.tlp_empleados_procesos.Controls.Add(Me.bt_fin, 1, 8)
        Me.tlp_empleados_procesos.Controls.Add(Me.bt_inicio, 1, 7)
        Me.tlp_empleados_procesos.Controls.Add(Me.bt_pendiente, 0, 9)
        Me.tlp_empleados_procesos.Controls.Add(Me.bt_confirmado, 0, 8)
        Me.tlp_empleados_procesos.Controls.Add(Me.bt_no_disponible, 0, 7)
        Me.tlp_empleados_procesos.Controls.Add(Me.bt_baja, 0, 6)
        Me.tlp_empleados_procesos.Controls.Add(Me.gb_procesos_seleccion, 0, 2)
        Me.tlp_empleados_procesos.Controls.Add(Me.gb_llamadas, 5, 2)
        Me.tlp_empleados_procesos.Controls.Add(Me.gb_incidencias, 3, 0)
        Me.tlp_empleados_procesos.Controls.Add(Me.gb_historal_laboral, 6, 0)
        Me.tlp_empleados_procesos.Controls.Add(Me.gb_buscar_empleado, 0, 0)
        Me.tlp_empleados_procesos.Controls.Add(Me.gb_observaciones, 2, 6)
        Me.tlp_empleados_procesos.Controls.Add(Me.gb_puntuaciones, 9, 0)
        Me.tlp_empleados_procesos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_empleados_procesos.Location = New System.Drawing.Point(0, 0)
        Me.tlp_empleados_procesos.Name = "tlp_empleados_procesos"
        Me.tlp_empleados_procesos.RowCount = 12
        Me.tlp_empleados_procesos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 13.23529!))
        Me.tlp_empleados_procesos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 13.23529!))
        Me.tlp_empleados_procesos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.352941!))
        Me.tlp_empleados_procesos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.352941!))
        Me.tlp_empleados_procesos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.352941!))
        Me.tlp_empleados_procesos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.352941!))
        Me.tlp_empleados_procesos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.352941!))
        Me.tlp_empleados_procesos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.352941!))
        Me.tlp_empleados_procesos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.352941!))
        Me.tlp_empleados_procesos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.352941!))
        Me.tlp_empleados_procesos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.352941!))
        Me.tlp_empleados_procesos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.352941!))
        Me.tlp_empleados_procesos.Size = New System.Drawing.Size(945, 660)
        Me.tlp_empleados_procesos.TabIndex = 0
        '
        'bt_reserva
        '
        Me.bt_reserva.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_reserva.Location = New System.Drawing.Point(3, 561)
        Me.bt_reserva.Name = "bt_reserva"
        Me.bt_reserva.Size = New System.Drawing.Size(85, 42)
        Me.bt_reserva.TabIndex = 54
        Me.bt_reserva.Tag = "6"
        Me.bt_reserva.Text = "Reserva"
        Me.bt_reserva.UseVisualStyleBackColor = True
        '
        'bt_mover_empleado
        '
        Me.tlp_empleados_procesos.SetColumnSpan(Me.bt_mover_empleado, 2)
        Me.bt_mover_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_mover_empleado.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_mover_empleado.Location = New System.Drawing.Point(3, 609)
        Me.bt_mover_empleado.Name = "bt_mover_empleado"
        Me.bt_mover_empleado.Size = New System.Drawing.Size(176, 48)
        Me.bt_mover_empleado.TabIndex = 53
        Me.bt_mover_empleado.Text = "Mover Empleado"
        Me.bt_mover_empleado.UseVisualStyleBackColor = True
        '
        'bt_zona
        '
        Me.bt_zona.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_zona.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_zona.Location = New System.Drawing.Point(94, 369)
        Me.bt_zona.Name = "bt_zona"
        Me.bt_zona.Size = New System.Drawing.Size(85, 42)
        Me.bt_zona.TabIndex = 52
        Me.bt_zona.Tag = "3"
        Me.bt_zona.Text = "Comentarios Zona"
        Me.bt_zona.UseVisualStyleBackColor = True
        '
        'bt_incorporado
        '
        Me.bt_incorporado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_incorporado.Location = New System.Drawing.Point(94, 513)
        Me.bt_incorporado.Name = "bt_incorporado"
        Me.bt_incorporado.Size = New System.Drawing.Size(85, 42)
        Me.bt_incorporado.TabIndex = 49
        Me.bt_incorporado.Tag = "6"
        Me.bt_incorporado.Text = "Incorporado"
        Me.bt_incorporado.UseVisualStyleBackColor = True
        '
        'bt_fin
        '
        Me.bt_fin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_fin.Location = New System.Drawing.Point(94, 465)
        Me.bt_fin.Name = "bt_fin"
        Me.bt_fin.Size = New System.Drawing.Size(85, 42)
        Me.bt_fin.TabIndex = 48
        Me.bt_fin.Tag = "5"
        Me.bt_fin.Text = "Fin"
        Me.bt_fin.UseVisualStyleBackColor = True
        '
        'bt_inicio
        '
        Me.bt_inicio.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_inicio.Location = New System.Drawing.Point(94, 417)
        Me.bt_inicio.Name = "bt_inicio"
        Me.bt_inicio.Size = New System.Drawing.Size(85, 42)
        Me.bt_inicio.TabIndex = 47
        Me.bt_inicio.Tag = "4"
        Me.bt_inicio.Text = "Inicio"
        Me.bt_inicio.UseVisualStyleBackColor = True
        '
        'bt_pendiente
        '
        Me.bt_pendiente.BackColor = System.Drawing.Color.PaleTurquoise
        Me.bt_pendiente.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_pendiente.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_pendiente.ForeColor = System.Drawing.Color.DodgerBlue
        Me.bt_pendiente.Location = New System.Drawing.Point(3, 513)
        Me.bt_pendiente.Name = "bt_pendiente"
        Me.bt_pendiente.Size = New System.Drawing.Size(85, 42)
        Me.bt_pendiente.TabIndex = 46
        Me.bt_pendiente.Tag = "2"
        Me.bt_pendiente.Text = "Pendiente"
        Me.bt_pendiente.UseVisualStyleBackColor = False
        '
        'bt_confirmado
        '
        Me.bt_confirmado.BackColor = System.Drawing.Color.PaleGreen
        Me.bt_confirmado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_confirmado.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_confirmado.ForeColor = System.Drawing.Color.DarkGreen
        Me.bt_confirmado.Location = New System.Drawing.Point(3, 465)
        Me.bt_confirmado.Name = "bt_confirmado"
        Me.bt_confirmado.Size = New System.Drawing.Size(85, 42)
        Me.bt_confirmado.TabIndex = 45
        Me.bt_confirmado.Tag = "1"
        Me.bt_confirmado.Text = "Confirmado"
        Me.bt_confirmado.UseVisualStyleBackColor = False
        '
        'bt_no_disponible
        '
        Me.bt_no_disponible.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.bt_no_disponible.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_no_disponible.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_no_disponible.ForeColor = System.Drawing.Color.Goldenrod
        Me.bt_no_disponible.Location = New System.Drawing.Point(3, 417)
        Me.bt_no_disponible.Name = "bt_no_disponible"
        Me.bt_no_disponible.Size = New System.Drawing.Size(85, 42)
        Me.bt_no_disponible.TabIndex = 44
        Me.bt_no_disponible.Tag = "9"
        Me.bt_no_disponible.Text = "No Disponible"
        Me.bt_no_disponible.UseVisualStyleBackColor = False
        '
        'bt_baja
        '
        Me.bt_baja.BackColor = System.Drawing.Color.LightPink
        Me.bt_baja.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_baja.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_baja.ForeColor = System.Drawing.Color.DarkRed
        Me.bt_baja.Location = New System.Drawing.Point(3, 369)
        Me.bt_baja.Name = "bt_baja"
        Me.bt_baja.Size = New System.Drawing.Size(85, 42)
        Me.bt_baja.TabIndex = 32
        Me.bt_baja.Tag = "7"
        Me.bt_baja.Text = "Baja"
        Me.bt_baja.UseVisualStyleBackColor = False
        '
        'gb_procesos_seleccion
        '
        Me.tlp_empleados_procesos.SetColumnSpan(Me.gb_procesos_seleccion, 5)
        Me.gb_procesos_seleccion.Controls.Add(Me.tlp_procesos_seleccion)
        Me.gb_procesos_seleccion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_procesos_seleccion.Location = New System.Drawing.Point(3, 177)
        Me.gb_procesos_seleccion.Name = "gb_procesos_seleccion"
        Me.tlp_empleados_procesos.SetRowSpan(Me.gb_procesos_seleccion, 4)
        Me.gb_procesos_seleccion.Size = New System.Drawing.Size(404, 186)
        Me.gb_procesos_seleccion.TabIndex = 31
        Me.gb_procesos_seleccion.TabStop = False
        Me.gb_procesos_seleccion.Text = "Procesos Selección"
        '
        'tlp_procesos_seleccion
        '
        Me.tlp_procesos_seleccion.ColumnCount = 4
        Me.tlp_procesos_seleccion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_procesos_seleccion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_procesos_seleccion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_procesos_seleccion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_procesos_seleccion.Controls.Add(Me.dtg_procesos_seleccion, 0, 1)
        Me.tlp_procesos_seleccion.Controls.Add(Me.Label11, 1, 0)
        Me.tlp_procesos_seleccion.Controls.Add(Me.lb_ver_observa, 0, 0)
        Me.tlp_procesos_seleccion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_procesos_seleccion.Location = New System.Drawing.Point(3, 16)
        Me.tlp_procesos_seleccion.Name = "tlp_procesos_seleccion"
        Me.tlp_procesos_seleccion.RowCount = 4
        Me.tlp_procesos_seleccion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlp_procesos_seleccion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 27.77778!))
        Me.tlp_procesos_seleccion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 27.77778!))
        Me.tlp_procesos_seleccion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 27.77778!))
        Me.tlp_procesos_seleccion.Size = New System.Drawing.Size(398, 167)
        Me.tlp_procesos_seleccion.TabIndex = 0
        '
        'dtg_procesos_seleccion
        '
        Me.dtg_procesos_seleccion.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.tlp_procesos_seleccion.SetColumnSpan(Me.dtg_procesos_seleccion, 4)
        Me.dtg_procesos_seleccion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtg_procesos_seleccion.Location = New System.Drawing.Point(3, 30)
        Me.dtg_procesos_seleccion.Name = "dtg_procesos_seleccion"
        Me.tlp_procesos_seleccion.SetRowSpan(Me.dtg_procesos_seleccion, 3)
        Me.dtg_procesos_seleccion.Size = New System.Drawing.Size(392, 134)
        Me.dtg_procesos_seleccion.TabIndex = 3
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label11.Location = New System.Drawing.Point(102, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(93, 27)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "listado, inici, fin,categoria"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_ver_observa
        '
        Me.lb_ver_observa.AutoSize = True
        Me.lb_ver_observa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_ver_observa.Location = New System.Drawing.Point(3, 0)
        Me.lb_ver_observa.Name = "lb_ver_observa"
        Me.lb_ver_observa.Size = New System.Drawing.Size(93, 27)
        Me.lb_ver_observa.TabIndex = 1
        Me.lb_ver_observa.Text = "ver observaciones"
        Me.lb_ver_observa.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gb_llamadas
        '
        Me.tlp_empleados_procesos.SetColumnSpan(Me.gb_llamadas, 7)
        Me.gb_llamadas.Controls.Add(Me.tlp_llamadas)
        Me.gb_llamadas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_llamadas.Location = New System.Drawing.Point(413, 177)
        Me.gb_llamadas.Name = "gb_llamadas"
        Me.tlp_empleados_procesos.SetRowSpan(Me.gb_llamadas, 4)
        Me.gb_llamadas.Size = New System.Drawing.Size(529, 186)
        Me.gb_llamadas.TabIndex = 30
        Me.gb_llamadas.TabStop = False
        Me.gb_llamadas.Text = "Llamadas"
        '
        'tlp_llamadas
        '
        Me.tlp_llamadas.ColumnCount = 4
        Me.tlp_llamadas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_llamadas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_llamadas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_llamadas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_llamadas.Controls.Add(Me.Label8, 2, 0)
        Me.tlp_llamadas.Controls.Add(Me.Label7, 1, 0)
        Me.tlp_llamadas.Controls.Add(Me.Label1, 0, 0)
        Me.tlp_llamadas.Controls.Add(Me.dtg_llamadas, 0, 1)
        Me.tlp_llamadas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_llamadas.Location = New System.Drawing.Point(3, 16)
        Me.tlp_llamadas.Name = "tlp_llamadas"
        Me.tlp_llamadas.RowCount = 4
        Me.tlp_llamadas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlp_llamadas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 27.77778!))
        Me.tlp_llamadas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 27.77778!))
        Me.tlp_llamadas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 27.77778!))
        Me.tlp_llamadas.Size = New System.Drawing.Size(523, 167)
        Me.tlp_llamadas.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label8.Location = New System.Drawing.Point(263, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(124, 27)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "fecha,, conversacion,llamado por"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label7.Location = New System.Drawing.Point(133, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(124, 27)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "ver telefono"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(124, 27)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "acciones llamadas"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dtg_llamadas
        '
        Me.dtg_llamadas.AllowUserToAddRows = False
        Me.dtg_llamadas.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dtg_llamadas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.tlp_llamadas.SetColumnSpan(Me.dtg_llamadas, 4)
        Me.dtg_llamadas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtg_llamadas.Location = New System.Drawing.Point(3, 30)
        Me.dtg_llamadas.Name = "dtg_llamadas"
        Me.tlp_llamadas.SetRowSpan(Me.dtg_llamadas, 3)
        Me.dtg_llamadas.Size = New System.Drawing.Size(517, 134)
        Me.dtg_llamadas.TabIndex = 1
        '
        'gb_incidencias
        '
        Me.tlp_empleados_procesos.SetColumnSpan(Me.gb_incidencias, 3)
        Me.gb_incidencias.Controls.Add(Me.tlp_incidencias)
        Me.gb_incidencias.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_incidencias.Location = New System.Drawing.Point(261, 3)
        Me.gb_incidencias.Name = "gb_incidencias"
        Me.tlp_empleados_procesos.SetRowSpan(Me.gb_incidencias, 2)
        Me.gb_incidencias.Size = New System.Drawing.Size(222, 168)
        Me.gb_incidencias.TabIndex = 29
        Me.gb_incidencias.TabStop = False
        Me.gb_incidencias.Text = "Incidencias"
        '
        'tlp_incidencias
        '
        Me.tlp_incidencias.ColumnCount = 4
        Me.tlp_incidencias.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_incidencias.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_incidencias.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_incidencias.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_incidencias.Controls.Add(Me.gb_no_contratar, 2, 0)
        Me.tlp_incidencias.Controls.Add(Me.gb_triple_a, 0, 0)
        Me.tlp_incidencias.Controls.Add(Me.gb_ultima_incidencia, 0, 1)
        Me.tlp_incidencias.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_incidencias.Location = New System.Drawing.Point(3, 16)
        Me.tlp_incidencias.Name = "tlp_incidencias"
        Me.tlp_incidencias.RowCount = 4
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 34.78261!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 21.73913!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 21.73913!))
        Me.tlp_incidencias.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 21.73913!))
        Me.tlp_incidencias.Size = New System.Drawing.Size(216, 149)
        Me.tlp_incidencias.TabIndex = 0
        '
        'gb_no_contratar
        '
        Me.tlp_incidencias.SetColumnSpan(Me.gb_no_contratar, 2)
        Me.gb_no_contratar.Controls.Add(Me.lb_motivo_no_contratar)
        Me.gb_no_contratar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_no_contratar.Location = New System.Drawing.Point(111, 3)
        Me.gb_no_contratar.Name = "gb_no_contratar"
        Me.gb_no_contratar.Size = New System.Drawing.Size(102, 45)
        Me.gb_no_contratar.TabIndex = 30
        Me.gb_no_contratar.TabStop = False
        Me.gb_no_contratar.Text = "No contratar"
        '
        'lb_motivo_no_contratar
        '
        Me.lb_motivo_no_contratar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_motivo_no_contratar.Location = New System.Drawing.Point(3, 16)
        Me.lb_motivo_no_contratar.Name = "lb_motivo_no_contratar"
        Me.lb_motivo_no_contratar.Size = New System.Drawing.Size(96, 26)
        Me.lb_motivo_no_contratar.TabIndex = 0
        Me.lb_motivo_no_contratar.Text = "Motivo no contratar"
        Me.lb_motivo_no_contratar.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gb_triple_a
        '
        Me.tlp_incidencias.SetColumnSpan(Me.gb_triple_a, 2)
        Me.gb_triple_a.Controls.Add(Me.lb_triple_a)
        Me.gb_triple_a.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_triple_a.Location = New System.Drawing.Point(3, 3)
        Me.gb_triple_a.Name = "gb_triple_a"
        Me.gb_triple_a.Size = New System.Drawing.Size(102, 45)
        Me.gb_triple_a.TabIndex = 29
        Me.gb_triple_a.TabStop = False
        Me.gb_triple_a.Text = "Triple a"
        '
        'lb_triple_a
        '
        Me.lb_triple_a.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_triple_a.Location = New System.Drawing.Point(3, 16)
        Me.lb_triple_a.Name = "lb_triple_a"
        Me.lb_triple_a.Size = New System.Drawing.Size(96, 26)
        Me.lb_triple_a.TabIndex = 0
        Me.lb_triple_a.Text = "AAA"
        Me.lb_triple_a.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gb_ultima_incidencia
        '
        Me.tlp_incidencias.SetColumnSpan(Me.gb_ultima_incidencia, 4)
        Me.gb_ultima_incidencia.Controls.Add(Me.tlp_ultima_incidencia)
        Me.gb_ultima_incidencia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_ultima_incidencia.Location = New System.Drawing.Point(3, 54)
        Me.gb_ultima_incidencia.Name = "gb_ultima_incidencia"
        Me.tlp_incidencias.SetRowSpan(Me.gb_ultima_incidencia, 3)
        Me.gb_ultima_incidencia.Size = New System.Drawing.Size(210, 92)
        Me.gb_ultima_incidencia.TabIndex = 1
        Me.gb_ultima_incidencia.TabStop = False
        Me.gb_ultima_incidencia.Text = "Última Incidencia"
        '
        'tlp_ultima_incidencia
        '
        Me.tlp_ultima_incidencia.ColumnCount = 4
        Me.tlp_ultima_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_ultima_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_ultima_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_ultima_incidencia.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_ultima_incidencia.Controls.Add(Me.lb_cuenta_incidencias, 0, 1)
        Me.tlp_ultima_incidencia.Controls.Add(Me.lb_abierta_por, 1, 1)
        Me.tlp_ultima_incidencia.Controls.Add(Me.lb_f_incidencia, 0, 0)
        Me.tlp_ultima_incidencia.Controls.Add(Me.lb_centro_trabajo, 2, 0)
        Me.tlp_ultima_incidencia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_ultima_incidencia.Location = New System.Drawing.Point(3, 16)
        Me.tlp_ultima_incidencia.Name = "tlp_ultima_incidencia"
        Me.tlp_ultima_incidencia.RowCount = 2
        Me.tlp_ultima_incidencia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_ultima_incidencia.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_ultima_incidencia.Size = New System.Drawing.Size(204, 73)
        Me.tlp_ultima_incidencia.TabIndex = 0
        '
        'lb_cuenta_incidencias
        '
        Me.lb_cuenta_incidencias.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_cuenta_incidencias.Location = New System.Drawing.Point(3, 36)
        Me.lb_cuenta_incidencias.Name = "lb_cuenta_incidencias"
        Me.lb_cuenta_incidencias.Size = New System.Drawing.Size(45, 37)
        Me.lb_cuenta_incidencias.TabIndex = 6
        Me.lb_cuenta_incidencias.Text = "cuenta"
        Me.lb_cuenta_incidencias.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_abierta_por
        '
        Me.tlp_ultima_incidencia.SetColumnSpan(Me.lb_abierta_por, 3)
        Me.lb_abierta_por.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_abierta_por.Location = New System.Drawing.Point(54, 36)
        Me.lb_abierta_por.Name = "lb_abierta_por"
        Me.lb_abierta_por.Size = New System.Drawing.Size(147, 37)
        Me.lb_abierta_por.TabIndex = 5
        Me.lb_abierta_por.Text = "abierta por"
        Me.lb_abierta_por.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_f_incidencia
        '
        Me.tlp_ultima_incidencia.SetColumnSpan(Me.lb_f_incidencia, 2)
        Me.lb_f_incidencia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_f_incidencia.Location = New System.Drawing.Point(3, 0)
        Me.lb_f_incidencia.Name = "lb_f_incidencia"
        Me.lb_f_incidencia.Size = New System.Drawing.Size(96, 36)
        Me.lb_f_incidencia.TabIndex = 4
        Me.lb_f_incidencia.Text = "fecha incidencia"
        Me.lb_f_incidencia.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_centro_trabajo
        '
        Me.tlp_ultima_incidencia.SetColumnSpan(Me.lb_centro_trabajo, 2)
        Me.lb_centro_trabajo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_centro_trabajo.Location = New System.Drawing.Point(105, 0)
        Me.lb_centro_trabajo.Name = "lb_centro_trabajo"
        Me.lb_centro_trabajo.Size = New System.Drawing.Size(96, 36)
        Me.lb_centro_trabajo.TabIndex = 1
        Me.lb_centro_trabajo.Text = "centro_trabajo"
        Me.lb_centro_trabajo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gb_historal_laboral
        '
        Me.tlp_empleados_procesos.SetColumnSpan(Me.gb_historal_laboral, 3)
        Me.gb_historal_laboral.Controls.Add(Me.tlp_historial_laboral)
        Me.gb_historal_laboral.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_historal_laboral.Location = New System.Drawing.Point(489, 3)
        Me.gb_historal_laboral.Name = "gb_historal_laboral"
        Me.tlp_empleados_procesos.SetRowSpan(Me.gb_historal_laboral, 2)
        Me.gb_historal_laboral.Size = New System.Drawing.Size(222, 168)
        Me.gb_historal_laboral.TabIndex = 27
        Me.gb_historal_laboral.TabStop = False
        Me.gb_historal_laboral.Text = "Historial laboral"
        '
        'tlp_historial_laboral
        '
        Me.tlp_historial_laboral.ColumnCount = 4
        Me.tlp_historial_laboral.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_historial_laboral.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_historial_laboral.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_historial_laboral.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_historial_laboral.Controls.Add(Me.gb_categoria, 2, 0)
        Me.tlp_historial_laboral.Controls.Add(Me.gb_ultimo_contrato, 0, 1)
        Me.tlp_historial_laboral.Controls.Add(Me.gb_estado, 0, 0)
        Me.tlp_historial_laboral.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_historial_laboral.Location = New System.Drawing.Point(3, 16)
        Me.tlp_historial_laboral.Name = "tlp_historial_laboral"
        Me.tlp_historial_laboral.RowCount = 4
        Me.tlp_historial_laboral.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 43.39623!))
        Me.tlp_historial_laboral.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 18.86793!))
        Me.tlp_historial_laboral.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 18.86793!))
        Me.tlp_historial_laboral.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 18.86793!))
        Me.tlp_historial_laboral.Size = New System.Drawing.Size(216, 149)
        Me.tlp_historial_laboral.TabIndex = 0
        '
        'gb_categoria
        '
        Me.tlp_historial_laboral.SetColumnSpan(Me.gb_categoria, 2)
        Me.gb_categoria.Controls.Add(Me.lb_categoria)
        Me.gb_categoria.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_categoria.Location = New System.Drawing.Point(108, 0)
        Me.gb_categoria.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_categoria.Name = "gb_categoria"
        Me.gb_categoria.Size = New System.Drawing.Size(108, 64)
        Me.gb_categoria.TabIndex = 3
        Me.gb_categoria.TabStop = False
        Me.gb_categoria.Text = "Categoria"
        '
        'lb_categoria
        '
        Me.lb_categoria.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_categoria.Location = New System.Drawing.Point(3, 16)
        Me.lb_categoria.Margin = New System.Windows.Forms.Padding(0)
        Me.lb_categoria.Name = "lb_categoria"
        Me.lb_categoria.Size = New System.Drawing.Size(102, 45)
        Me.lb_categoria.TabIndex = 0
        Me.lb_categoria.Text = "categoria"
        Me.lb_categoria.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gb_ultimo_contrato
        '
        Me.tlp_historial_laboral.SetColumnSpan(Me.gb_ultimo_contrato, 4)
        Me.gb_ultimo_contrato.Controls.Add(Me.tlp_ultimo_contrato)
        Me.gb_ultimo_contrato.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_ultimo_contrato.Location = New System.Drawing.Point(0, 64)
        Me.gb_ultimo_contrato.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_ultimo_contrato.Name = "gb_ultimo_contrato"
        Me.tlp_historial_laboral.SetRowSpan(Me.gb_ultimo_contrato, 3)
        Me.gb_ultimo_contrato.Size = New System.Drawing.Size(216, 85)
        Me.gb_ultimo_contrato.TabIndex = 1
        Me.gb_ultimo_contrato.TabStop = False
        Me.gb_ultimo_contrato.Text = "Último Contrato"
        '
        'tlp_ultimo_contrato
        '
        Me.tlp_ultimo_contrato.ColumnCount = 4
        Me.tlp_ultimo_contrato.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_ultimo_contrato.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_ultimo_contrato.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_ultimo_contrato.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_ultimo_contrato.Controls.Add(Me.lb_inicio_u_contrato, 0, 1)
        Me.tlp_ultimo_contrato.Controls.Add(Me.lb_codigo_u_contrato, 0, 0)
        Me.tlp_ultimo_contrato.Controls.Add(Me.lb_fin_u_contrato, 2, 1)
        Me.tlp_ultimo_contrato.Controls.Add(Me.lb_centro_cotizacion_u_c, 1, 0)
        Me.tlp_ultimo_contrato.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_ultimo_contrato.Location = New System.Drawing.Point(3, 16)
        Me.tlp_ultimo_contrato.Name = "tlp_ultimo_contrato"
        Me.tlp_ultimo_contrato.RowCount = 2
        Me.tlp_ultimo_contrato.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_ultimo_contrato.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_ultimo_contrato.Size = New System.Drawing.Size(210, 66)
        Me.tlp_ultimo_contrato.TabIndex = 0
        '
        'lb_inicio_u_contrato
        '
        Me.tlp_ultimo_contrato.SetColumnSpan(Me.lb_inicio_u_contrato, 2)
        Me.lb_inicio_u_contrato.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_inicio_u_contrato.Location = New System.Drawing.Point(3, 33)
        Me.lb_inicio_u_contrato.Name = "lb_inicio_u_contrato"
        Me.lb_inicio_u_contrato.Size = New System.Drawing.Size(98, 33)
        Me.lb_inicio_u_contrato.TabIndex = 4
        Me.lb_inicio_u_contrato.Text = "fecha inicio u_c"
        Me.lb_inicio_u_contrato.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_codigo_u_contrato
        '
        Me.lb_codigo_u_contrato.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_codigo_u_contrato.Location = New System.Drawing.Point(3, 0)
        Me.lb_codigo_u_contrato.Name = "lb_codigo_u_contrato"
        Me.lb_codigo_u_contrato.Size = New System.Drawing.Size(46, 33)
        Me.lb_codigo_u_contrato.TabIndex = 3
        Me.lb_codigo_u_contrato.Text = "codigo"
        Me.lb_codigo_u_contrato.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_fin_u_contrato
        '
        Me.tlp_ultimo_contrato.SetColumnSpan(Me.lb_fin_u_contrato, 2)
        Me.lb_fin_u_contrato.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_fin_u_contrato.Location = New System.Drawing.Point(107, 33)
        Me.lb_fin_u_contrato.Name = "lb_fin_u_contrato"
        Me.lb_fin_u_contrato.Size = New System.Drawing.Size(100, 33)
        Me.lb_fin_u_contrato.TabIndex = 2
        Me.lb_fin_u_contrato.Text = "fecha fin u_c"
        Me.lb_fin_u_contrato.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_centro_cotizacion_u_c
        '
        Me.tlp_ultimo_contrato.SetColumnSpan(Me.lb_centro_cotizacion_u_c, 3)
        Me.lb_centro_cotizacion_u_c.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_centro_cotizacion_u_c.Location = New System.Drawing.Point(55, 0)
        Me.lb_centro_cotizacion_u_c.Name = "lb_centro_cotizacion_u_c"
        Me.lb_centro_cotizacion_u_c.Size = New System.Drawing.Size(152, 33)
        Me.lb_centro_cotizacion_u_c.TabIndex = 1
        Me.lb_centro_cotizacion_u_c.Text = "centro_cotizacion"
        Me.lb_centro_cotizacion_u_c.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gb_estado
        '
        Me.tlp_historial_laboral.SetColumnSpan(Me.gb_estado, 2)
        Me.gb_estado.Controls.Add(Me.lb_estado)
        Me.gb_estado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_estado.Location = New System.Drawing.Point(0, 0)
        Me.gb_estado.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_estado.Name = "gb_estado"
        Me.gb_estado.Size = New System.Drawing.Size(108, 64)
        Me.gb_estado.TabIndex = 0
        Me.gb_estado.TabStop = False
        Me.gb_estado.Text = "Estado"
        '
        'lb_estado
        '
        Me.lb_estado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_estado.Location = New System.Drawing.Point(3, 16)
        Me.lb_estado.Margin = New System.Windows.Forms.Padding(0)
        Me.lb_estado.Name = "lb_estado"
        Me.lb_estado.Size = New System.Drawing.Size(102, 45)
        Me.lb_estado.TabIndex = 0
        Me.lb_estado.Text = "estado"
        Me.lb_estado.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gb_buscar_empleado
        '
        Me.tlp_empleados_procesos.SetColumnSpan(Me.gb_buscar_empleado, 3)
        Me.gb_buscar_empleado.Controls.Add(Me.tlp_buscar_empleado)
        Me.gb_buscar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_buscar_empleado.Location = New System.Drawing.Point(3, 3)
        Me.gb_buscar_empleado.Name = "gb_buscar_empleado"
        Me.tlp_empleados_procesos.SetRowSpan(Me.gb_buscar_empleado, 2)
        Me.gb_buscar_empleado.Size = New System.Drawing.Size(252, 168)
        Me.gb_buscar_empleado.TabIndex = 24
        Me.gb_buscar_empleado.TabStop = False
        Me.gb_buscar_empleado.Text = "Buscar Empleado"
        '
        'tlp_buscar_empleado
        '
        Me.tlp_buscar_empleado.ColumnCount = 2
        Me.tlp_buscar_empleado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_buscar_empleado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tlp_buscar_empleado.Controls.Add(Me.bt_añadir_a_listado, 1, 2)
        Me.tlp_buscar_empleado.Controls.Add(Me.tb_buscar_empleado, 0, 0)
        Me.tlp_buscar_empleado.Controls.Add(Me.lbx_buscar_empleado, 0, 1)
        Me.tlp_buscar_empleado.Controls.Add(Me.bt_seleccionar_empleado, 1, 0)
        Me.tlp_buscar_empleado.Controls.Add(Me.bt_limpiar_datos, 1, 1)
        Me.tlp_buscar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_buscar_empleado.Location = New System.Drawing.Point(3, 16)
        Me.tlp_buscar_empleado.Name = "tlp_buscar_empleado"
        Me.tlp_buscar_empleado.RowCount = 4
        Me.tlp_buscar_empleado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_buscar_empleado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_buscar_empleado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_buscar_empleado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_buscar_empleado.Size = New System.Drawing.Size(246, 149)
        Me.tlp_buscar_empleado.TabIndex = 0
        '
        'bt_añadir_a_listado
        '
        Me.bt_añadir_a_listado.BackgroundImage = My.Resources.Resources.mas1
        Me.bt_añadir_a_listado.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_añadir_a_listado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_añadir_a_listado.Enabled = False
        Me.bt_añadir_a_listado.Location = New System.Drawing.Point(206, 74)
        Me.bt_añadir_a_listado.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_añadir_a_listado.Name = "bt_añadir_a_listado"
        Me.bt_añadir_a_listado.Size = New System.Drawing.Size(40, 37)
        Me.bt_añadir_a_listado.TabIndex = 24
        Me.bt_añadir_a_listado.UseVisualStyleBackColor = True
        '
        'tb_buscar_empleado
        '
        Me.tb_buscar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_buscar_empleado.Location = New System.Drawing.Point(3, 3)
        Me.tb_buscar_empleado.Name = "tb_buscar_empleado"
        Me.tb_buscar_empleado.Size = New System.Drawing.Size(200, 20)
        Me.tb_buscar_empleado.TabIndex = 0
        '
        'lbx_buscar_empleado
        '
        Me.lbx_buscar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbx_buscar_empleado.FormattingEnabled = True
        Me.lbx_buscar_empleado.Location = New System.Drawing.Point(3, 40)
        Me.lbx_buscar_empleado.Name = "lbx_buscar_empleado"
        Me.tlp_buscar_empleado.SetRowSpan(Me.lbx_buscar_empleado, 3)
        Me.lbx_buscar_empleado.Size = New System.Drawing.Size(200, 106)
        Me.lbx_buscar_empleado.TabIndex = 1
        Me.lbx_buscar_empleado.Visible = False
        '
        'bt_seleccionar_empleado
        '
        Me.bt_seleccionar_empleado.BackgroundImage = My.Resources.Resources.play
        Me.bt_seleccionar_empleado.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_seleccionar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_seleccionar_empleado.Location = New System.Drawing.Point(206, 0)
        Me.bt_seleccionar_empleado.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_seleccionar_empleado.Name = "bt_seleccionar_empleado"
        Me.bt_seleccionar_empleado.Size = New System.Drawing.Size(40, 37)
        Me.bt_seleccionar_empleado.TabIndex = 2
        Me.bt_seleccionar_empleado.UseVisualStyleBackColor = True
        '
        'bt_limpiar_datos
        '
        Me.bt_limpiar_datos.BackgroundImage = My.Resources.Resources.limpiar
        Me.bt_limpiar_datos.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_limpiar_datos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_limpiar_datos.Location = New System.Drawing.Point(206, 37)
        Me.bt_limpiar_datos.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_limpiar_datos.Name = "bt_limpiar_datos"
        Me.bt_limpiar_datos.Size = New System.Drawing.Size(40, 37)
        Me.bt_limpiar_datos.TabIndex = 3
        Me.bt_limpiar_datos.UseVisualStyleBackColor = True
        '
        'gb_observaciones
        '
        Me.tlp_empleados_procesos.SetColumnSpan(Me.gb_observaciones, 10)
        Me.gb_observaciones.Controls.Add(Me.tlp_observaciones)
        Me.gb_observaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_observaciones.Location = New System.Drawing.Point(182, 366)
        Me.gb_observaciones.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_observaciones.Name = "gb_observaciones"
        Me.tlp_empleados_procesos.SetRowSpan(Me.gb_observaciones, 6)
        Me.gb_observaciones.Size = New System.Drawing.Size(763, 294)
        Me.gb_observaciones.TabIndex = 25
        Me.gb_observaciones.TabStop = False
        Me.gb_observaciones.Text = "Observaciones"
        '
        'tlp_observaciones
        '
        Me.tlp_observaciones.ColumnCount = 11
        Me.tlp_observaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 17.94872!))
        Me.tlp_observaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 17.94872!))
        Me.tlp_observaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.122508!))
        Me.tlp_observaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.122508!))
        Me.tlp_observaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.122508!))
        Me.tlp_observaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.122508!))
        Me.tlp_observaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.122508!))
        Me.tlp_observaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.122508!))
        Me.tlp_observaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.122508!))
        Me.tlp_observaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.122508!))
        Me.tlp_observaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.122508!))
        Me.tlp_observaciones.Controls.Add(Me.dtg_observaciones, 2, 1)
        Me.tlp_observaciones.Controls.Add(Me.bt_modificar_observacion, 9, 0)
        Me.tlp_observaciones.Controls.Add(Me.bt_eliminar_observacion, 8, 0)
        Me.tlp_observaciones.Controls.Add(Me.bt_añadir_observacion, 7, 0)
        Me.tlp_observaciones.Controls.Add(Me.bt_duplicar_observacion, 10, 0)
        Me.tlp_observaciones.Controls.Add(Me.tb_observaciones, 0, 0)
        Me.tlp_observaciones.Controls.Add(Me.chk_observacion_general, 0, 1)
        Me.tlp_observaciones.Controls.Add(Me.tlp_vencimiento_observ, 0, 2)
        Me.tlp_observaciones.Controls.Add(Me.gb_estructura_observ, 0, 3)
        Me.tlp_observaciones.Controls.Add(Me.gb_capitulo_turno, 1, 3)
        Me.tlp_observaciones.Controls.Add(Me.gb_subcapitulo_observ, 0, 4)
        Me.tlp_observaciones.Controls.Add(Me.gb_categoria_observ, 1, 5)
        Me.tlp_observaciones.Controls.Add(Me.gb_turno_observ, 0, 5)
        Me.tlp_observaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_observaciones.Location = New System.Drawing.Point(3, 16)
        Me.tlp_observaciones.Margin = New System.Windows.Forms.Padding(0)
        Me.tlp_observaciones.Name = "tlp_observaciones"
        Me.tlp_observaciones.RowCount = 6
        Me.tlp_observaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 22.0044!))
        Me.tlp_observaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5025!))
        Me.tlp_observaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5025!))
        Me.tlp_observaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 17.66353!))
        Me.tlp_observaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 17.66353!))
        Me.tlp_observaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 17.66353!))
        Me.tlp_observaciones.Size = New System.Drawing.Size(757, 275)
        Me.tlp_observaciones.TabIndex = 0
        '
        'dtg_observaciones
        '
        Me.dtg_observaciones.AllowUserToAddRows = False
        Me.dtg_observaciones.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.tlp_observaciones.SetColumnSpan(Me.dtg_observaciones, 9)
        Me.dtg_observaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtg_observaciones.Location = New System.Drawing.Point(273, 63)
        Me.dtg_observaciones.Name = "dtg_observaciones"
        Me.tlp_observaciones.SetRowSpan(Me.dtg_observaciones, 5)
        Me.dtg_observaciones.Size = New System.Drawing.Size(481, 209)
        Me.dtg_observaciones.TabIndex = 33
        '
        'bt_modificar_observacion
        '
        Me.bt_modificar_observacion.BackgroundImage = My.Resources.Resources.actualizar1
        Me.bt_modificar_observacion.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_modificar_observacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_modificar_observacion.Enabled = False
        Me.bt_modificar_observacion.Location = New System.Drawing.Point(644, 3)
        Me.bt_modificar_observacion.Name = "bt_modificar_observacion"
        Me.bt_modificar_observacion.Size = New System.Drawing.Size(47, 54)
        Me.bt_modificar_observacion.TabIndex = 31
        Me.bt_modificar_observacion.UseVisualStyleBackColor = True
        '
        'bt_eliminar_observacion
        '
        Me.bt_eliminar_observacion.BackgroundImage = My.Resources.Resources.menos1
        Me.bt_eliminar_observacion.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_eliminar_observacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_eliminar_observacion.Enabled = False
        Me.bt_eliminar_observacion.Location = New System.Drawing.Point(591, 3)
        Me.bt_eliminar_observacion.Name = "bt_eliminar_observacion"
        Me.bt_eliminar_observacion.Size = New System.Drawing.Size(47, 54)
        Me.bt_eliminar_observacion.TabIndex = 30
        Me.bt_eliminar_observacion.UseVisualStyleBackColor = True
        '
        'bt_añadir_observacion
        '
        Me.bt_añadir_observacion.BackgroundImage = My.Resources.Resources.mas1
        Me.bt_añadir_observacion.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_añadir_observacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_añadir_observacion.Enabled = False
        Me.bt_añadir_observacion.Location = New System.Drawing.Point(538, 3)
        Me.bt_añadir_observacion.Name = "bt_añadir_observacion"
        Me.bt_añadir_observacion.Size = New System.Drawing.Size(47, 54)
        Me.bt_añadir_observacion.TabIndex = 29
        Me.bt_añadir_observacion.UseVisualStyleBackColor = True
        '
        'bt_duplicar_observacion
        '
        Me.bt_duplicar_observacion.BackgroundImage = My.Resources.Resources.duplicar
        Me.bt_duplicar_observacion.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_duplicar_observacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_duplicar_observacion.Enabled = False
        Me.bt_duplicar_observacion.Location = New System.Drawing.Point(697, 3)
        Me.bt_duplicar_observacion.Name = "bt_duplicar_observacion"
        Me.bt_duplicar_observacion.Size = New System.Drawing.Size(57, 54)
        Me.bt_duplicar_observacion.TabIndex = 26
        Me.bt_duplicar_observacion.UseVisualStyleBackColor = True
        '
        'tb_observaciones
        '
        Me.tlp_observaciones.SetColumnSpan(Me.tb_observaciones, 7)
        Me.tb_observaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_observaciones.Location = New System.Drawing.Point(0, 0)
        Me.tb_observaciones.Margin = New System.Windows.Forms.Padding(0)
        Me.tb_observaciones.Multiline = True
        Me.tb_observaciones.Name = "tb_observaciones"
        Me.tb_observaciones.Size = New System.Drawing.Size(535, 60)
        Me.tb_observaciones.TabIndex = 10
        '
        'chk_observacion_general
        '
        Me.chk_observacion_general.AutoSize = True
        Me.tlp_observaciones.SetColumnSpan(Me.chk_observacion_general, 2)
        Me.chk_observacion_general.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk_observacion_general.Location = New System.Drawing.Point(3, 63)
        Me.chk_observacion_general.Name = "chk_observacion_general"
        Me.chk_observacion_general.Size = New System.Drawing.Size(264, 28)
        Me.chk_observacion_general.TabIndex = 28
        Me.chk_observacion_general.Text = "General, para todos"
        Me.chk_observacion_general.UseVisualStyleBackColor = True
        '
        'tlp_vencimiento_observ
        '
        Me.tlp_vencimiento_observ.ColumnCount = 2
        Me.tlp_observaciones.SetColumnSpan(Me.tlp_vencimiento_observ, 2)
        Me.tlp_vencimiento_observ.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_vencimiento_observ.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_vencimiento_observ.Controls.Add(Me.dtp_vencimiento_observ, 1, 0)
        Me.tlp_vencimiento_observ.Controls.Add(Me.chk_vencimiento_observ, 0, 0)
        Me.tlp_vencimiento_observ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_vencimiento_observ.Location = New System.Drawing.Point(0, 94)
        Me.tlp_vencimiento_observ.Margin = New System.Windows.Forms.Padding(0)
        Me.tlp_vencimiento_observ.Name = "tlp_vencimiento_observ"
        Me.tlp_vencimiento_observ.RowCount = 1
        Me.tlp_vencimiento_observ.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_vencimiento_observ.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.tlp_vencimiento_observ.Size = New System.Drawing.Size(270, 34)
        Me.tlp_vencimiento_observ.TabIndex = 5
        '
        'dtp_vencimiento_observ
        '
        Me.dtp_vencimiento_observ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_vencimiento_observ.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_vencimiento_observ.Location = New System.Drawing.Point(138, 3)
        Me.dtp_vencimiento_observ.Name = "dtp_vencimiento_observ"
        Me.dtp_vencimiento_observ.Size = New System.Drawing.Size(129, 20)
        Me.dtp_vencimiento_observ.TabIndex = 15
        '
        'chk_vencimiento_observ
        '
        Me.chk_vencimiento_observ.AutoSize = True
        Me.chk_vencimiento_observ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chk_vencimiento_observ.Location = New System.Drawing.Point(3, 3)
        Me.chk_vencimiento_observ.Name = "chk_vencimiento_observ"
        Me.chk_vencimiento_observ.Size = New System.Drawing.Size(129, 28)
        Me.chk_vencimiento_observ.TabIndex = 32
        Me.chk_vencimiento_observ.Text = "Vencimiento"
        Me.chk_vencimiento_observ.UseVisualStyleBackColor = True
        '
        'gb_estructura_observ
        '
        Me.gb_estructura_observ.Controls.Add(Me.bt_estructura_observ)
        Me.gb_estructura_observ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_estructura_observ.Location = New System.Drawing.Point(0, 128)
        Me.gb_estructura_observ.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_estructura_observ.Name = "gb_estructura_observ"
        Me.gb_estructura_observ.Padding = New System.Windows.Forms.Padding(0)
        Me.gb_estructura_observ.Size = New System.Drawing.Size(135, 48)
        Me.gb_estructura_observ.TabIndex = 43
        Me.gb_estructura_observ.TabStop = False
        Me.gb_estructura_observ.Tag = "1"
        Me.gb_estructura_observ.Text = "Estructura"
        '
        'bt_estructura_observ
        '
        Me.bt_estructura_observ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_estructura_observ.Location = New System.Drawing.Point(0, 13)
        Me.bt_estructura_observ.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_estructura_observ.Name = "bt_estructura_observ"
        Me.bt_estructura_observ.Size = New System.Drawing.Size(135, 35)
        Me.bt_estructura_observ.TabIndex = 5
        Me.bt_estructura_observ.Tag = "SELECT id_elemento_estructura_listado as id, cod_elemento_estructura_listado as c" &
    "od FROM cptcn_2_elementos_estructura_listado WHERE f_eliminar IS NULL"
        Me.bt_estructura_observ.Text = "Estructura"
        Me.bt_estructura_observ.UseVisualStyleBackColor = True
        '
        'gb_capitulo_turno
        '
        Me.gb_capitulo_turno.Controls.Add(Me.bt_capitulo_turno_observ)
        Me.gb_capitulo_turno.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_capitulo_turno.Enabled = False
        Me.gb_capitulo_turno.Location = New System.Drawing.Point(135, 128)
        Me.gb_capitulo_turno.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_capitulo_turno.Name = "gb_capitulo_turno"
        Me.gb_capitulo_turno.Padding = New System.Windows.Forms.Padding(0)
        Me.gb_capitulo_turno.Size = New System.Drawing.Size(135, 48)
        Me.gb_capitulo_turno.TabIndex = 5
        Me.gb_capitulo_turno.TabStop = False
        Me.gb_capitulo_turno.Tag = "5"
        Me.gb_capitulo_turno.Text = "Turno (Capítulo)"
        '
        'bt_capitulo_turno_observ
        '
        Me.bt_capitulo_turno_observ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_capitulo_turno_observ.Location = New System.Drawing.Point(0, 13)
        Me.bt_capitulo_turno_observ.Name = "bt_capitulo_turno_observ"
        Me.bt_capitulo_turno_observ.Size = New System.Drawing.Size(135, 35)
        Me.bt_capitulo_turno_observ.TabIndex = 42
        Me.bt_capitulo_turno_observ.Tag = "SELECT id_capitulo_turno as id, cod_capitulo_turno as cod FROM cptcn_capitulo_tur" &
    "no WHERE f_eliminar IS NULL"
        Me.bt_capitulo_turno_observ.Text = "Turno (Capítulo)"
        Me.bt_capitulo_turno_observ.UseVisualStyleBackColor = True
        '
        'gb_subcapitulo_observ
        '
        Me.tlp_observaciones.SetColumnSpan(Me.gb_subcapitulo_observ, 2)
        Me.gb_subcapitulo_observ.Controls.Add(Me.bt_subcapitulo_observ)
        Me.gb_subcapitulo_observ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_subcapitulo_observ.Location = New System.Drawing.Point(0, 176)
        Me.gb_subcapitulo_observ.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_subcapitulo_observ.Name = "gb_subcapitulo_observ"
        Me.gb_subcapitulo_observ.Padding = New System.Windows.Forms.Padding(0)
        Me.gb_subcapitulo_observ.Size = New System.Drawing.Size(270, 48)
        Me.gb_subcapitulo_observ.TabIndex = 6
        Me.gb_subcapitulo_observ.TabStop = False
        Me.gb_subcapitulo_observ.Tag = "2"
        Me.gb_subcapitulo_observ.Text = "Subcapitulo"
        '
        'bt_subcapitulo_observ
        '
        Me.bt_subcapitulo_observ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_subcapitulo_observ.Location = New System.Drawing.Point(0, 13)
        Me.bt_subcapitulo_observ.Name = "bt_subcapitulo_observ"
        Me.bt_subcapitulo_observ.Size = New System.Drawing.Size(270, 35)
        Me.bt_subcapitulo_observ.TabIndex = 39
        Me.bt_subcapitulo_observ.Text = "Subcapitulo"
        Me.bt_subcapitulo_observ.UseVisualStyleBackColor = True
        '
        'gb_categoria_observ
        '
        Me.gb_categoria_observ.Controls.Add(Me.bt_categoria_observ)
        Me.gb_categoria_observ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_categoria_observ.Location = New System.Drawing.Point(135, 224)
        Me.gb_categoria_observ.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_categoria_observ.Name = "gb_categoria_observ"
        Me.gb_categoria_observ.Padding = New System.Windows.Forms.Padding(0)
        Me.gb_categoria_observ.Size = New System.Drawing.Size(135, 51)
        Me.gb_categoria_observ.TabIndex = 7
        Me.gb_categoria_observ.TabStop = False
        Me.gb_categoria_observ.Tag = "3"
        Me.gb_categoria_observ.Text = "Categoria"
        '
        'bt_categoria_observ
        '
        Me.bt_categoria_observ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_categoria_observ.Location = New System.Drawing.Point(0, 13)
        Me.bt_categoria_observ.Name = "bt_categoria_observ"
        Me.bt_categoria_observ.Size = New System.Drawing.Size(135, 38)
        Me.bt_categoria_observ.TabIndex = 40
        Me.bt_categoria_observ.Tag = "SELECT id_categoria as id, descripcion as cod FROM cptcn_categorias WHERE f_elimin" &
    "ar IS NULL ORDER BY orden"
        Me.bt_categoria_observ.Text = "Categorias"
        Me.bt_categoria_observ.UseVisualStyleBackColor = True
        '
        'gb_turno_observ
        '
        Me.gb_turno_observ.Controls.Add(Me.bt_turno_observ)
        Me.gb_turno_observ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_turno_observ.Location = New System.Drawing.Point(0, 224)
        Me.gb_turno_observ.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_turno_observ.Name = "gb_turno_observ"
        Me.gb_turno_observ.Padding = New System.Windows.Forms.Padding(0)
        Me.gb_turno_observ.Size = New System.Drawing.Size(135, 51)
        Me.gb_turno_observ.TabIndex = 44
        Me.gb_turno_observ.TabStop = False
        Me.gb_turno_observ.Tag = "4"
        Me.gb_turno_observ.Text = "Turno"
        '
        'bt_turno_observ
        '
        Me.bt_turno_observ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_turno_observ.Location = New System.Drawing.Point(0, 13)
        Me.bt_turno_observ.Name = "bt_turno_observ"
        Me.bt_turno_observ.Size = New System.Drawing.Size(135, 38)
        Me.bt_turno_observ.TabIndex = 38
        Me.bt_turno_observ.Tag = "SELECT id_turno as id, cod_turno as cod FROM cptcn_turnos WHERE f_eliminar IS NULL"
        Me.bt_turno_observ.Text = "Turno"
        Me.bt_turno_observ.UseVisualStyleBackColor = True
        '
        'gb_puntuaciones
        '
        Me.tlp_empleados_procesos.SetColumnSpan(Me.gb_puntuaciones, 3)
        Me.gb_puntuaciones.Controls.Add(Me.tlp_puntuaciones)
        Me.gb_puntuaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_puntuaciones.Location = New System.Drawing.Point(717, 3)
        Me.gb_puntuaciones.Name = "gb_puntuaciones"
        Me.tlp_empleados_procesos.SetRowSpan(Me.gb_puntuaciones, 2)
        Me.gb_puntuaciones.Size = New System.Drawing.Size(225, 168)
        Me.gb_puntuaciones.TabIndex = 26
        Me.gb_puntuaciones.TabStop = False
        Me.gb_puntuaciones.Text = "Puntuaciones"
        '
        'tlp_puntuaciones
        '
        Me.tlp_puntuaciones.ColumnCount = 4
        Me.tlp_puntuaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_puntuaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_puntuaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_puntuaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_puntuaciones.Controls.Add(Me.gb_punt_maxima, 2, 0)
        Me.tlp_puntuaciones.Controls.Add(Me.gb_punt_minima, 0, 0)
        Me.tlp_puntuaciones.Controls.Add(Me.gb_cuenta_puntuaciones, 3, 0)
        Me.tlp_puntuaciones.Controls.Add(Me.gb_ultima_puntuacion, 0, 1)
        Me.tlp_puntuaciones.Controls.Add(Me.gb_puntuacion_media, 1, 0)
        Me.tlp_puntuaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_puntuaciones.Location = New System.Drawing.Point(3, 16)
        Me.tlp_puntuaciones.Name = "tlp_puntuaciones"
        Me.tlp_puntuaciones.RowCount = 4
        Me.tlp_puntuaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 34.78261!))
        Me.tlp_puntuaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 21.73913!))
        Me.tlp_puntuaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 21.73913!))
        Me.tlp_puntuaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 21.73913!))
        Me.tlp_puntuaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_puntuaciones.Size = New System.Drawing.Size(219, 149)
        Me.tlp_puntuaciones.TabIndex = 0
        '
        'gb_punt_maxima
        '
        Me.gb_punt_maxima.Controls.Add(Me.lb_punt_maxima)
        Me.gb_punt_maxima.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_punt_maxima.Location = New System.Drawing.Point(108, 0)
        Me.gb_punt_maxima.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_punt_maxima.Name = "gb_punt_maxima"
        Me.gb_punt_maxima.Size = New System.Drawing.Size(54, 51)
        Me.gb_punt_maxima.TabIndex = 4
        Me.gb_punt_maxima.TabStop = False
        Me.gb_punt_maxima.Text = "Máxima"
        '
        'lb_punt_maxima
        '
        Me.lb_punt_maxima.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_punt_maxima.Location = New System.Drawing.Point(3, 16)
        Me.lb_punt_maxima.Name = "lb_punt_maxima"
        Me.lb_punt_maxima.Size = New System.Drawing.Size(48, 32)
        Me.lb_punt_maxima.TabIndex = 0
        Me.lb_punt_maxima.Text = "Máxima"
        Me.lb_punt_maxima.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gb_punt_minima
        '
        Me.gb_punt_minima.Controls.Add(Me.lb_punt_minima)
        Me.gb_punt_minima.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_punt_minima.Location = New System.Drawing.Point(0, 0)
        Me.gb_punt_minima.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_punt_minima.Name = "gb_punt_minima"
        Me.gb_punt_minima.Size = New System.Drawing.Size(54, 51)
        Me.gb_punt_minima.TabIndex = 3
        Me.gb_punt_minima.TabStop = False
        Me.gb_punt_minima.Text = "Mínima"
        '
        'lb_punt_minima
        '
        Me.lb_punt_minima.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_punt_minima.Location = New System.Drawing.Point(3, 16)
        Me.lb_punt_minima.Name = "lb_punt_minima"
        Me.lb_punt_minima.Size = New System.Drawing.Size(48, 32)
        Me.lb_punt_minima.TabIndex = 0
        Me.lb_punt_minima.Text = "Mínima"
        Me.lb_punt_minima.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gb_cuenta_puntuaciones
        '
        Me.gb_cuenta_puntuaciones.Controls.Add(Me.lb_cuenta)
        Me.gb_cuenta_puntuaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_cuenta_puntuaciones.Location = New System.Drawing.Point(162, 0)
        Me.gb_cuenta_puntuaciones.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_cuenta_puntuaciones.Name = "gb_cuenta_puntuaciones"
        Me.gb_cuenta_puntuaciones.Size = New System.Drawing.Size(57, 51)
        Me.gb_cuenta_puntuaciones.TabIndex = 2
        Me.gb_cuenta_puntuaciones.TabStop = False
        Me.gb_cuenta_puntuaciones.Text = "Cuenta"
        '
        'lb_cuenta
        '
        Me.lb_cuenta.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_cuenta.Location = New System.Drawing.Point(3, 16)
        Me.lb_cuenta.Name = "lb_cuenta"
        Me.lb_cuenta.Size = New System.Drawing.Size(51, 32)
        Me.lb_cuenta.TabIndex = 0
        Me.lb_cuenta.Text = "cuenta"
        Me.lb_cuenta.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gb_ultima_puntuacion
        '
        Me.tlp_puntuaciones.SetColumnSpan(Me.gb_ultima_puntuacion, 4)
        Me.gb_ultima_puntuacion.Controls.Add(Me.tlp_ultima_puntuacion)
        Me.gb_ultima_puntuacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_ultima_puntuacion.Location = New System.Drawing.Point(0, 51)
        Me.gb_ultima_puntuacion.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_ultima_puntuacion.Name = "gb_ultima_puntuacion"
        Me.tlp_puntuaciones.SetRowSpan(Me.gb_ultima_puntuacion, 3)
        Me.gb_ultima_puntuacion.Size = New System.Drawing.Size(219, 98)
        Me.gb_ultima_puntuacion.TabIndex = 1
        Me.gb_ultima_puntuacion.TabStop = False
        Me.gb_ultima_puntuacion.Text = "Última Puntuación"
        '
        'tlp_ultima_puntuacion
        '
        Me.tlp_ultima_puntuacion.ColumnCount = 4
        Me.tlp_ultima_puntuacion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_ultima_puntuacion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_ultima_puntuacion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_ultima_puntuacion.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_ultima_puntuacion.Controls.Add(Me.lb_f_ultima_puntuacion, 0, 1)
        Me.tlp_ultima_puntuacion.Controls.Add(Me.lb_ultima_puntuacion, 0, 0)
        Me.tlp_ultima_puntuacion.Controls.Add(Me.lb_ultimo_asunto, 2, 1)
        Me.tlp_ultima_puntuacion.Controls.Add(Me.lb_ultimo_puntuador, 1, 0)
        Me.tlp_ultima_puntuacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_ultima_puntuacion.Location = New System.Drawing.Point(3, 16)
        Me.tlp_ultima_puntuacion.Name = "tlp_ultima_puntuacion"
        Me.tlp_ultima_puntuacion.RowCount = 2
        Me.tlp_ultima_puntuacion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_ultima_puntuacion.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_ultima_puntuacion.Size = New System.Drawing.Size(213, 79)
        Me.tlp_ultima_puntuacion.TabIndex = 0
        '
        'lb_f_ultima_puntuacion
        '
        Me.tlp_ultima_puntuacion.SetColumnSpan(Me.lb_f_ultima_puntuacion, 2)
        Me.lb_f_ultima_puntuacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_f_ultima_puntuacion.Location = New System.Drawing.Point(3, 39)
        Me.lb_f_ultima_puntuacion.Name = "lb_f_ultima_puntuacion"
        Me.lb_f_ultima_puntuacion.Size = New System.Drawing.Size(100, 40)
        Me.lb_f_ultima_puntuacion.TabIndex = 4
        Me.lb_f_ultima_puntuacion.Text = "fecha ult punt"
        Me.lb_f_ultima_puntuacion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_ultima_puntuacion
        '
        Me.lb_ultima_puntuacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_ultima_puntuacion.Location = New System.Drawing.Point(3, 0)
        Me.lb_ultima_puntuacion.Name = "lb_ultima_puntuacion"
        Me.lb_ultima_puntuacion.Size = New System.Drawing.Size(47, 39)
        Me.lb_ultima_puntuacion.TabIndex = 3
        Me.lb_ultima_puntuacion.Text = "ultima punt"
        Me.lb_ultima_puntuacion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_ultimo_asunto
        '
        Me.tlp_ultima_puntuacion.SetColumnSpan(Me.lb_ultimo_asunto, 2)
        Me.lb_ultimo_asunto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_ultimo_asunto.Location = New System.Drawing.Point(109, 39)
        Me.lb_ultimo_asunto.Name = "lb_ultimo_asunto"
        Me.lb_ultimo_asunto.Size = New System.Drawing.Size(101, 40)
        Me.lb_ultimo_asunto.TabIndex = 2
        Me.lb_ultimo_asunto.Text = "Asunto ult punt"
        Me.lb_ultimo_asunto.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_ultimo_puntuador
        '
        Me.tlp_ultima_puntuacion.SetColumnSpan(Me.lb_ultimo_puntuador, 3)
        Me.lb_ultimo_puntuador.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_ultimo_puntuador.Location = New System.Drawing.Point(56, 0)
        Me.lb_ultimo_puntuador.Name = "lb_ultimo_puntuador"
        Me.lb_ultimo_puntuador.Size = New System.Drawing.Size(154, 39)
        Me.lb_ultimo_puntuador.TabIndex = 1
        Me.lb_ultimo_puntuador.Text = "ultimo puntuador"
        Me.lb_ultimo_puntuador.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gb_puntuacion_media
        '
        Me.gb_puntuacion_media.Controls.Add(Me.lb_punt_media)
        Me.gb_puntuacion_media.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_puntuacion_media.Location = New System.Drawing.Point(54, 0)
        Me.gb_puntuacion_media.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_puntuacion_media.Name = "gb_puntuacion_media"
        Me.gb_puntuacion_media.Size = New System.Drawing.Size(54, 51)
        Me.gb_puntuacion_media.TabIndex = 0
        Me.gb_puntuacion_media.TabStop = False
        Me.gb_puntuacion_media.Text = "Media"
        '
        'lb_punt_media
        '
        Me.lb_punt_media.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_punt_media.Location = New System.Drawing.Point(3, 16)
        Me.lb_punt_media.Name = "lb_punt_media"
        Me.lb_punt_media.Size = New System.Drawing.Size(48, 32)
        Me.lb_punt_media.TabIndex = 0
        Me.lb_punt_media.Text = "Media"
        Me.lb_punt_media.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'empleados_para_proceso
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(945, 660)
        Me.Controls.Add(Me.tlp_empleados_procesos)
        Me.Name = "empleados_para_proceso"
        Me.Text = "Empleados Proceso"
        Me.tlp_empleados_procesos.ResumeLayout(False)
        Me.gb_procesos_seleccion.ResumeLayout(False)
        Me.tlp_procesos_seleccion.ResumeLayout(False)
        Me.tlp_procesos_seleccion.PerformLayout()
        CType(Me.dtg_procesos_seleccion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb_llamadas.ResumeLayout(False)
        Me.tlp_llamadas.ResumeLayout(False)
        Me.tlp_llamadas.PerformLayout()
        CType(Me.dtg_llamadas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb_incidencias.ResumeLayout(False)
        Me.tlp_incidencias.ResumeLayout(False)
        Me.gb_no_contratar.ResumeLayout(False)
        Me.gb_triple_a.ResumeLayout(False)
        Me.gb_ultima_incidencia.ResumeLayout(False)
        Me.tlp_ultima_incidencia.ResumeLayout(False)
        Me.gb_historal_laboral.ResumeLayout(False)
        Me.tlp_historial_laboral.ResumeLayout(False)
        Me.gb_categoria.ResumeLayout(False)
        Me.gb_ultimo_contrato.ResumeLayout(False)
        Me.tlp_ultimo_contrato.ResumeLayout(False)
        Me.gb_estado.ResumeLayout(False)
        Me.gb_buscar_empleado.ResumeLayout(False)
        Me.tlp_buscar_empleado.ResumeLayout(False)
        Me.tlp_buscar_empleado.PerformLayout()
        Me.gb_observaciones.ResumeLayout(False)
        Me.tlp_observaciones.ResumeLayout(False)
        Me.tlp_observaciones.PerformLayout()
        CType(Me.dtg_observaciones, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlp_vencimiento_observ.ResumeLayout(False)
        Me.tlp_vencimiento_observ.PerformLayout()
        Me.gb_estructura_observ.ResumeLayout(False)
        Me.gb_capitulo_turno.ResumeLayout(False)
        Me.gb_subcapitulo_observ.ResumeLayout(False)
        Me.gb_categoria_observ.ResumeLayout(False)
        Me.gb_turno_observ.ResumeLayout(False)
        Me.gb_puntuaciones.ResumeLayout(False)
        Me.tlp_puntuaciones.ResumeLayout(False)
        Me.gb_punt_maxima.ResumeLayout(False)
        Me.gb_punt_minima.ResumeLayout(False)
        Me.gb_cuenta_puntuaciones.ResumeLayout(False)
        Me.gb_ultima_puntuacion.ResumeLayout(False)
        Me.tlp_ultima_puntuacion.ResumeLayout(False)
        Me.gb_puntuacion_media.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
