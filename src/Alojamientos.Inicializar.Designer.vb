Partial Class Alojamientos
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Alojamientos))
        Me.tlp_alojamientos = New System.Windows.Forms.TableLayoutPanel()
        Me.TcAlojamientos = New System.Windows.Forms.TabControl()
        Me.TpReservas = New System.Windows.Forms.TabPage()
        Me.tlp_diseño = New System.Windows.Forms.TableLayoutPanel()
        Me.gb_transporte = New System.Windows.Forms.GroupBox()
        Me.tlp_t_transporte = New System.Windows.Forms.TableLayoutPanel()
        Me.btGenerar_transporte = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.tb_t_reserv = New System.Windows.Forms.TextBox()
        Me.lb_t_reserva = New System.Windows.Forms.Label()
        Me.lb_compania = New System.Windows.Forms.Label()
        Me.cb_t_compania = New System.Windows.Forms.ComboBox()
        Me.cb_t_transporte = New System.Windows.Forms.ComboBox()
        Me.dtp_t_vuelta = New System.Windows.Forms.DateTimePicker()
        Me.lb_transporte = New System.Windows.Forms.Label()
        Me.dtp_t_ida = New System.Windows.Forms.DateTimePicker()
        Me.lb_ida = New System.Windows.Forms.Label()
        Me.lb_origen = New System.Windows.Forms.Label()
        Me.cb_t_origen = New System.Windows.Forms.ComboBox()
        Me.lb_t_destino = New System.Windows.Forms.Label()
        Me.cb_t_destino = New System.Windows.Forms.ComboBox()
        Me.ck_vuelta = New System.Windows.Forms.CheckBox()
        Me.gb_gestor = New System.Windows.Forms.GroupBox()
        Me.tlp_gestionado = New System.Windows.Forms.TableLayoutPanel()
        Me.dtp_fechagestion = New System.Windows.Forms.DateTimePicker()
        Me.lb_fecha_gestion = New System.Windows.Forms.Label()
        Me.tbGestionado_por = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tlp_informacion_empleado_hotel = New System.Windows.Forms.TableLayoutPanel()
        Me.tb_compartido = New System.Windows.Forms.TextBox()
        Me.lb_compartido = New System.Windows.Forms.Label()
        Me.lbr_observaciones = New System.Windows.Forms.TextBox()
        Me.lbr_contacto = New System.Windows.Forms.Label()
        Me.lbr_codigo_postal = New System.Windows.Forms.Label()
        Me.lbr_poblacion = New System.Windows.Forms.Label()
        Me.lbr_email_hotel = New System.Windows.Forms.Label()
        Me.lbr_telefono = New System.Windows.Forms.Label()
        Me.lb_observaciones = New System.Windows.Forms.Label()
        Me.lb_contacto = New System.Windows.Forms.Label()
        Me.lb_telefono_hotel = New System.Windows.Forms.Label()
        Me.lb_email_hotel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lb_poblacion = New System.Windows.Forms.Label()
        Me.lbr_dias_estancia = New System.Windows.Forms.Label()
        Me.lb_dias_estancia = New System.Windows.Forms.Label()
        Me.lbr_destino = New System.Windows.Forms.Label()
        Me.lb_destino = New System.Windows.Forms.Label()
        Me.lbr_contrato = New System.Windows.Forms.Label()
        Me.lb_contrato = New System.Windows.Forms.Label()
        Me.lbr_email = New System.Windows.Forms.Label()
        Me.lb_email = New System.Windows.Forms.Label()
        Me.lbr_movil = New System.Windows.Forms.Label()
        Me.lb_movil = New System.Windows.Forms.Label()
        Me.lbr_precio = New System.Windows.Forms.Label()
        Me.lbr_coordenadas = New System.Windows.Forms.Label()
        Me.lbr_direccion_hotel = New System.Windows.Forms.Label()
        Me.lbr_categoria = New System.Windows.Forms.Label()
        Me.lbr_delegacion = New System.Windows.Forms.Label()
        Me.lb_precio = New System.Windows.Forms.Label()
        Me.lb_coordenadas = New System.Windows.Forms.Label()
        Me.lb_direccion_hotel = New System.Windows.Forms.Label()
        Me.lb_categoria = New System.Windows.Forms.Label()
        Me.lb_delegacion = New System.Windows.Forms.Label()
        Me.gb_beneficiario = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.tb_id_factura = New System.Windows.Forms.TextBox()
        Me.tbN_factura = New System.Windows.Forms.TextBox()
        Me.lb_factura = New System.Windows.Forms.Label()
        Me.bt_email_reserva_hotel = New System.Windows.Forms.Button()
        Me.bt_sms_reserva_hotel = New System.Windows.Forms.Button()
        Me.cb_solicitante = New System.Windows.Forms.ComboBox()
        Me.dtp_f_solicitud = New System.Windows.Forms.DateTimePicker()
        Me.lb_f_solicitud = New System.Windows.Forms.Label()
        Me.cb_asunto_reserva = New System.Windows.Forms.ComboBox()
        Me.lb_asunto = New System.Windows.Forms.Label()
        Me.tb_id_hotel_requerido = New System.Windows.Forms.TextBox()
        Me.lb_solicitante = New System.Windows.Forms.Label()
        Me.tbId_hotel = New System.Windows.Forms.TextBox()
        Me.tbHotel = New System.Windows.Forms.TextBox()
        Me.tbCod_empleado = New System.Windows.Forms.TextBox()
        Me.tbEmpleado = New System.Windows.Forms.TextBox()
        Me.lb_empleado = New System.Windows.Forms.Label()
        Me.lb_hotel = New System.Windows.Forms.Label()
        Me.lb_reserva = New System.Windows.Forms.Label()
        Me.tbN_reserva = New System.Windows.Forms.TextBox()
        Me.bt_limpiar = New System.Windows.Forms.Button()
        Me.gb_observaciones = New System.Windows.Forms.GroupBox()
        Me.tlp_observaciones = New System.Windows.Forms.TableLayoutPanel()
        Me.lb_texto_hotel = New System.Windows.Forms.Label()
        Me.tbTexto_hotel = New System.Windows.Forms.TextBox()
        Me.lb_obs_transporte = New System.Windows.Forms.Label()
        Me.lb_obsev_hotel = New System.Windows.Forms.Label()
        Me.tbObservaciones_transporte = New System.Windows.Forms.TextBox()
        Me.tbObservaciones_hotel = New System.Windows.Forms.TextBox()
        Me.gb_Condiciones = New System.Windows.Forms.GroupBox()
        Me.tlp_condiciones_alojamiento = New System.Windows.Forms.TableLayoutPanel()
        Me.tb_destino_obra = New System.Windows.Forms.TextBox()
        Me.lb_destino_obra = New System.Windows.Forms.Label()
        Me.bt_solicitar_reserva_a_hotel = New System.Windows.Forms.Button()
        Me.cb_canal_reserva = New System.Windows.Forms.ComboBox()
        Me.dtp_checkout = New System.Windows.Forms.DateTimePicker()
        Me.lb_check_out = New System.Windows.Forms.Label()
        Me.lb_canal_reserva = New System.Windows.Forms.Label()
        Me.dtp_checkin = New System.Windows.Forms.DateTimePicker()
        Me.lb_check_in = New System.Windows.Forms.Label()
        Me.lb_tipo_habitacion = New System.Windows.Forms.Label()
        Me.cb_tipo_habitacion = New System.Windows.Forms.ComboBox()
        Me.lb_regimen_alojamiento = New System.Windows.Forms.Label()
        Me.cb_regimen = New System.Windows.Forms.ComboBox()
        Me.gb_dto_empleado = New System.Windows.Forms.GroupBox()
        Me.rb_dto_empleado_no = New System.Windows.Forms.RadioButton()
        Me.rb_dto_empleado_si = New System.Windows.Forms.RadioButton()
        Me.bt_ModificarReserva = New System.Windows.Forms.Button()
        Me.btGenerar_alojamiento = New System.Windows.Forms.Button()
        Me.tb_descuento = New System.Windows.Forms.TextBox()
        Me.tb_modo_devolucion = New System.Windows.Forms.TextBox()
        Me.ch_vehiculo = New System.Windows.Forms.CheckBox()
        Me.dgv_alojamiento_multiple = New System.Windows.Forms.DataGridView()
        Me.Codigo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Nombre = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TpHoteles = New System.Windows.Forms.TabPage()
        Me.Tlp_configurarHotel = New System.Windows.Forms.TableLayoutPanel()
        Me.tlp_datoshotel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.bth_tipo_hbtcn = New System.Windows.Forms.Button()
        Me.bth_Guardar = New System.Windows.Forms.Button()
        Me.bth_modificar = New System.Windows.Forms.Button()
        Me.tbh_destino = New System.Windows.Forms.TextBox()
        Me.tbh_telefono = New System.Windows.Forms.TextBox()
        Me.tbh_email = New System.Windows.Forms.TextBox()
        Me.lbh_destino = New System.Windows.Forms.Label()
        Me.lbh_telefono = New System.Windows.Forms.Label()
        Me.lbh_email = New System.Windows.Forms.Label()
        Me.lbh_contacto = New System.Windows.Forms.Label()
        Me.lbh_coordenadas = New System.Windows.Forms.Label()
        Me.tbh_contacto = New System.Windows.Forms.TextBox()
        Me.tbh_coordenadas = New System.Windows.Forms.TextBox()
        Me.gbh_observaciones = New System.Windows.Forms.GroupBox()
        Me.tbh_observaciones = New System.Windows.Forms.TextBox()
        Me.tlp_datoshotel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.bt_limpiar_hotel = New System.Windows.Forms.Button()
        Me.tbh_cod_hotel = New System.Windows.Forms.TextBox()
        Me.tbh_pais = New System.Windows.Forms.TextBox()
        Me.tbh_comAutonoma = New System.Windows.Forms.TextBox()
        Me.tbh_poblacion = New System.Windows.Forms.TextBox()
        Me.tbh_cpostal = New System.Windows.Forms.TextBox()
        Me.tbh_direccion = New System.Windows.Forms.TextBox()
        Me.tbh_id_hotel = New System.Windows.Forms.TextBox()
        Me.Lbh_hotel = New System.Windows.Forms.Label()
        Me.lbh_direccion = New System.Windows.Forms.Label()
        Me.lbh_poblacion = New System.Windows.Forms.Label()
        Me.lbh_cpostal = New System.Windows.Forms.Label()
        Me.lbh_provincia = New System.Windows.Forms.Label()
        Me.lbh_comAutonoma = New System.Windows.Forms.Label()
        Me.lbh_pais = New System.Windows.Forms.Label()
        Me.gbh_tiposhabitacion = New System.Windows.Forms.GroupBox()
        Me.tbh_precio_apartamento = New System.Windows.Forms.TextBox()
        Me.ckh_apartamento = New System.Windows.Forms.CheckBox()
        Me.tbh_precio_triple = New System.Windows.Forms.TextBox()
        Me.tbh_precio_doble = New System.Windows.Forms.TextBox()
        Me.tbh_precio_dui = New System.Windows.Forms.TextBox()
        Me.ckh_triple = New System.Windows.Forms.CheckBox()
        Me.ckh_doble = New System.Windows.Forms.CheckBox()
        Me.ckh_dui = New System.Windows.Forms.CheckBox()
        Me.cbh_provincia = New System.Windows.Forms.ComboBox()
        Me.TpListReservas = New System.Windows.Forms.TabPage()
        Me.TpListViajes = New System.Windows.Forms.TabPage()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.tlp_alojamientos.SuspendLayout()
        Me.TcAlojamientos.SuspendLayout()
        Me.TpReservas.SuspendLayout()
        Me.tlp_diseño.SuspendLayout()
        Me.gb_transporte.SuspendLayout()
        Me.tlp_t_transporte.SuspendLayout()
        Me.gb_gestor.SuspendLayout()
        Me.tlp_gestionado.SuspendLayout()
        Me.tlp_informacion_empleado_hotel.SuspendLayout()
        Me.gb_beneficiario.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.gb_observaciones.SuspendLayout()
        Me.tlp_observaciones.SuspendLayout()
        Me.gb_Condiciones.SuspendLayout()
        Me.tlp_condiciones_alojamiento.SuspendLayout()
        Me.gb_dto_empleado.SuspendLayout()
        CType(Me.dgv_alojamiento_multiple, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TpHoteles.SuspendLayout()
        Me.Tlp_configurarHotel.SuspendLayout()
        Me.tlp_datoshotel2.SuspendLayout()
        Me.gbh_observaciones.SuspendLayout()
        Me.tlp_datoshotel1.SuspendLayout()
        Me.gbh_tiposhabitacion.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlp_alojamientos
        '
        Me.tlp_alojamientos.ColumnCount = 2
        Me.tlp_alojamientos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tlp_alojamientos.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.tlp_alojamientos.Controls.Add(Me.TcAlojamientos, 1, 1)
        Me.tlp_alojamientos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_alojamientos.Location = New System.Drawing.Point(0, 0)
        Me.tlp_alojamientos.Name = "tlp_alojamientos"
        Me.tlp_alojamientos.RowCount = 3
        Me.tlp_alojamientos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.0!))
        Me.tlp_alojamientos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 46.0!))
        Me.tlp_alojamientos.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 46.0!))
        Me.tlp_alojamientos.Size = New System.Drawing.Size(1442, 678)
        Me.tlp_alojamientos.TabIndex = 3
        '
        'TcAlojamientos
        '
        Me.TcAlojamientos.Controls.Add(Me.TpReservas)
        Me.TcAlojamientos.Controls.Add(Me.TpHoteles)
        Me.TcAlojamientos.Controls.Add(Me.TpListReservas)
        Me.TcAlojamientos.Controls.Add(Me.TpListViajes)
        Me.TcAlojamientos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TcAlojamientos.Location = New System.Drawing.Point(579, 57)
        Me.TcAlojamientos.Name = "TcAlojamientos"
        Me.TcAlojamientos.Padding = New System.Drawing.Point(30, 5)
        Me.tlp_alojamientos.SetRowSpan(Me.TcAlojamientos, 2)
        Me.TcAlojamientos.SelectedIndex = 0
        Me.TcAlojamientos.Size = New System.Drawing.Size(860, 618)
        Me.TcAlojamientos.TabIndex = 0
        '
        'TpReservas
        '
        Me.TpReservas.Controls.Add(Me.tlp_diseño)
        Me.TpReservas.Location = New System.Drawing.Point(4, 26)
        Me.TpReservas.Name = "TpReservas"
        Me.TpReservas.Padding = New System.Windows.Forms.Padding(3)
        Me.TpReservas.Size = New System.Drawing.Size(852, 588)
        Me.TpReservas.TabIndex = 0
        Me.TpReservas.Text = "Reservas"
        Me.TpReservas.UseVisualStyleBackColor = True
        '
        'tlp_diseño
        '
        Me.tlp_diseño.ColumnCount = 3
        Me.tlp_diseño.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_diseño.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_diseño.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_diseño.Controls.Add(Me.gb_transporte, 2, 2)
        Me.tlp_diseño.Controls.Add(Me.gb_gestor, 0, 0)
        Me.tlp_diseño.Controls.Add(Me.tlp_informacion_empleado_hotel, 1, 3)
        Me.tlp_diseño.Controls.Add(Me.gb_beneficiario, 0, 1)
        Me.tlp_diseño.Controls.Add(Me.gb_observaciones, 0, 2)
        Me.tlp_diseño.Controls.Add(Me.gb_Condiciones, 2, 1)
        Me.tlp_diseño.Controls.Add(Me.dgv_alojamiento_multiple, 0, 3)
        Me.tlp_diseño.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_diseño.Location = New System.Drawing.Point(3, 3)
        Me.tlp_diseño.Name = "tlp_diseño"
        Me.tlp_diseño.RowCount = 4
        Me.tlp_diseño.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_diseño.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.tlp_diseño.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_diseño.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.tlp_diseño.Size = New System.Drawing.Size(846, 582)
        Me.tlp_diseño.TabIndex = 14
        '
        'gb_transporte
        '
        Me.gb_transporte.Controls.Add(Me.tlp_t_transporte)
        Me.gb_transporte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_transporte.Location = New System.Drawing.Point(422, 232)
        Me.gb_transporte.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_transporte.Name = "gb_transporte"
        Me.gb_transporte.Size = New System.Drawing.Size(424, 145)
        Me.gb_transporte.TabIndex = 13
        Me.gb_transporte.TabStop = False
        Me.gb_transporte.Text = "Transporte"
        '
        'tlp_t_transporte
        '
        Me.tlp_t_transporte.ColumnCount = 6
        Me.tlp_t_transporte.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.tlp_t_transporte.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_t_transporte.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.0!))
        Me.tlp_t_transporte.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 18.0!))
        Me.tlp_t_transporte.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.0!))
        Me.tlp_t_transporte.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 18.0!))
        Me.tlp_t_transporte.Controls.Add(Me.btGenerar_transporte, 0, 3)
        Me.tlp_t_transporte.Controls.Add(Me.Button4, 4, 3)
        Me.tlp_t_transporte.Controls.Add(Me.tb_t_reserv, 4, 1)
        Me.tlp_t_transporte.Controls.Add(Me.lb_t_reserva, 3, 1)
        Me.tlp_t_transporte.Controls.Add(Me.lb_compania, 3, 2)
        Me.tlp_t_transporte.Controls.Add(Me.cb_t_compania, 4, 2)
        Me.tlp_t_transporte.Controls.Add(Me.cb_t_transporte, 1, 2)
        Me.tlp_t_transporte.Controls.Add(Me.dtp_t_vuelta, 5, 0)
        Me.tlp_t_transporte.Controls.Add(Me.lb_transporte, 0, 2)
        Me.tlp_t_transporte.Controls.Add(Me.dtp_t_ida, 3, 0)
        Me.tlp_t_transporte.Controls.Add(Me.lb_ida, 2, 0)
        Me.tlp_t_transporte.Controls.Add(Me.lb_origen, 0, 0)
        Me.tlp_t_transporte.Controls.Add(Me.cb_t_origen, 1, 0)
        Me.tlp_t_transporte.Controls.Add(Me.lb_t_destino, 0, 1)
        Me.tlp_t_transporte.Controls.Add(Me.cb_t_destino, 1, 1)
        Me.tlp_t_transporte.Controls.Add(Me.ck_vuelta, 4, 0)
        Me.tlp_t_transporte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_t_transporte.Location = New System.Drawing.Point(3, 16)
        Me.tlp_t_transporte.Name = "tlp_t_transporte"
        Me.tlp_t_transporte.RowCount = 4
        Me.tlp_t_transporte.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_t_transporte.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_t_transporte.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_t_transporte.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_t_transporte.Size = New System.Drawing.Size(418, 126)
        Me.tlp_t_transporte.TabIndex = 0
        '
        'btGenerar_transporte
        '
        Me.btGenerar_transporte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btGenerar_transporte.Location = New System.Drawing.Point(3, 96)
        Me.btGenerar_transporte.Name = "btGenerar_transporte"
        Me.btGenerar_transporte.Size = New System.Drawing.Size(56, 27)
        Me.btGenerar_transporte.TabIndex = 22
        Me.btGenerar_transporte.Text = "Generar"
        Me.btGenerar_transporte.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.tlp_t_transporte.SetColumnSpan(Me.Button4, 2)
        Me.Button4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button4.Location = New System.Drawing.Point(277, 96)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(138, 27)
        Me.Button4.TabIndex = 21
        Me.Button4.Text = "Solicitar por E-mail"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'tb_t_reserv
        '
        Me.tlp_t_transporte.SetColumnSpan(Me.tb_t_reserv, 2)
        Me.tb_t_reserv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_t_reserv.Location = New System.Drawing.Point(275, 32)
        Me.tb_t_reserv.Margin = New System.Windows.Forms.Padding(1)
        Me.tb_t_reserv.Name = "tb_t_reserv"
        Me.tb_t_reserv.Size = New System.Drawing.Size(142, 20)
        Me.tb_t_reserv.TabIndex = 19
        '
        'lb_t_reserva
        '
        Me.lb_t_reserva.AutoSize = True
        Me.lb_t_reserva.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_t_reserva.Location = New System.Drawing.Point(202, 34)
        Me.lb_t_reserva.Margin = New System.Windows.Forms.Padding(3)
        Me.lb_t_reserva.Name = "lb_t_reserva"
        Me.lb_t_reserva.Padding = New System.Windows.Forms.Padding(1)
        Me.lb_t_reserva.Size = New System.Drawing.Size(69, 25)
        Me.lb_t_reserva.TabIndex = 18
        Me.lb_t_reserva.Text = "Nº Reserva"
        Me.lb_t_reserva.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lb_compania
        '
        Me.lb_compania.AutoSize = True
        Me.lb_compania.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_compania.Location = New System.Drawing.Point(202, 62)
        Me.lb_compania.Name = "lb_compania"
        Me.lb_compania.Size = New System.Drawing.Size(69, 31)
        Me.lb_compania.TabIndex = 17
        Me.lb_compania.Text = "Compañia"
        Me.lb_compania.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cb_t_compania
        '
        Me.cb_t_compania.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_t_compania.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.tlp_t_transporte.SetColumnSpan(Me.cb_t_compania, 2)
        Me.cb_t_compania.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_t_compania.FormattingEnabled = True
        Me.cb_t_compania.Location = New System.Drawing.Point(275, 63)
        Me.cb_t_compania.Margin = New System.Windows.Forms.Padding(1)
        Me.cb_t_compania.Name = "cb_t_compania"
        Me.cb_t_compania.Size = New System.Drawing.Size(142, 21)
        Me.cb_t_compania.TabIndex = 16
        '
        'cb_t_transporte
        '
        Me.cb_t_transporte.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_t_transporte.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.tlp_t_transporte.SetColumnSpan(Me.cb_t_transporte, 2)
        Me.cb_t_transporte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_t_transporte.FormattingEnabled = True
        Me.cb_t_transporte.Location = New System.Drawing.Point(63, 63)
        Me.cb_t_transporte.Margin = New System.Windows.Forms.Padding(1)
        Me.cb_t_transporte.Name = "cb_t_transporte"
        Me.cb_t_transporte.Size = New System.Drawing.Size(135, 21)
        Me.cb_t_transporte.TabIndex = 15
        '
        'dtp_t_vuelta
        '
        Me.dtp_t_vuelta.CustomFormat = " "
        Me.dtp_t_vuelta.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_t_vuelta.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtp_t_vuelta.Location = New System.Drawing.Point(341, 1)
        Me.dtp_t_vuelta.Margin = New System.Windows.Forms.Padding(1)
        Me.dtp_t_vuelta.Name = "dtp_t_vuelta"
        Me.dtp_t_vuelta.Size = New System.Drawing.Size(76, 20)
        Me.dtp_t_vuelta.TabIndex = 13
        Me.dtp_t_vuelta.Visible = False
        '
        'lb_transporte
        '
        Me.lb_transporte.AutoSize = True
        Me.lb_transporte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_transporte.Location = New System.Drawing.Point(3, 62)
        Me.lb_transporte.Name = "lb_transporte"
        Me.lb_transporte.Size = New System.Drawing.Size(56, 31)
        Me.lb_transporte.TabIndex = 14
        Me.lb_transporte.Text = "Transporte"
        Me.lb_transporte.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtp_t_ida
        '
        Me.dtp_t_ida.CustomFormat = " "
        Me.dtp_t_ida.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_t_ida.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtp_t_ida.Location = New System.Drawing.Point(200, 1)
        Me.dtp_t_ida.Margin = New System.Windows.Forms.Padding(1)
        Me.dtp_t_ida.Name = "dtp_t_ida"
        Me.dtp_t_ida.Size = New System.Drawing.Size(73, 20)
        Me.dtp_t_ida.TabIndex = 11
        '
        'lb_ida
        '
        Me.lb_ida.AutoSize = True
        Me.lb_ida.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_ida.Location = New System.Drawing.Point(169, 0)
        Me.lb_ida.Name = "lb_ida"
        Me.lb_ida.Size = New System.Drawing.Size(27, 31)
        Me.lb_ida.TabIndex = 10
        Me.lb_ida.Text = "Ida"
        Me.lb_ida.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lb_origen
        '
        Me.lb_origen.AutoSize = True
        Me.lb_origen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_origen.Location = New System.Drawing.Point(3, 0)
        Me.lb_origen.Name = "lb_origen"
        Me.lb_origen.Size = New System.Drawing.Size(56, 31)
        Me.lb_origen.TabIndex = 1
        Me.lb_origen.Text = "Origen"
        Me.lb_origen.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cb_t_origen
        '
        Me.cb_t_origen.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_t_origen.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cb_t_origen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_t_origen.FormattingEnabled = True
        Me.cb_t_origen.Location = New System.Drawing.Point(63, 1)
        Me.cb_t_origen.Margin = New System.Windows.Forms.Padding(1)
        Me.cb_t_origen.Name = "cb_t_origen"
        Me.cb_t_origen.Size = New System.Drawing.Size(102, 21)
        Me.cb_t_origen.TabIndex = 2
        '
        'lb_t_destino
        '
        Me.lb_t_destino.AutoSize = True
        Me.lb_t_destino.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_t_destino.Location = New System.Drawing.Point(3, 31)
        Me.lb_t_destino.Name = "lb_t_destino"
        Me.lb_t_destino.Size = New System.Drawing.Size(56, 31)
        Me.lb_t_destino.TabIndex = 3
        Me.lb_t_destino.Text = "Destino"
        Me.lb_t_destino.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cb_t_destino
        '
        Me.cb_t_destino.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_t_destino.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cb_t_destino.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_t_destino.FormattingEnabled = True
        Me.cb_t_destino.Location = New System.Drawing.Point(63, 32)
        Me.cb_t_destino.Margin = New System.Windows.Forms.Padding(1)
        Me.cb_t_destino.Name = "cb_t_destino"
        Me.cb_t_destino.Size = New System.Drawing.Size(102, 21)
        Me.cb_t_destino.TabIndex = 4
        '
        'ck_vuelta
        '
        Me.ck_vuelta.AutoSize = True
        Me.ck_vuelta.Location = New System.Drawing.Point(277, 3)
        Me.ck_vuelta.Name = "ck_vuelta"
        Me.ck_vuelta.Size = New System.Drawing.Size(56, 17)
        Me.ck_vuelta.TabIndex = 23
        Me.ck_vuelta.Text = "Vuelta"
        Me.ck_vuelta.UseVisualStyleBackColor = True
        '
        'gb_gestor
        '
        Me.tlp_diseño.SetColumnSpan(Me.gb_gestor, 3)
        Me.gb_gestor.Controls.Add(Me.tlp_gestionado)
        Me.gb_gestor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_gestor.Location = New System.Drawing.Point(3, 3)
        Me.gb_gestor.Name = "gb_gestor"
        Me.gb_gestor.Size = New System.Drawing.Size(840, 52)
        Me.gb_gestor.TabIndex = 8
        Me.gb_gestor.TabStop = False
        Me.gb_gestor.Text = "Gestionado por"
        '
        'tlp_gestionado
        '
        Me.tlp_gestionado.ColumnCount = 8
        Me.tlp_gestionado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_gestionado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.tlp_gestionado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_gestionado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_gestionado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_gestionado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_gestionado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_gestionado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_gestionado.Controls.Add(Me.dtp_fechagestion, 3, 0)
        Me.tlp_gestionado.Controls.Add(Me.lb_fecha_gestion, 2, 0)
        Me.tlp_gestionado.Controls.Add(Me.tbGestionado_por, 1, 0)
        Me.tlp_gestionado.Controls.Add(Me.Label3, 0, 0)
        Me.tlp_gestionado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_gestionado.Location = New System.Drawing.Point(3, 16)
        Me.tlp_gestionado.Name = "tlp_gestionado"
        Me.tlp_gestionado.RowCount = 1
        Me.tlp_gestionado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_gestionado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33.0!))
        Me.tlp_gestionado.Size = New System.Drawing.Size(834, 33)
        Me.tlp_gestionado.TabIndex = 0
        '
        'dtp_fechagestion
        '
        Me.dtp_fechagestion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_fechagestion.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_fechagestion.Location = New System.Drawing.Point(419, 3)
        Me.dtp_fechagestion.Name = "dtp_fechagestion"
        Me.dtp_fechagestion.Size = New System.Drawing.Size(77, 20)
        Me.dtp_fechagestion.TabIndex = 9
        '
        'lb_fecha_gestion
        '
        Me.lb_fecha_gestion.AutoSize = True
        Me.lb_fecha_gestion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_fecha_gestion.Location = New System.Drawing.Point(336, 0)
        Me.lb_fecha_gestion.Name = "lb_fecha_gestion"
        Me.lb_fecha_gestion.Size = New System.Drawing.Size(77, 33)
        Me.lb_fecha_gestion.TabIndex = 8
        Me.lb_fecha_gestion.Text = "Fecha Gestión"
        Me.lb_fecha_gestion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbGestionado_por
        '
        Me.tbGestionado_por.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbGestionado_por.Location = New System.Drawing.Point(86, 3)
        Me.tbGestionado_por.Name = "tbGestionado_por"
        Me.tbGestionado_por.ReadOnly = True
        Me.tbGestionado_por.Size = New System.Drawing.Size(244, 20)
        Me.tbGestionado_por.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.Location = New System.Drawing.Point(3, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 33)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Nombre"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tlp_informacion_empleado_hotel
        '
        Me.tlp_informacion_empleado_hotel.ColumnCount = 6
        Me.tlp_diseño.SetColumnSpan(Me.tlp_informacion_empleado_hotel, 2)
        Me.tlp_informacion_empleado_hotel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.tlp_informacion_empleado_hotel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlp_informacion_empleado_hotel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.tlp_informacion_empleado_hotel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 38.88889!))
        Me.tlp_informacion_empleado_hotel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.tlp_informacion_empleado_hotel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.tlp_informacion_empleado_hotel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_informacion_empleado_hotel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_informacion_empleado_hotel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_informacion_empleado_hotel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.tb_compartido, 1, 9)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lb_compartido, 0, 9)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lbr_observaciones, 3, 6)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lbr_contacto, 3, 5)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lbr_codigo_postal, 5, 3)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lbr_poblacion, 3, 3)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lbr_email_hotel, 3, 4)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lbr_telefono, 5, 4)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lb_observaciones, 2, 6)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lb_contacto, 2, 5)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lb_telefono_hotel, 4, 4)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lb_email_hotel, 2, 4)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.Label1, 4, 3)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lb_poblacion, 2, 3)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lbr_dias_estancia, 5, 1)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lb_dias_estancia, 4, 1)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lbr_destino, 3, 2)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lb_destino, 2, 2)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lbr_contrato, 1, 4)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lb_contrato, 0, 4)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lbr_email, 1, 3)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lb_email, 0, 3)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lbr_movil, 1, 2)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lb_movil, 0, 2)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lbr_precio, 5, 0)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lbr_coordenadas, 3, 1)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lbr_direccion_hotel, 3, 0)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lbr_categoria, 1, 1)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lbr_delegacion, 1, 0)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lb_precio, 4, 0)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lb_coordenadas, 2, 1)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lb_direccion_hotel, 2, 0)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lb_categoria, 0, 1)
        Me.tlp_informacion_empleado_hotel.Controls.Add(Me.lb_delegacion, 0, 0)
        Me.tlp_informacion_empleado_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_informacion_empleado_hotel.Location = New System.Drawing.Point(214, 380)
        Me.tlp_informacion_empleado_hotel.Name = "tlp_informacion_empleado_hotel"
        Me.tlp_informacion_empleado_hotel.RowCount = 10
        Me.tlp_informacion_empleado_hotel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_informacion_empleado_hotel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_informacion_empleado_hotel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_informacion_empleado_hotel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_informacion_empleado_hotel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_informacion_empleado_hotel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_informacion_empleado_hotel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_informacion_empleado_hotel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_informacion_empleado_hotel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_informacion_empleado_hotel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_informacion_empleado_hotel.Size = New System.Drawing.Size(629, 199)
        Me.tlp_informacion_empleado_hotel.TabIndex = 12
        '
        'tb_compartido
        '
        Me.tlp_informacion_empleado_hotel.SetColumnSpan(Me.tb_compartido, 5)
        Me.tb_compartido.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_compartido.Location = New System.Drawing.Point(72, 174)
        Me.tb_compartido.Name = "tb_compartido"
        Me.tb_compartido.Size = New System.Drawing.Size(554, 20)
        Me.tb_compartido.TabIndex = 34
        '
        'lb_compartido
        '
        Me.lb_compartido.AutoSize = True
        Me.lb_compartido.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_compartido.Location = New System.Drawing.Point(2, 173)
        Me.lb_compartido.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_compartido.Name = "lb_compartido"
        Me.lb_compartido.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_compartido.Size = New System.Drawing.Size(65, 24)
        Me.lb_compartido.TabIndex = 33
        Me.lb_compartido.Text = "Compartido"
        Me.lb_compartido.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbr_observaciones
        '
        Me.tlp_informacion_empleado_hotel.SetColumnSpan(Me.lbr_observaciones, 3)
        Me.lbr_observaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbr_observaciones.ForeColor = System.Drawing.Color.Blue
        Me.lbr_observaciones.Location = New System.Drawing.Point(245, 117)
        Me.lbr_observaciones.Multiline = True
        Me.lbr_observaciones.Name = "lbr_observaciones"
        Me.tlp_informacion_empleado_hotel.SetRowSpan(Me.lbr_observaciones, 3)
        Me.lbr_observaciones.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lbr_observaciones.Size = New System.Drawing.Size(381, 51)
        Me.lbr_observaciones.TabIndex = 32
        '
        'lbr_contacto
        '
        Me.lbr_contacto.AutoEllipsis = True
        Me.lbr_contacto.AutoSize = True
        Me.lbr_contacto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbr_contacto.ForeColor = System.Drawing.Color.Blue
        Me.lbr_contacto.Location = New System.Drawing.Point(244, 97)
        Me.lbr_contacto.Margin = New System.Windows.Forms.Padding(2)
        Me.lbr_contacto.Name = "lbr_contacto"
        Me.lbr_contacto.Padding = New System.Windows.Forms.Padding(2)
        Me.lbr_contacto.Size = New System.Drawing.Size(240, 15)
        Me.lbr_contacto.TabIndex = 31
        Me.lbr_contacto.Text = "_"
        Me.lbr_contacto.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbr_codigo_postal
        '
        Me.lbr_codigo_postal.AutoEllipsis = True
        Me.lbr_codigo_postal.AutoSize = True
        Me.lbr_codigo_postal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbr_codigo_postal.ForeColor = System.Drawing.Color.Blue
        Me.lbr_codigo_postal.Location = New System.Drawing.Point(557, 59)
        Me.lbr_codigo_postal.Margin = New System.Windows.Forms.Padding(2)
        Me.lbr_codigo_postal.Name = "lbr_codigo_postal"
        Me.lbr_codigo_postal.Padding = New System.Windows.Forms.Padding(2)
        Me.lbr_codigo_postal.Size = New System.Drawing.Size(70, 15)
        Me.lbr_codigo_postal.TabIndex = 30
        Me.lbr_codigo_postal.Text = "_"
        Me.lbr_codigo_postal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbr_poblacion
        '
        Me.lbr_poblacion.AutoEllipsis = True
        Me.lbr_poblacion.AutoSize = True
        Me.lbr_poblacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbr_poblacion.ForeColor = System.Drawing.Color.Blue
        Me.lbr_poblacion.Location = New System.Drawing.Point(244, 59)
        Me.lbr_poblacion.Margin = New System.Windows.Forms.Padding(2)
        Me.lbr_poblacion.Name = "lbr_poblacion"
        Me.lbr_poblacion.Padding = New System.Windows.Forms.Padding(2)
        Me.lbr_poblacion.Size = New System.Drawing.Size(240, 15)
        Me.lbr_poblacion.TabIndex = 29
        Me.lbr_poblacion.Text = "_"
        Me.lbr_poblacion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbr_email_hotel
        '
        Me.lbr_email_hotel.AutoEllipsis = True
        Me.lbr_email_hotel.AutoSize = True
        Me.lbr_email_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbr_email_hotel.ForeColor = System.Drawing.Color.Blue
        Me.lbr_email_hotel.Location = New System.Drawing.Point(244, 78)
        Me.lbr_email_hotel.Margin = New System.Windows.Forms.Padding(2)
        Me.lbr_email_hotel.Name = "lbr_email_hotel"
        Me.lbr_email_hotel.Padding = New System.Windows.Forms.Padding(2)
        Me.lbr_email_hotel.Size = New System.Drawing.Size(240, 15)
        Me.lbr_email_hotel.TabIndex = 28
        Me.lbr_email_hotel.Text = "_"
        Me.lbr_email_hotel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbr_telefono
        '
        Me.lbr_telefono.AutoEllipsis = True
        Me.lbr_telefono.AutoSize = True
        Me.lbr_telefono.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbr_telefono.ForeColor = System.Drawing.Color.Blue
        Me.lbr_telefono.Location = New System.Drawing.Point(557, 78)
        Me.lbr_telefono.Margin = New System.Windows.Forms.Padding(2)
        Me.lbr_telefono.Name = "lbr_telefono"
        Me.lbr_telefono.Padding = New System.Windows.Forms.Padding(2)
        Me.lbr_telefono.Size = New System.Drawing.Size(70, 15)
        Me.lbr_telefono.TabIndex = 27
        Me.lbr_telefono.Text = "_"
        Me.lbr_telefono.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_observaciones
        '
        Me.lb_observaciones.AutoSize = True
        Me.lb_observaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_observaciones.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb_observaciones.Location = New System.Drawing.Point(175, 116)
        Me.lb_observaciones.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_observaciones.Name = "lb_observaciones"
        Me.lb_observaciones.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_observaciones.Size = New System.Drawing.Size(65, 15)
        Me.lb_observaciones.TabIndex = 25
        Me.lb_observaciones.Text = "Observaciones"
        Me.lb_observaciones.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_contacto
        '
        Me.lb_contacto.AutoSize = True
        Me.lb_contacto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_contacto.Location = New System.Drawing.Point(175, 97)
        Me.lb_contacto.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_contacto.Name = "lb_contacto"
        Me.lb_contacto.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_contacto.Size = New System.Drawing.Size(65, 15)
        Me.lb_contacto.TabIndex = 24
        Me.lb_contacto.Text = "Contacto"
        Me.lb_contacto.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_telefono_hotel
        '
        Me.lb_telefono_hotel.AutoSize = True
        Me.lb_telefono_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_telefono_hotel.Location = New System.Drawing.Point(488, 78)
        Me.lb_telefono_hotel.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_telefono_hotel.Name = "lb_telefono_hotel"
        Me.lb_telefono_hotel.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_telefono_hotel.Size = New System.Drawing.Size(65, 15)
        Me.lb_telefono_hotel.TabIndex = 23
        Me.lb_telefono_hotel.Text = "Teléfono"
        Me.lb_telefono_hotel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_email_hotel
        '
        Me.lb_email_hotel.AutoSize = True
        Me.lb_email_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_email_hotel.Location = New System.Drawing.Point(175, 78)
        Me.lb_email_hotel.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_email_hotel.Name = "lb_email_hotel"
        Me.lb_email_hotel.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_email_hotel.Size = New System.Drawing.Size(65, 15)
        Me.lb_email_hotel.TabIndex = 22
        Me.lb_email_hotel.Text = "E-mail"
        Me.lb_email_hotel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(488, 59)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(2)
        Me.Label1.Size = New System.Drawing.Size(65, 15)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "C. Postal"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_poblacion
        '
        Me.lb_poblacion.AutoSize = True
        Me.lb_poblacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_poblacion.Location = New System.Drawing.Point(175, 59)
        Me.lb_poblacion.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_poblacion.Name = "lb_poblacion"
        Me.lb_poblacion.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_poblacion.Size = New System.Drawing.Size(65, 15)
        Me.lb_poblacion.TabIndex = 20
        Me.lb_poblacion.Text = "Poblacion"
        Me.lb_poblacion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbr_dias_estancia
        '
        Me.lbr_dias_estancia.AutoEllipsis = True
        Me.lbr_dias_estancia.AutoSize = True
        Me.lbr_dias_estancia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbr_dias_estancia.ForeColor = System.Drawing.Color.Blue
        Me.lbr_dias_estancia.Location = New System.Drawing.Point(557, 21)
        Me.lbr_dias_estancia.Margin = New System.Windows.Forms.Padding(2)
        Me.lbr_dias_estancia.Name = "lbr_dias_estancia"
        Me.lbr_dias_estancia.Padding = New System.Windows.Forms.Padding(2)
        Me.lbr_dias_estancia.Size = New System.Drawing.Size(70, 15)
        Me.lbr_dias_estancia.TabIndex = 19
        Me.lbr_dias_estancia.Text = "_"
        Me.lbr_dias_estancia.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_dias_estancia
        '
        Me.lb_dias_estancia.AutoSize = True
        Me.lb_dias_estancia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_dias_estancia.Location = New System.Drawing.Point(488, 21)
        Me.lb_dias_estancia.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_dias_estancia.Name = "lb_dias_estancia"
        Me.lb_dias_estancia.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_dias_estancia.Size = New System.Drawing.Size(65, 15)
        Me.lb_dias_estancia.TabIndex = 18
        Me.lb_dias_estancia.Text = "Dias Estancia"
        Me.lb_dias_estancia.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbr_destino
        '
        Me.lbr_destino.AutoEllipsis = True
        Me.lbr_destino.AutoSize = True
        Me.lbr_destino.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbr_destino.ForeColor = System.Drawing.Color.Blue
        Me.lbr_destino.Location = New System.Drawing.Point(244, 40)
        Me.lbr_destino.Margin = New System.Windows.Forms.Padding(2)
        Me.lbr_destino.Name = "lbr_destino"
        Me.lbr_destino.Padding = New System.Windows.Forms.Padding(2)
        Me.lbr_destino.Size = New System.Drawing.Size(240, 15)
        Me.lbr_destino.TabIndex = 17
        Me.lbr_destino.Text = "_"
        Me.lbr_destino.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_destino
        '
        Me.lb_destino.AutoSize = True
        Me.lb_destino.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_destino.Location = New System.Drawing.Point(175, 40)
        Me.lb_destino.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_destino.Name = "lb_destino"
        Me.lb_destino.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_destino.Size = New System.Drawing.Size(65, 15)
        Me.lb_destino.TabIndex = 16
        Me.lb_destino.Text = "Destino"
        Me.lb_destino.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbr_contrato
        '
        Me.lbr_contrato.AutoEllipsis = True
        Me.lbr_contrato.AutoSize = True
        Me.lbr_contrato.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbr_contrato.ForeColor = System.Drawing.Color.Blue
        Me.lbr_contrato.Location = New System.Drawing.Point(71, 78)
        Me.lbr_contrato.Margin = New System.Windows.Forms.Padding(2)
        Me.lbr_contrato.Name = "lbr_contrato"
        Me.lbr_contrato.Padding = New System.Windows.Forms.Padding(2)
        Me.lbr_contrato.Size = New System.Drawing.Size(100, 15)
        Me.lbr_contrato.TabIndex = 15
        Me.lbr_contrato.Text = "_"
        Me.lbr_contrato.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_contrato
        '
        Me.lb_contrato.AutoSize = True
        Me.lb_contrato.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_contrato.Location = New System.Drawing.Point(2, 78)
        Me.lb_contrato.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_contrato.Name = "lb_contrato"
        Me.lb_contrato.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_contrato.Size = New System.Drawing.Size(65, 15)
        Me.lb_contrato.TabIndex = 14
        Me.lb_contrato.Text = "Contrato"
        Me.lb_contrato.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbr_email
        '
        Me.lbr_email.AutoEllipsis = True
        Me.lbr_email.AutoSize = True
        Me.lbr_email.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbr_email.ForeColor = System.Drawing.Color.Blue
        Me.lbr_email.Location = New System.Drawing.Point(71, 59)
        Me.lbr_email.Margin = New System.Windows.Forms.Padding(2)
        Me.lbr_email.Name = "lbr_email"
        Me.lbr_email.Padding = New System.Windows.Forms.Padding(2)
        Me.lbr_email.Size = New System.Drawing.Size(100, 15)
        Me.lbr_email.TabIndex = 13
        Me.lbr_email.Text = "_"
        Me.lbr_email.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_email
        '
        Me.lb_email.AutoSize = True
        Me.lb_email.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_email.Location = New System.Drawing.Point(2, 59)
        Me.lb_email.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_email.Name = "lb_email"
        Me.lb_email.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_email.Size = New System.Drawing.Size(65, 15)
        Me.lb_email.TabIndex = 12
        Me.lb_email.Text = "E-mail"
        Me.lb_email.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbr_movil
        '
        Me.lbr_movil.AutoEllipsis = True
        Me.lbr_movil.AutoSize = True
        Me.lbr_movil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbr_movil.ForeColor = System.Drawing.Color.Blue
        Me.lbr_movil.Location = New System.Drawing.Point(71, 40)
        Me.lbr_movil.Margin = New System.Windows.Forms.Padding(2)
        Me.lbr_movil.Name = "lbr_movil"
        Me.lbr_movil.Padding = New System.Windows.Forms.Padding(2)
        Me.lbr_movil.Size = New System.Drawing.Size(100, 15)
        Me.lbr_movil.TabIndex = 11
        Me.lbr_movil.Text = "_"
        Me.lbr_movil.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_movil
        '
        Me.lb_movil.AutoSize = True
        Me.lb_movil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_movil.Location = New System.Drawing.Point(2, 40)
        Me.lb_movil.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_movil.Name = "lb_movil"
        Me.lb_movil.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_movil.Size = New System.Drawing.Size(65, 15)
        Me.lb_movil.TabIndex = 10
        Me.lb_movil.Text = "Móvil"
        Me.lb_movil.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbr_precio
        '
        Me.lbr_precio.AutoEllipsis = True
        Me.lbr_precio.AutoSize = True
        Me.lbr_precio.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbr_precio.ForeColor = System.Drawing.Color.Blue
        Me.lbr_precio.Location = New System.Drawing.Point(557, 2)
        Me.lbr_precio.Margin = New System.Windows.Forms.Padding(2)
        Me.lbr_precio.Name = "lbr_precio"
        Me.lbr_precio.Padding = New System.Windows.Forms.Padding(2)
        Me.lbr_precio.Size = New System.Drawing.Size(70, 15)
        Me.lbr_precio.TabIndex = 9
        Me.lbr_precio.Text = "_"
        Me.lbr_precio.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbr_coordenadas
        '
        Me.lbr_coordenadas.AutoEllipsis = True
        Me.lbr_coordenadas.AutoSize = True
        Me.lbr_coordenadas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbr_coordenadas.ForeColor = System.Drawing.Color.Blue
        Me.lbr_coordenadas.Location = New System.Drawing.Point(244, 21)
        Me.lbr_coordenadas.Margin = New System.Windows.Forms.Padding(2)
        Me.lbr_coordenadas.Name = "lbr_coordenadas"
        Me.lbr_coordenadas.Padding = New System.Windows.Forms.Padding(2)
        Me.lbr_coordenadas.Size = New System.Drawing.Size(240, 15)
        Me.lbr_coordenadas.TabIndex = 8
        Me.lbr_coordenadas.Text = "_"
        Me.lbr_coordenadas.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbr_direccion_hotel
        '
        Me.lbr_direccion_hotel.AutoEllipsis = True
        Me.lbr_direccion_hotel.AutoSize = True
        Me.lbr_direccion_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbr_direccion_hotel.ForeColor = System.Drawing.Color.Blue
        Me.lbr_direccion_hotel.Location = New System.Drawing.Point(244, 2)
        Me.lbr_direccion_hotel.Margin = New System.Windows.Forms.Padding(2)
        Me.lbr_direccion_hotel.Name = "lbr_direccion_hotel"
        Me.lbr_direccion_hotel.Padding = New System.Windows.Forms.Padding(2)
        Me.lbr_direccion_hotel.Size = New System.Drawing.Size(240, 15)
        Me.lbr_direccion_hotel.TabIndex = 7
        Me.lbr_direccion_hotel.Text = "_"
        Me.lbr_direccion_hotel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbr_categoria
        '
        Me.lbr_categoria.AutoEllipsis = True
        Me.lbr_categoria.AutoSize = True
        Me.lbr_categoria.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbr_categoria.ForeColor = System.Drawing.Color.Blue
        Me.lbr_categoria.Location = New System.Drawing.Point(71, 21)
        Me.lbr_categoria.Margin = New System.Windows.Forms.Padding(2)
        Me.lbr_categoria.Name = "lbr_categoria"
        Me.lbr_categoria.Padding = New System.Windows.Forms.Padding(2)
        Me.lbr_categoria.Size = New System.Drawing.Size(100, 15)
        Me.lbr_categoria.TabIndex = 6
        Me.lbr_categoria.Text = "_"
        Me.lbr_categoria.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbr_delegacion
        '
        Me.lbr_delegacion.AutoEllipsis = True
        Me.lbr_delegacion.AutoSize = True
        Me.lbr_delegacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbr_delegacion.ForeColor = System.Drawing.Color.Blue
        Me.lbr_delegacion.Location = New System.Drawing.Point(71, 2)
        Me.lbr_delegacion.Margin = New System.Windows.Forms.Padding(2)
        Me.lbr_delegacion.Name = "lbr_delegacion"
        Me.lbr_delegacion.Padding = New System.Windows.Forms.Padding(2)
        Me.lbr_delegacion.Size = New System.Drawing.Size(100, 15)
        Me.lbr_delegacion.TabIndex = 5
        Me.lbr_delegacion.Text = "_"
        Me.lbr_delegacion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_precio
        '
        Me.lb_precio.AutoSize = True
        Me.lb_precio.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_precio.Location = New System.Drawing.Point(488, 2)
        Me.lb_precio.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_precio.Name = "lb_precio"
        Me.lb_precio.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_precio.Size = New System.Drawing.Size(65, 15)
        Me.lb_precio.TabIndex = 4
        Me.lb_precio.Text = "Precio"
        Me.lb_precio.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_coordenadas
        '
        Me.lb_coordenadas.AutoSize = True
        Me.lb_coordenadas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_coordenadas.Location = New System.Drawing.Point(175, 21)
        Me.lb_coordenadas.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_coordenadas.Name = "lb_coordenadas"
        Me.lb_coordenadas.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_coordenadas.Size = New System.Drawing.Size(65, 15)
        Me.lb_coordenadas.TabIndex = 3
        Me.lb_coordenadas.Text = "Coordenadas"
        Me.lb_coordenadas.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_direccion_hotel
        '
        Me.lb_direccion_hotel.AutoSize = True
        Me.lb_direccion_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_direccion_hotel.Location = New System.Drawing.Point(175, 2)
        Me.lb_direccion_hotel.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_direccion_hotel.Name = "lb_direccion_hotel"
        Me.lb_direccion_hotel.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_direccion_hotel.Size = New System.Drawing.Size(65, 15)
        Me.lb_direccion_hotel.TabIndex = 2
        Me.lb_direccion_hotel.Text = "Direc. Hotel"
        Me.lb_direccion_hotel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_categoria
        '
        Me.lb_categoria.AutoSize = True
        Me.lb_categoria.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_categoria.Location = New System.Drawing.Point(2, 21)
        Me.lb_categoria.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_categoria.Name = "lb_categoria"
        Me.lb_categoria.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_categoria.Size = New System.Drawing.Size(65, 15)
        Me.lb_categoria.TabIndex = 1
        Me.lb_categoria.Text = "Categoría"
        Me.lb_categoria.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_delegacion
        '
        Me.lb_delegacion.AutoSize = True
        Me.lb_delegacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_delegacion.Location = New System.Drawing.Point(2, 2)
        Me.lb_delegacion.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_delegacion.Name = "lb_delegacion"
        Me.lb_delegacion.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_delegacion.Size = New System.Drawing.Size(65, 15)
        Me.lb_delegacion.TabIndex = 0
        Me.lb_delegacion.Text = "Delegación"
        Me.lb_delegacion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gb_beneficiario
        '
        Me.tlp_diseño.SetColumnSpan(Me.gb_beneficiario, 2)
        Me.gb_beneficiario.Controls.Add(Me.TableLayoutPanel2)
        Me.gb_beneficiario.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_beneficiario.Location = New System.Drawing.Point(0, 58)
        Me.gb_beneficiario.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_beneficiario.Name = "gb_beneficiario"
        Me.gb_beneficiario.Size = New System.Drawing.Size(422, 174)
        Me.gb_beneficiario.TabIndex = 9
        Me.gb_beneficiario.TabStop = False
        Me.gb_beneficiario.Text = "Empleado / Hotel / Solicitante"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 5
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.tb_id_factura, 2, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.tbN_factura, 1, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.lb_factura, 0, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.bt_email_reserva_hotel, 3, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.bt_sms_reserva_hotel, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.cb_solicitante, 1, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.dtp_f_solicitud, 1, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.lb_f_solicitud, 0, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.cb_asunto_reserva, 3, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.lb_asunto, 2, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.tb_id_hotel_requerido, 4, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lb_solicitante, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.tbId_hotel, 4, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.tbHotel, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.tbCod_empleado, 4, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.tbEmpleado, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lb_empleado, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lb_hotel, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.lb_reserva, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.tbN_reserva, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.bt_limpiar, 4, 4)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 6
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(416, 155)
        Me.TableLayoutPanel2.TabIndex = 17
        '
        'tb_id_factura
        '
        Me.tb_id_factura.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_id_factura.Location = New System.Drawing.Point(169, 128)
        Me.tb_id_factura.Name = "tb_id_factura"
        Me.tb_id_factura.ReadOnly = True
        Me.tb_id_factura.Size = New System.Drawing.Size(77, 20)
        Me.tb_id_factura.TabIndex = 36
        Me.tb_id_factura.Visible = False
        '
        'tbN_factura
        '
        Me.tbN_factura.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbN_factura.Location = New System.Drawing.Point(86, 128)
        Me.tbN_factura.Name = "tbN_factura"
        Me.tbN_factura.ReadOnly = True
        Me.tbN_factura.Size = New System.Drawing.Size(77, 20)
        Me.tbN_factura.TabIndex = 35
        '
        'lb_factura
        '
        Me.lb_factura.AutoSize = True
        Me.lb_factura.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_factura.Location = New System.Drawing.Point(3, 128)
        Me.lb_factura.Margin = New System.Windows.Forms.Padding(3)
        Me.lb_factura.Name = "lb_factura"
        Me.lb_factura.Padding = New System.Windows.Forms.Padding(1)
        Me.lb_factura.Size = New System.Drawing.Size(77, 24)
        Me.lb_factura.TabIndex = 34
        Me.lb_factura.Text = "Nº Factura"
        Me.lb_factura.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'bt_email_reserva_hotel
        '
        Me.bt_email_reserva_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_email_reserva_hotel.Location = New System.Drawing.Point(252, 28)
        Me.bt_email_reserva_hotel.Name = "bt_email_reserva_hotel"
        Me.bt_email_reserva_hotel.Size = New System.Drawing.Size(77, 19)
        Me.bt_email_reserva_hotel.TabIndex = 33
        Me.bt_email_reserva_hotel.Text = "E-mail"
        Me.bt_email_reserva_hotel.UseVisualStyleBackColor = True
        '
        'bt_sms_reserva_hotel
        '
        Me.bt_sms_reserva_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_sms_reserva_hotel.Location = New System.Drawing.Point(169, 28)
        Me.bt_sms_reserva_hotel.Name = "bt_sms_reserva_hotel"
        Me.bt_sms_reserva_hotel.Size = New System.Drawing.Size(77, 19)
        Me.bt_sms_reserva_hotel.TabIndex = 32
        Me.bt_sms_reserva_hotel.Text = "SMS"
        Me.bt_sms_reserva_hotel.UseVisualStyleBackColor = True
        '
        'cb_solicitante
        '
        Me.cb_solicitante.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_solicitante.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.TableLayoutPanel2.SetColumnSpan(Me.cb_solicitante, 3)
        Me.cb_solicitante.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_solicitante.FormattingEnabled = True
        Me.cb_solicitante.Location = New System.Drawing.Point(84, 76)
        Me.cb_solicitante.Margin = New System.Windows.Forms.Padding(1)
        Me.cb_solicitante.Name = "cb_solicitante"
        Me.cb_solicitante.Size = New System.Drawing.Size(247, 21)
        Me.cb_solicitante.TabIndex = 30
        '
        'dtp_f_solicitud
        '
        Me.dtp_f_solicitud.CustomFormat = " "
        Me.dtp_f_solicitud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_f_solicitud.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtp_f_solicitud.Location = New System.Drawing.Point(84, 101)
        Me.dtp_f_solicitud.Margin = New System.Windows.Forms.Padding(1)
        Me.dtp_f_solicitud.Name = "dtp_f_solicitud"
        Me.dtp_f_solicitud.Size = New System.Drawing.Size(81, 20)
        Me.dtp_f_solicitud.TabIndex = 29
        '
        'lb_f_solicitud
        '
        Me.lb_f_solicitud.AutoSize = True
        Me.lb_f_solicitud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_f_solicitud.Location = New System.Drawing.Point(3, 103)
        Me.lb_f_solicitud.Margin = New System.Windows.Forms.Padding(3)
        Me.lb_f_solicitud.Name = "lb_f_solicitud"
        Me.lb_f_solicitud.Padding = New System.Windows.Forms.Padding(1)
        Me.lb_f_solicitud.Size = New System.Drawing.Size(77, 19)
        Me.lb_f_solicitud.TabIndex = 28
        Me.lb_f_solicitud.Text = "F. Solicitud"
        Me.lb_f_solicitud.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cb_asunto_reserva
        '
        Me.cb_asunto_reserva.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_asunto_reserva.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cb_asunto_reserva.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_asunto_reserva.FormattingEnabled = True
        Me.cb_asunto_reserva.Location = New System.Drawing.Point(250, 101)
        Me.cb_asunto_reserva.Margin = New System.Windows.Forms.Padding(1)
        Me.cb_asunto_reserva.Name = "cb_asunto_reserva"
        Me.cb_asunto_reserva.Size = New System.Drawing.Size(81, 21)
        Me.cb_asunto_reserva.TabIndex = 27
        '
        'lb_asunto
        '
        Me.lb_asunto.AutoSize = True
        Me.lb_asunto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_asunto.Location = New System.Drawing.Point(169, 100)
        Me.lb_asunto.Name = "lb_asunto"
        Me.lb_asunto.Size = New System.Drawing.Size(77, 25)
        Me.lb_asunto.TabIndex = 26
        Me.lb_asunto.Text = "Asunto"
        Me.lb_asunto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tb_id_hotel_requerido
        '
        Me.tb_id_hotel_requerido.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_id_hotel_requerido.Location = New System.Drawing.Point(335, 28)
        Me.tb_id_hotel_requerido.Name = "tb_id_hotel_requerido"
        Me.tb_id_hotel_requerido.ReadOnly = True
        Me.tb_id_hotel_requerido.Size = New System.Drawing.Size(78, 20)
        Me.tb_id_hotel_requerido.TabIndex = 24
        Me.tb_id_hotel_requerido.Visible = False
        '
        'lb_solicitante
        '
        Me.lb_solicitante.AutoSize = True
        Me.lb_solicitante.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_solicitante.Location = New System.Drawing.Point(3, 78)
        Me.lb_solicitante.Margin = New System.Windows.Forms.Padding(3)
        Me.lb_solicitante.Name = "lb_solicitante"
        Me.lb_solicitante.Padding = New System.Windows.Forms.Padding(1)
        Me.lb_solicitante.Size = New System.Drawing.Size(77, 19)
        Me.lb_solicitante.TabIndex = 21
        Me.lb_solicitante.Text = "Solicitante"
        Me.lb_solicitante.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbId_hotel
        '
        Me.tbId_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbId_hotel.Location = New System.Drawing.Point(335, 53)
        Me.tbId_hotel.Name = "tbId_hotel"
        Me.tbId_hotel.ReadOnly = True
        Me.tbId_hotel.Size = New System.Drawing.Size(78, 20)
        Me.tbId_hotel.TabIndex = 20
        '
        'tbHotel
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.tbHotel, 3)
        Me.tbHotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbHotel.Location = New System.Drawing.Point(86, 53)
        Me.tbHotel.Name = "tbHotel"
        Me.tbHotel.ReadOnly = True
        Me.tbHotel.Size = New System.Drawing.Size(243, 20)
        Me.tbHotel.TabIndex = 19
        '
        'tbCod_empleado
        '
        Me.tbCod_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbCod_empleado.Location = New System.Drawing.Point(335, 3)
        Me.tbCod_empleado.Name = "tbCod_empleado"
        Me.tbCod_empleado.ReadOnly = True
        Me.tbCod_empleado.Size = New System.Drawing.Size(78, 20)
        Me.tbCod_empleado.TabIndex = 18
        '
        'tbEmpleado
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.tbEmpleado, 3)
        Me.tbEmpleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbEmpleado.Location = New System.Drawing.Point(86, 3)
        Me.tbEmpleado.Name = "tbEmpleado"
        Me.tbEmpleado.ReadOnly = True
        Me.tbEmpleado.Size = New System.Drawing.Size(243, 20)
        Me.tbEmpleado.TabIndex = 17
        '
        'lb_empleado
        '
        Me.lb_empleado.AutoSize = True
        Me.lb_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_empleado.Location = New System.Drawing.Point(3, 3)
        Me.lb_empleado.Margin = New System.Windows.Forms.Padding(3)
        Me.lb_empleado.Name = "lb_empleado"
        Me.lb_empleado.Padding = New System.Windows.Forms.Padding(1)
        Me.lb_empleado.Size = New System.Drawing.Size(77, 19)
        Me.lb_empleado.TabIndex = 0
        Me.lb_empleado.Text = "Nombre"
        Me.lb_empleado.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lb_hotel
        '
        Me.lb_hotel.AutoSize = True
        Me.lb_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_hotel.Location = New System.Drawing.Point(3, 53)
        Me.lb_hotel.Margin = New System.Windows.Forms.Padding(3)
        Me.lb_hotel.Name = "lb_hotel"
        Me.lb_hotel.Padding = New System.Windows.Forms.Padding(1)
        Me.lb_hotel.Size = New System.Drawing.Size(77, 19)
        Me.lb_hotel.TabIndex = 2
        Me.lb_hotel.Text = "Hotel"
        Me.lb_hotel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lb_reserva
        '
        Me.lb_reserva.AutoSize = True
        Me.lb_reserva.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_reserva.Location = New System.Drawing.Point(3, 28)
        Me.lb_reserva.Margin = New System.Windows.Forms.Padding(3)
        Me.lb_reserva.Name = "lb_reserva"
        Me.lb_reserva.Padding = New System.Windows.Forms.Padding(1)
        Me.lb_reserva.Size = New System.Drawing.Size(77, 19)
        Me.lb_reserva.TabIndex = 4
        Me.lb_reserva.Text = "Nº Reserva"
        Me.lb_reserva.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbN_reserva
        '
        Me.tbN_reserva.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbN_reserva.Location = New System.Drawing.Point(86, 28)
        Me.tbN_reserva.Name = "tbN_reserva"
        Me.tbN_reserva.ReadOnly = True
        Me.tbN_reserva.Size = New System.Drawing.Size(77, 20)
        Me.tbN_reserva.TabIndex = 8
        '
        'bt_limpiar
        '
        Me.bt_limpiar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_limpiar.Location = New System.Drawing.Point(332, 100)
        Me.bt_limpiar.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_limpiar.Name = "bt_limpiar"
        Me.bt_limpiar.Size = New System.Drawing.Size(84, 25)
        Me.bt_limpiar.TabIndex = 25
        Me.bt_limpiar.Text = "Limpiar"
        Me.bt_limpiar.UseVisualStyleBackColor = True
        '
        'gb_observaciones
        '
        Me.tlp_diseño.SetColumnSpan(Me.gb_observaciones, 2)
        Me.gb_observaciones.Controls.Add(Me.tlp_observaciones)
        Me.gb_observaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_observaciones.Location = New System.Drawing.Point(0, 232)
        Me.gb_observaciones.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_observaciones.Name = "gb_observaciones"
        Me.gb_observaciones.Size = New System.Drawing.Size(422, 145)
        Me.gb_observaciones.TabIndex = 11
        Me.gb_observaciones.TabStop = False
        Me.gb_observaciones.Text = "Observaciones"
        '
        'tlp_observaciones
        '
        Me.tlp_observaciones.ColumnCount = 2
        Me.tlp_observaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_observaciones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 80.0!))
        Me.tlp_observaciones.Controls.Add(Me.lb_texto_hotel, 0, 1)
        Me.tlp_observaciones.Controls.Add(Me.tbTexto_hotel, 1, 1)
        Me.tlp_observaciones.Controls.Add(Me.lb_obs_transporte, 0, 2)
        Me.tlp_observaciones.Controls.Add(Me.lb_obsev_hotel, 0, 0)
        Me.tlp_observaciones.Controls.Add(Me.tbObservaciones_transporte, 1, 2)
        Me.tlp_observaciones.Controls.Add(Me.tbObservaciones_hotel, 1, 0)
        Me.tlp_observaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_observaciones.Location = New System.Drawing.Point(3, 16)
        Me.tlp_observaciones.Name = "tlp_observaciones"
        Me.tlp_observaciones.RowCount = 3
        Me.tlp_observaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlp_observaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlp_observaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlp_observaciones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_observaciones.Size = New System.Drawing.Size(416, 126)
        Me.tlp_observaciones.TabIndex = 0
        '
        'lb_texto_hotel
        '
        Me.lb_texto_hotel.AutoSize = True
        Me.lb_texto_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_texto_hotel.Location = New System.Drawing.Point(2, 44)
        Me.lb_texto_hotel.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_texto_hotel.Name = "lb_texto_hotel"
        Me.lb_texto_hotel.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_texto_hotel.Size = New System.Drawing.Size(79, 38)
        Me.lb_texto_hotel.TabIndex = 12
        Me.lb_texto_hotel.Text = "Texto Hotel"
        Me.lb_texto_hotel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tbTexto_hotel
        '
        Me.tbTexto_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbTexto_hotel.Location = New System.Drawing.Point(86, 45)
        Me.tbTexto_hotel.Multiline = True
        Me.tbTexto_hotel.Name = "tbTexto_hotel"
        Me.tbTexto_hotel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbTexto_hotel.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbTexto_hotel.Size = New System.Drawing.Size(327, 36)
        Me.tbTexto_hotel.TabIndex = 11
        '
        'lb_obs_transporte
        '
        Me.lb_obs_transporte.AutoSize = True
        Me.lb_obs_transporte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_obs_transporte.Location = New System.Drawing.Point(2, 86)
        Me.lb_obs_transporte.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_obs_transporte.Name = "lb_obs_transporte"
        Me.lb_obs_transporte.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_obs_transporte.Size = New System.Drawing.Size(79, 38)
        Me.lb_obs_transporte.TabIndex = 10
        Me.lb_obs_transporte.Text = "Transporte"
        Me.lb_obs_transporte.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lb_obsev_hotel
        '
        Me.lb_obsev_hotel.AutoSize = True
        Me.lb_obsev_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_obsev_hotel.Location = New System.Drawing.Point(2, 2)
        Me.lb_obsev_hotel.Margin = New System.Windows.Forms.Padding(2)
        Me.lb_obsev_hotel.Name = "lb_obsev_hotel"
        Me.lb_obsev_hotel.Padding = New System.Windows.Forms.Padding(2)
        Me.lb_obsev_hotel.Size = New System.Drawing.Size(79, 38)
        Me.lb_obsev_hotel.TabIndex = 9
        Me.lb_obsev_hotel.Text = "Internas"
        Me.lb_obsev_hotel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tbObservaciones_transporte
        '
        Me.tbObservaciones_transporte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbObservaciones_transporte.Location = New System.Drawing.Point(86, 87)
        Me.tbObservaciones_transporte.Multiline = True
        Me.tbObservaciones_transporte.Name = "tbObservaciones_transporte"
        Me.tbObservaciones_transporte.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbObservaciones_transporte.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbObservaciones_transporte.Size = New System.Drawing.Size(327, 36)
        Me.tbObservaciones_transporte.TabIndex = 8
        '
        'tbObservaciones_hotel
        '
        Me.tbObservaciones_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbObservaciones_hotel.Location = New System.Drawing.Point(86, 3)
        Me.tbObservaciones_hotel.Multiline = True
        Me.tbObservaciones_hotel.Name = "tbObservaciones_hotel"
        Me.tbObservaciones_hotel.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbObservaciones_hotel.Size = New System.Drawing.Size(327, 36)
        Me.tbObservaciones_hotel.TabIndex = 7
        '
        'gb_Condiciones
        '
        Me.gb_Condiciones.Controls.Add(Me.tlp_condiciones_alojamiento)
        Me.gb_Condiciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_Condiciones.Location = New System.Drawing.Point(422, 58)
        Me.gb_Condiciones.Margin = New System.Windows.Forms.Padding(0)
        Me.gb_Condiciones.Name = "gb_Condiciones"
        Me.gb_Condiciones.Size = New System.Drawing.Size(424, 174)
        Me.gb_Condiciones.TabIndex = 10
        Me.gb_Condiciones.TabStop = False
        Me.gb_Condiciones.Text = "Regimen Alojamiento"
        '
        'tlp_condiciones_alojamiento
        '
        Me.tlp_condiciones_alojamiento.ColumnCount = 5
        Me.tlp_condiciones_alojamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_condiciones_alojamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_condiciones_alojamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_condiciones_alojamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_condiciones_alojamiento.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.tb_destino_obra, 3, 2)
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.lb_destino_obra, 2, 2)
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.bt_solicitar_reserva_a_hotel, 3, 4)
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.cb_canal_reserva, 1, 2)
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.dtp_checkout, 4, 1)
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.lb_check_out, 3, 1)
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.lb_canal_reserva, 0, 2)
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.dtp_checkin, 4, 0)
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.lb_check_in, 3, 0)
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.lb_tipo_habitacion, 0, 0)
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.cb_tipo_habitacion, 1, 0)
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.lb_regimen_alojamiento, 0, 1)
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.cb_regimen, 1, 1)
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.gb_dto_empleado, 0, 3)
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.bt_ModificarReserva, 4, 3)
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.btGenerar_alojamiento, 3, 3)
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.tb_descuento, 1, 3)
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.tb_modo_devolucion, 1, 4)
        Me.tlp_condiciones_alojamiento.Controls.Add(Me.ch_vehiculo, 2, 3)
        Me.tlp_condiciones_alojamiento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_condiciones_alojamiento.Location = New System.Drawing.Point(3, 16)
        Me.tlp_condiciones_alojamiento.Name = "tlp_condiciones_alojamiento"
        Me.tlp_condiciones_alojamiento.RowCount = 5
        Me.tlp_condiciones_alojamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_condiciones_alojamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_condiciones_alojamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_condiciones_alojamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_condiciones_alojamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlp_condiciones_alojamiento.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_condiciones_alojamiento.Size = New System.Drawing.Size(418, 155)
        Me.tlp_condiciones_alojamiento.TabIndex = 0
        '
        'tb_destino_obra
        '
        Me.tlp_condiciones_alojamiento.SetColumnSpan(Me.tb_destino_obra, 2)
        Me.tb_destino_obra.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_destino_obra.Location = New System.Drawing.Point(252, 65)
        Me.tb_destino_obra.Name = "tb_destino_obra"
        Me.tb_destino_obra.Size = New System.Drawing.Size(163, 20)
        Me.tb_destino_obra.TabIndex = 27
        '
        'lb_destino_obra
        '
        Me.lb_destino_obra.AutoSize = True
        Me.lb_destino_obra.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_destino_obra.Location = New System.Drawing.Point(169, 62)
        Me.lb_destino_obra.Name = "lb_destino_obra"
        Me.lb_destino_obra.Size = New System.Drawing.Size(77, 31)
        Me.lb_destino_obra.TabIndex = 26
        Me.lb_destino_obra.Text = "Destino obra"
        Me.lb_destino_obra.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'bt_solicitar_reserva_a_hotel
        '
        Me.tlp_condiciones_alojamiento.SetColumnSpan(Me.bt_solicitar_reserva_a_hotel, 2)
        Me.bt_solicitar_reserva_a_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_solicitar_reserva_a_hotel.Location = New System.Drawing.Point(252, 127)
        Me.bt_solicitar_reserva_a_hotel.Name = "bt_solicitar_reserva_a_hotel"
        Me.bt_solicitar_reserva_a_hotel.Size = New System.Drawing.Size(163, 25)
        Me.bt_solicitar_reserva_a_hotel.TabIndex = 22
        Me.bt_solicitar_reserva_a_hotel.Text = "Solicitar por E-mail"
        Me.bt_solicitar_reserva_a_hotel.UseVisualStyleBackColor = True
        '
        'cb_canal_reserva
        '
        Me.cb_canal_reserva.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_canal_reserva.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cb_canal_reserva.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_canal_reserva.FormattingEnabled = True
        Me.cb_canal_reserva.Location = New System.Drawing.Point(84, 63)
        Me.cb_canal_reserva.Margin = New System.Windows.Forms.Padding(1)
        Me.cb_canal_reserva.Name = "cb_canal_reserva"
        Me.cb_canal_reserva.Size = New System.Drawing.Size(81, 21)
        Me.cb_canal_reserva.TabIndex = 15
        '
        'dtp_checkout
        '
        Me.dtp_checkout.CustomFormat = " "
        Me.dtp_checkout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_checkout.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtp_checkout.Location = New System.Drawing.Point(333, 32)
        Me.dtp_checkout.Margin = New System.Windows.Forms.Padding(1)
        Me.dtp_checkout.Name = "dtp_checkout"
        Me.dtp_checkout.Size = New System.Drawing.Size(84, 20)
        Me.dtp_checkout.TabIndex = 13
        '
        'lb_check_out
        '
        Me.lb_check_out.AutoSize = True
        Me.lb_check_out.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_check_out.Location = New System.Drawing.Point(252, 31)
        Me.lb_check_out.Name = "lb_check_out"
        Me.lb_check_out.Size = New System.Drawing.Size(77, 31)
        Me.lb_check_out.TabIndex = 12
        Me.lb_check_out.Text = "Check Out"
        Me.lb_check_out.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lb_canal_reserva
        '
        Me.lb_canal_reserva.AutoSize = True
        Me.lb_canal_reserva.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_canal_reserva.Location = New System.Drawing.Point(3, 62)
        Me.lb_canal_reserva.Name = "lb_canal_reserva"
        Me.lb_canal_reserva.Size = New System.Drawing.Size(77, 31)
        Me.lb_canal_reserva.TabIndex = 14
        Me.lb_canal_reserva.Text = "Canal Reserva"
        Me.lb_canal_reserva.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtp_checkin
        '
        Me.dtp_checkin.CausesValidation = False
        Me.dtp_checkin.CustomFormat = " "
        Me.dtp_checkin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_checkin.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtp_checkin.Location = New System.Drawing.Point(333, 1)
        Me.dtp_checkin.Margin = New System.Windows.Forms.Padding(1)
        Me.dtp_checkin.Name = "dtp_checkin"
        Me.dtp_checkin.Size = New System.Drawing.Size(84, 20)
        Me.dtp_checkin.TabIndex = 11
        '
        'lb_check_in
        '
        Me.lb_check_in.AutoSize = True
        Me.lb_check_in.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_check_in.Location = New System.Drawing.Point(252, 0)
        Me.lb_check_in.Name = "lb_check_in"
        Me.lb_check_in.Size = New System.Drawing.Size(77, 31)
        Me.lb_check_in.TabIndex = 10
        Me.lb_check_in.Text = "Check In"
        Me.lb_check_in.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lb_tipo_habitacion
        '
        Me.lb_tipo_habitacion.AutoSize = True
        Me.lb_tipo_habitacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_tipo_habitacion.Location = New System.Drawing.Point(3, 0)
        Me.lb_tipo_habitacion.Name = "lb_tipo_habitacion"
        Me.lb_tipo_habitacion.Size = New System.Drawing.Size(77, 31)
        Me.lb_tipo_habitacion.TabIndex = 1
        Me.lb_tipo_habitacion.Text = "Tipo Habitación"
        Me.lb_tipo_habitacion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cb_tipo_habitacion
        '
        Me.cb_tipo_habitacion.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_tipo_habitacion.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cb_tipo_habitacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_tipo_habitacion.FormattingEnabled = True
        Me.cb_tipo_habitacion.Location = New System.Drawing.Point(84, 1)
        Me.cb_tipo_habitacion.Margin = New System.Windows.Forms.Padding(1)
        Me.cb_tipo_habitacion.Name = "cb_tipo_habitacion"
        Me.cb_tipo_habitacion.Size = New System.Drawing.Size(81, 21)
        Me.cb_tipo_habitacion.TabIndex = 2
        '
        'lb_regimen_alojamiento
        '
        Me.lb_regimen_alojamiento.AutoSize = True
        Me.lb_regimen_alojamiento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_regimen_alojamiento.Location = New System.Drawing.Point(3, 31)
        Me.lb_regimen_alojamiento.Name = "lb_regimen_alojamiento"
        Me.lb_regimen_alojamiento.Size = New System.Drawing.Size(77, 31)
        Me.lb_regimen_alojamiento.TabIndex = 3
        Me.lb_regimen_alojamiento.Text = "Regimen"
        Me.lb_regimen_alojamiento.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cb_regimen
        '
        Me.cb_regimen.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_regimen.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cb_regimen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_regimen.FormattingEnabled = True
        Me.cb_regimen.Location = New System.Drawing.Point(84, 32)
        Me.cb_regimen.Margin = New System.Windows.Forms.Padding(1)
        Me.cb_regimen.Name = "cb_regimen"
        Me.cb_regimen.Size = New System.Drawing.Size(81, 21)
        Me.cb_regimen.TabIndex = 4
        '
        'gb_dto_empleado
        '
        Me.gb_dto_empleado.Controls.Add(Me.rb_dto_empleado_no)
        Me.gb_dto_empleado.Controls.Add(Me.rb_dto_empleado_si)
        Me.gb_dto_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_dto_empleado.Location = New System.Drawing.Point(3, 96)
        Me.gb_dto_empleado.Name = "gb_dto_empleado"
        Me.tlp_condiciones_alojamiento.SetRowSpan(Me.gb_dto_empleado, 2)
        Me.gb_dto_empleado.Size = New System.Drawing.Size(77, 56)
        Me.gb_dto_empleado.TabIndex = 29
        Me.gb_dto_empleado.TabStop = False
        Me.gb_dto_empleado.Text = "Dto. Empl."
        '
        'rb_dto_empleado_no
        '
        Me.rb_dto_empleado_no.AutoSize = True
        Me.rb_dto_empleado_no.Checked = True
        Me.rb_dto_empleado_no.Location = New System.Drawing.Point(43, 24)
        Me.rb_dto_empleado_no.Name = "rb_dto_empleado_no"
        Me.rb_dto_empleado_no.Size = New System.Drawing.Size(39, 17)
        Me.rb_dto_empleado_no.TabIndex = 1
        Me.rb_dto_empleado_no.TabStop = True
        Me.rb_dto_empleado_no.Text = "No"
        Me.rb_dto_empleado_no.UseVisualStyleBackColor = True
        '
        'rb_dto_empleado_si
        '
        Me.rb_dto_empleado_si.AutoSize = True
        Me.rb_dto_empleado_si.Location = New System.Drawing.Point(3, 24)
        Me.rb_dto_empleado_si.Name = "rb_dto_empleado_si"
        Me.rb_dto_empleado_si.Size = New System.Drawing.Size(36, 17)
        Me.rb_dto_empleado_si.TabIndex = 0
        Me.rb_dto_empleado_si.Text = "Sí"
        Me.rb_dto_empleado_si.UseVisualStyleBackColor = True
        '
        'bt_ModificarReserva
        '
        Me.bt_ModificarReserva.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_ModificarReserva.Enabled = False
        Me.bt_ModificarReserva.Location = New System.Drawing.Point(335, 96)
        Me.bt_ModificarReserva.Name = "bt_ModificarReserva"
        Me.bt_ModificarReserva.Size = New System.Drawing.Size(80, 25)
        Me.bt_ModificarReserva.TabIndex = 23
        Me.bt_ModificarReserva.Text = "Modificar"
        Me.bt_ModificarReserva.UseVisualStyleBackColor = True
        '
        'btGenerar_alojamiento
        '
        Me.btGenerar_alojamiento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btGenerar_alojamiento.Location = New System.Drawing.Point(252, 96)
        Me.btGenerar_alojamiento.Name = "btGenerar_alojamiento"
        Me.btGenerar_alojamiento.Size = New System.Drawing.Size(77, 25)
        Me.btGenerar_alojamiento.TabIndex = 23
        Me.btGenerar_alojamiento.Text = "Generar"
        Me.btGenerar_alojamiento.UseVisualStyleBackColor = True
        '
        'tb_descuento
        '
        Me.tb_descuento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_descuento.Enabled = False
        Me.tb_descuento.Location = New System.Drawing.Point(86, 96)
        Me.tb_descuento.Name = "tb_descuento"
        Me.tb_descuento.Size = New System.Drawing.Size(77, 20)
        Me.tb_descuento.TabIndex = 25
        '
        'tb_modo_devolucion
        '
        Me.tlp_condiciones_alojamiento.SetColumnSpan(Me.tb_modo_devolucion, 2)
        Me.tb_modo_devolucion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_modo_devolucion.Enabled = False
        Me.tb_modo_devolucion.Location = New System.Drawing.Point(86, 127)
        Me.tb_modo_devolucion.Name = "tb_modo_devolucion"
        Me.tb_modo_devolucion.Size = New System.Drawing.Size(160, 20)
        Me.tb_modo_devolucion.TabIndex = 28
        '
        'ch_vehiculo
        '
        Me.ch_vehiculo.AutoSize = True
        Me.ch_vehiculo.Location = New System.Drawing.Point(169, 96)
        Me.ch_vehiculo.Name = "ch_vehiculo"
        Me.ch_vehiculo.Size = New System.Drawing.Size(75, 17)
        Me.ch_vehiculo.TabIndex = 30
        Me.ch_vehiculo.Text = "Solicita vh"
        Me.ch_vehiculo.UseVisualStyleBackColor = True
        '
        'dgv_alojamiento_multiple
        '
        Me.dgv_alojamiento_multiple.AllowUserToAddRows = False
        Me.dgv_alojamiento_multiple.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.dgv_alojamiento_multiple.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_alojamiento_multiple.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Codigo, Me.Nombre})
        Me.dgv_alojamiento_multiple.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_alojamiento_multiple.Location = New System.Drawing.Point(3, 380)
        Me.dgv_alojamiento_multiple.Name = "dgv_alojamiento_multiple"
        Me.dgv_alojamiento_multiple.Size = New System.Drawing.Size(205, 199)
        Me.dgv_alojamiento_multiple.TabIndex = 14
        '
        'Codigo
        '
        Me.Codigo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.Codigo.Frozen = True
        Me.Codigo.HeaderText = "Codigo"
        Me.Codigo.Name = "Codigo"
        Me.Codigo.ReadOnly = True
        Me.Codigo.Width = 65
        '
        'Nombre
        '
        Me.Nombre.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.Nombre.Frozen = True
        Me.Nombre.HeaderText = "Nombre"
        Me.Nombre.Name = "Nombre"
        Me.Nombre.ReadOnly = True
        Me.Nombre.Width = 69
        '
        'TpHoteles
        '
        Me.TpHoteles.Controls.Add(Me.Tlp_configurarHotel)
        Me.TpHoteles.Location = New System.Drawing.Point(4, 26)
        Me.TpHoteles.Name = "TpHoteles"
        Me.TpHoteles.Padding = New System.Windows.Forms.Padding(3)
        Me.TpHoteles.Size = New System.Drawing.Size(852, 588)
        Me.TpHoteles.TabIndex = 1
        Me.TpHoteles.Text = "Hoteles"
        Me.TpHoteles.UseVisualStyleBackColor = True
        '
        'Tlp_configurarHotel
        '
        Me.Tlp_configurarHotel.ColumnCount = 2
        Me.Tlp_configurarHotel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.Tlp_configurarHotel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.Tlp_configurarHotel.Controls.Add(Me.tlp_datoshotel2, 1, 0)
        Me.Tlp_configurarHotel.Controls.Add(Me.tlp_datoshotel1, 0, 0)
        Me.Tlp_configurarHotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tlp_configurarHotel.Location = New System.Drawing.Point(3, 3)
        Me.Tlp_configurarHotel.Name = "Tlp_configurarHotel"
        Me.Tlp_configurarHotel.RowCount = 2
        Me.Tlp_configurarHotel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.Tlp_configurarHotel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.Tlp_configurarHotel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.Tlp_configurarHotel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.Tlp_configurarHotel.Size = New System.Drawing.Size(846, 582)
        Me.Tlp_configurarHotel.TabIndex = 0
        '
        'tlp_datoshotel2
        '
        Me.tlp_datoshotel2.ColumnCount = 4
        Me.tlp_datoshotel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_datoshotel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_datoshotel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_datoshotel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_datoshotel2.Controls.Add(Me.bth_tipo_hbtcn, 0, 9)
        Me.tlp_datoshotel2.Controls.Add(Me.bth_Guardar, 2, 9)
        Me.tlp_datoshotel2.Controls.Add(Me.bth_modificar, 3, 9)
        Me.tlp_datoshotel2.Controls.Add(Me.tbh_destino, 1, 0)
        Me.tlp_datoshotel2.Controls.Add(Me.tbh_telefono, 1, 1)
        Me.tlp_datoshotel2.Controls.Add(Me.tbh_email, 1, 2)
        Me.tlp_datoshotel2.Controls.Add(Me.lbh_destino, 0, 0)
        Me.tlp_datoshotel2.Controls.Add(Me.lbh_telefono, 0, 1)
        Me.tlp_datoshotel2.Controls.Add(Me.lbh_email, 0, 2)
        Me.tlp_datoshotel2.Controls.Add(Me.lbh_contacto, 0, 3)
        Me.tlp_datoshotel2.Controls.Add(Me.lbh_coordenadas, 0, 4)
        Me.tlp_datoshotel2.Controls.Add(Me.tbh_contacto, 1, 3)
        Me.tlp_datoshotel2.Controls.Add(Me.tbh_coordenadas, 1, 4)
        Me.tlp_datoshotel2.Controls.Add(Me.gbh_observaciones, 0, 6)
        Me.tlp_datoshotel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_datoshotel2.Location = New System.Drawing.Point(426, 3)
        Me.tlp_datoshotel2.Name = "tlp_datoshotel2"
        Me.tlp_datoshotel2.RowCount = 10
        Me.tlp_datoshotel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel2.Size = New System.Drawing.Size(417, 285)
        Me.tlp_datoshotel2.TabIndex = 2
        '
        'bth_tipo_hbtcn
        '
        Me.bth_tipo_hbtcn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bth_tipo_hbtcn.Location = New System.Drawing.Point(3, 255)
        Me.bth_tipo_hbtcn.Name = "bth_tipo_hbtcn"
        Me.bth_tipo_hbtcn.Size = New System.Drawing.Size(98, 27)
        Me.bth_tipo_hbtcn.TabIndex = 38
        Me.bth_tipo_hbtcn.Text = "Guardar Tipo_hab"
        Me.bth_tipo_hbtcn.UseVisualStyleBackColor = True
        '
        'bth_Guardar
        '
        Me.bth_Guardar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bth_Guardar.Location = New System.Drawing.Point(211, 255)
        Me.bth_Guardar.Name = "bth_Guardar"
        Me.bth_Guardar.Size = New System.Drawing.Size(98, 27)
        Me.bth_Guardar.TabIndex = 26
        Me.bth_Guardar.Text = "Guardar"
        Me.bth_Guardar.UseVisualStyleBackColor = True
        '
        'bth_modificar
        '
        Me.bth_modificar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bth_modificar.Location = New System.Drawing.Point(315, 255)
        Me.bth_modificar.Name = "bth_modificar"
        Me.bth_modificar.Size = New System.Drawing.Size(99, 27)
        Me.bth_modificar.TabIndex = 27
        Me.bth_modificar.Text = "Modificar"
        Me.bth_modificar.UseVisualStyleBackColor = True
        '
        'tbh_destino
        '
        Me.tlp_datoshotel2.SetColumnSpan(Me.tbh_destino, 2)
        Me.tbh_destino.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbh_destino.Location = New System.Drawing.Point(107, 3)
        Me.tbh_destino.Name = "tbh_destino"
        Me.tbh_destino.Size = New System.Drawing.Size(202, 20)
        Me.tbh_destino.TabIndex = 20
        '
        'tbh_telefono
        '
        Me.tlp_datoshotel2.SetColumnSpan(Me.tbh_telefono, 2)
        Me.tbh_telefono.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbh_telefono.Location = New System.Drawing.Point(107, 31)
        Me.tbh_telefono.Name = "tbh_telefono"
        Me.tbh_telefono.Size = New System.Drawing.Size(202, 20)
        Me.tbh_telefono.TabIndex = 21
        '
        'tbh_email
        '
        Me.tlp_datoshotel2.SetColumnSpan(Me.tbh_email, 3)
        Me.tbh_email.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbh_email.Location = New System.Drawing.Point(107, 59)
        Me.tbh_email.Name = "tbh_email"
        Me.tbh_email.Size = New System.Drawing.Size(307, 20)
        Me.tbh_email.TabIndex = 22
        '
        'lbh_destino
        '
        Me.lbh_destino.AutoSize = True
        Me.lbh_destino.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbh_destino.Location = New System.Drawing.Point(3, 0)
        Me.lbh_destino.Name = "lbh_destino"
        Me.lbh_destino.Size = New System.Drawing.Size(98, 28)
        Me.lbh_destino.TabIndex = 108
        Me.lbh_destino.Text = "Destino"
        Me.lbh_destino.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbh_telefono
        '
        Me.lbh_telefono.AutoSize = True
        Me.lbh_telefono.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbh_telefono.Location = New System.Drawing.Point(3, 28)
        Me.lbh_telefono.Name = "lbh_telefono"
        Me.lbh_telefono.Size = New System.Drawing.Size(98, 28)
        Me.lbh_telefono.TabIndex = 109
        Me.lbh_telefono.Text = "Teléfono"
        Me.lbh_telefono.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbh_email
        '
        Me.lbh_email.AutoSize = True
        Me.lbh_email.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbh_email.Location = New System.Drawing.Point(3, 56)
        Me.lbh_email.Name = "lbh_email"
        Me.lbh_email.Size = New System.Drawing.Size(98, 28)
        Me.lbh_email.TabIndex = 110
        Me.lbh_email.Text = "E-mail"
        Me.lbh_email.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbh_contacto
        '
        Me.lbh_contacto.AutoSize = True
        Me.lbh_contacto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbh_contacto.Location = New System.Drawing.Point(3, 84)
        Me.lbh_contacto.Name = "lbh_contacto"
        Me.lbh_contacto.Size = New System.Drawing.Size(98, 28)
        Me.lbh_contacto.TabIndex = 111
        Me.lbh_contacto.Text = "Contacto"
        Me.lbh_contacto.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbh_coordenadas
        '
        Me.lbh_coordenadas.AutoSize = True
        Me.lbh_coordenadas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbh_coordenadas.Location = New System.Drawing.Point(3, 112)
        Me.lbh_coordenadas.Name = "lbh_coordenadas"
        Me.lbh_coordenadas.Size = New System.Drawing.Size(98, 28)
        Me.lbh_coordenadas.TabIndex = 112
        Me.lbh_coordenadas.Text = "Coordenadas"
        Me.lbh_coordenadas.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbh_contacto
        '
        Me.tlp_datoshotel2.SetColumnSpan(Me.tbh_contacto, 2)
        Me.tbh_contacto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbh_contacto.Location = New System.Drawing.Point(107, 87)
        Me.tbh_contacto.Name = "tbh_contacto"
        Me.tbh_contacto.Size = New System.Drawing.Size(202, 20)
        Me.tbh_contacto.TabIndex = 23
        '
        'tbh_coordenadas
        '
        Me.tlp_datoshotel2.SetColumnSpan(Me.tbh_coordenadas, 3)
        Me.tbh_coordenadas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbh_coordenadas.Location = New System.Drawing.Point(107, 115)
        Me.tbh_coordenadas.Name = "tbh_coordenadas"
        Me.tbh_coordenadas.Size = New System.Drawing.Size(307, 20)
        Me.tbh_coordenadas.TabIndex = 24
        '
        'gbh_observaciones
        '
        Me.tlp_datoshotel2.SetColumnSpan(Me.gbh_observaciones, 4)
        Me.gbh_observaciones.Controls.Add(Me.tbh_observaciones)
        Me.gbh_observaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbh_observaciones.Location = New System.Drawing.Point(3, 171)
        Me.gbh_observaciones.Name = "gbh_observaciones"
        Me.tlp_datoshotel2.SetRowSpan(Me.gbh_observaciones, 3)
        Me.gbh_observaciones.Size = New System.Drawing.Size(411, 78)
        Me.gbh_observaciones.TabIndex = 113
        Me.gbh_observaciones.TabStop = False
        Me.gbh_observaciones.Text = "Observaciones"
        '
        'tbh_observaciones
        '
        Me.tbh_observaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbh_observaciones.Location = New System.Drawing.Point(3, 16)
        Me.tbh_observaciones.Multiline = True
        Me.tbh_observaciones.Name = "tbh_observaciones"
        Me.tbh_observaciones.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbh_observaciones.Size = New System.Drawing.Size(405, 59)
        Me.tbh_observaciones.TabIndex = 25
        '
        'tlp_datoshotel1
        '
        Me.tlp_datoshotel1.ColumnCount = 4
        Me.tlp_datoshotel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_datoshotel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_datoshotel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_datoshotel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_datoshotel1.Controls.Add(Me.bt_limpiar_hotel, 3, 5)
        Me.tlp_datoshotel1.Controls.Add(Me.tbh_cod_hotel, 1, 0)
        Me.tlp_datoshotel1.Controls.Add(Me.tbh_pais, 1, 6)
        Me.tlp_datoshotel1.Controls.Add(Me.tbh_comAutonoma, 1, 5)
        Me.tlp_datoshotel1.Controls.Add(Me.tbh_poblacion, 1, 3)
        Me.tlp_datoshotel1.Controls.Add(Me.tbh_cpostal, 1, 4)
        Me.tlp_datoshotel1.Controls.Add(Me.tbh_direccion, 1, 1)
        Me.tlp_datoshotel1.Controls.Add(Me.tbh_id_hotel, 3, 0)
        Me.tlp_datoshotel1.Controls.Add(Me.Lbh_hotel, 0, 0)
        Me.tlp_datoshotel1.Controls.Add(Me.lbh_direccion, 0, 1)
        Me.tlp_datoshotel1.Controls.Add(Me.lbh_poblacion, 0, 3)
        Me.tlp_datoshotel1.Controls.Add(Me.lbh_cpostal, 0, 4)
        Me.tlp_datoshotel1.Controls.Add(Me.lbh_provincia, 0, 2)
        Me.tlp_datoshotel1.Controls.Add(Me.lbh_comAutonoma, 0, 5)
        Me.tlp_datoshotel1.Controls.Add(Me.lbh_pais, 0, 6)
        Me.tlp_datoshotel1.Controls.Add(Me.gbh_tiposhabitacion, 0, 7)
        Me.tlp_datoshotel1.Controls.Add(Me.cbh_provincia, 1, 2)
        Me.tlp_datoshotel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_datoshotel1.Location = New System.Drawing.Point(3, 3)
        Me.tlp_datoshotel1.Name = "tlp_datoshotel1"
        Me.tlp_datoshotel1.RowCount = 10
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_datoshotel1.Size = New System.Drawing.Size(417, 285)
        Me.tlp_datoshotel1.TabIndex = 1
        '
        'bt_limpiar_hotel
        '
        Me.bt_limpiar_hotel.BackgroundImage = My.Resources.Resources.limpiar
        Me.bt_limpiar_hotel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_limpiar_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_limpiar_hotel.Location = New System.Drawing.Point(312, 140)
        Me.bt_limpiar_hotel.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_limpiar_hotel.Name = "bt_limpiar_hotel"
        Me.tlp_datoshotel1.SetRowSpan(Me.bt_limpiar_hotel, 2)
        Me.bt_limpiar_hotel.Size = New System.Drawing.Size(105, 56)
        Me.bt_limpiar_hotel.TabIndex = 108
        Me.bt_limpiar_hotel.UseVisualStyleBackColor = True
        '
        'tbh_cod_hotel
        '
        Me.tlp_datoshotel1.SetColumnSpan(Me.tbh_cod_hotel, 2)
        Me.tbh_cod_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbh_cod_hotel.Location = New System.Drawing.Point(107, 3)
        Me.tbh_cod_hotel.Name = "tbh_cod_hotel"
        Me.tbh_cod_hotel.Size = New System.Drawing.Size(202, 20)
        Me.tbh_cod_hotel.TabIndex = 10
        '
        'tbh_pais
        '
        Me.tlp_datoshotel1.SetColumnSpan(Me.tbh_pais, 2)
        Me.tbh_pais.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbh_pais.Location = New System.Drawing.Point(107, 171)
        Me.tbh_pais.Name = "tbh_pais"
        Me.tbh_pais.Size = New System.Drawing.Size(202, 20)
        Me.tbh_pais.TabIndex = 16
        '
        'tbh_comAutonoma
        '
        Me.tlp_datoshotel1.SetColumnSpan(Me.tbh_comAutonoma, 2)
        Me.tbh_comAutonoma.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbh_comAutonoma.Location = New System.Drawing.Point(107, 143)
        Me.tbh_comAutonoma.Name = "tbh_comAutonoma"
        Me.tbh_comAutonoma.Size = New System.Drawing.Size(202, 20)
        Me.tbh_comAutonoma.TabIndex = 15
        '
        'tbh_poblacion
        '
        Me.tlp_datoshotel1.SetColumnSpan(Me.tbh_poblacion, 2)
        Me.tbh_poblacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbh_poblacion.Location = New System.Drawing.Point(107, 87)
        Me.tbh_poblacion.Name = "tbh_poblacion"
        Me.tbh_poblacion.Size = New System.Drawing.Size(202, 20)
        Me.tbh_poblacion.TabIndex = 12
        '
        'tbh_cpostal
        '
        Me.tbh_cpostal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbh_cpostal.Location = New System.Drawing.Point(107, 115)
        Me.tbh_cpostal.Name = "tbh_cpostal"
        Me.tbh_cpostal.Size = New System.Drawing.Size(98, 20)
        Me.tbh_cpostal.TabIndex = 13
        '
        'tbh_direccion
        '
        Me.tlp_datoshotel1.SetColumnSpan(Me.tbh_direccion, 3)
        Me.tbh_direccion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbh_direccion.Location = New System.Drawing.Point(107, 31)
        Me.tbh_direccion.Name = "tbh_direccion"
        Me.tbh_direccion.Size = New System.Drawing.Size(307, 20)
        Me.tbh_direccion.TabIndex = 11
        '
        'tbh_id_hotel
        '
        Me.tbh_id_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbh_id_hotel.Location = New System.Drawing.Point(315, 3)
        Me.tbh_id_hotel.Name = "tbh_id_hotel"
        Me.tbh_id_hotel.ReadOnly = True
        Me.tbh_id_hotel.Size = New System.Drawing.Size(99, 20)
        Me.tbh_id_hotel.TabIndex = 22
        '
        'Lbh_hotel
        '
        Me.Lbh_hotel.AutoSize = True
        Me.Lbh_hotel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Lbh_hotel.Location = New System.Drawing.Point(3, 0)
        Me.Lbh_hotel.Name = "Lbh_hotel"
        Me.Lbh_hotel.Size = New System.Drawing.Size(98, 28)
        Me.Lbh_hotel.TabIndex = 100
        Me.Lbh_hotel.Text = "Hotel"
        Me.Lbh_hotel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbh_direccion
        '
        Me.lbh_direccion.AutoSize = True
        Me.lbh_direccion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbh_direccion.Location = New System.Drawing.Point(3, 28)
        Me.lbh_direccion.Name = "lbh_direccion"
        Me.lbh_direccion.Size = New System.Drawing.Size(98, 28)
        Me.lbh_direccion.TabIndex = 101
        Me.lbh_direccion.Text = "Dirección"
        Me.lbh_direccion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbh_poblacion
        '
        Me.lbh_poblacion.AutoSize = True
        Me.lbh_poblacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbh_poblacion.Location = New System.Drawing.Point(3, 84)
        Me.lbh_poblacion.Name = "lbh_poblacion"
        Me.lbh_poblacion.Size = New System.Drawing.Size(98, 28)
        Me.lbh_poblacion.TabIndex = 102
        Me.lbh_poblacion.Text = "Población"
        Me.lbh_poblacion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbh_cpostal
        '
        Me.lbh_cpostal.AutoSize = True
        Me.lbh_cpostal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbh_cpostal.Location = New System.Drawing.Point(3, 112)
        Me.lbh_cpostal.Name = "lbh_cpostal"
        Me.lbh_cpostal.Size = New System.Drawing.Size(98, 28)
        Me.lbh_cpostal.TabIndex = 7
        Me.lbh_cpostal.Text = "C. Postal"
        Me.lbh_cpostal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbh_provincia
        '
        Me.lbh_provincia.AutoSize = True
        Me.lbh_provincia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbh_provincia.Location = New System.Drawing.Point(3, 56)
        Me.lbh_provincia.Name = "lbh_provincia"
        Me.lbh_provincia.Size = New System.Drawing.Size(98, 28)
        Me.lbh_provincia.TabIndex = 104
        Me.lbh_provincia.Text = "Provincia"
        Me.lbh_provincia.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbh_comAutonoma
        '
        Me.lbh_comAutonoma.AutoSize = True
        Me.lbh_comAutonoma.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbh_comAutonoma.Location = New System.Drawing.Point(3, 140)
        Me.lbh_comAutonoma.Name = "lbh_comAutonoma"
        Me.lbh_comAutonoma.Size = New System.Drawing.Size(98, 28)
        Me.lbh_comAutonoma.TabIndex = 105
        Me.lbh_comAutonoma.Text = "Com. Autónoma"
        Me.lbh_comAutonoma.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbh_pais
        '
        Me.lbh_pais.AutoSize = True
        Me.lbh_pais.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbh_pais.Location = New System.Drawing.Point(3, 168)
        Me.lbh_pais.Name = "lbh_pais"
        Me.lbh_pais.Size = New System.Drawing.Size(98, 28)
        Me.lbh_pais.TabIndex = 106
        Me.lbh_pais.Text = "Pais"
        Me.lbh_pais.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gbh_tiposhabitacion
        '
        Me.tlp_datoshotel1.SetColumnSpan(Me.gbh_tiposhabitacion, 4)
        Me.gbh_tiposhabitacion.Controls.Add(Me.tbh_precio_apartamento)
        Me.gbh_tiposhabitacion.Controls.Add(Me.ckh_apartamento)
        Me.gbh_tiposhabitacion.Controls.Add(Me.tbh_precio_triple)
        Me.gbh_tiposhabitacion.Controls.Add(Me.tbh_precio_doble)
        Me.gbh_tiposhabitacion.Controls.Add(Me.tbh_precio_dui)
        Me.gbh_tiposhabitacion.Controls.Add(Me.ckh_triple)
        Me.gbh_tiposhabitacion.Controls.Add(Me.ckh_doble)
        Me.gbh_tiposhabitacion.Controls.Add(Me.ckh_dui)
        Me.gbh_tiposhabitacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbh_tiposhabitacion.Location = New System.Drawing.Point(3, 199)
        Me.gbh_tiposhabitacion.Name = "gbh_tiposhabitacion"
        Me.tlp_datoshotel1.SetRowSpan(Me.gbh_tiposhabitacion, 3)
        Me.gbh_tiposhabitacion.Size = New System.Drawing.Size(411, 83)
        Me.gbh_tiposhabitacion.TabIndex = 107
        Me.gbh_tiposhabitacion.TabStop = False
        Me.gbh_tiposhabitacion.Text = "Tipos Habitación"
        '
        'tbh_precio_apartamento
        '
        Me.tbh_precio_apartamento.Location = New System.Drawing.Point(240, 14)
        Me.tbh_precio_apartamento.Name = "tbh_precio_apartamento"
        Me.tbh_precio_apartamento.Size = New System.Drawing.Size(64, 20)
        Me.tbh_precio_apartamento.TabIndex = 37
        '
        'ckh_apartamento
        '
        Me.ckh_apartamento.AutoSize = True
        Me.ckh_apartamento.Location = New System.Drawing.Point(154, 16)
        Me.ckh_apartamento.Name = "ckh_apartamento"
        Me.ckh_apartamento.Size = New System.Drawing.Size(86, 17)
        Me.ckh_apartamento.TabIndex = 36
        Me.ckh_apartamento.Text = "Apartamento"
        Me.ckh_apartamento.UseVisualStyleBackColor = True
        '
        'tbh_precio_triple
        '
        Me.tbh_precio_triple.Location = New System.Drawing.Point(70, 58)
        Me.tbh_precio_triple.Name = "tbh_precio_triple"
        Me.tbh_precio_triple.Size = New System.Drawing.Size(64, 20)
        Me.tbh_precio_triple.TabIndex = 35
        '
        'tbh_precio_doble
        '
        Me.tbh_precio_doble.Location = New System.Drawing.Point(70, 36)
        Me.tbh_precio_doble.Name = "tbh_precio_doble"
        Me.tbh_precio_doble.Size = New System.Drawing.Size(64, 20)
        Me.tbh_precio_doble.TabIndex = 33
        '
        'tbh_precio_dui
        '
        Me.tbh_precio_dui.Location = New System.Drawing.Point(70, 14)
        Me.tbh_precio_dui.Name = "tbh_precio_dui"
        Me.tbh_precio_dui.Size = New System.Drawing.Size(64, 20)
        Me.tbh_precio_dui.TabIndex = 31
        '
        'ckh_triple
        '
        Me.ckh_triple.AutoSize = True
        Me.ckh_triple.Location = New System.Drawing.Point(6, 60)
        Me.ckh_triple.Name = "ckh_triple"
        Me.ckh_triple.Size = New System.Drawing.Size(64, 17)
        Me.ckh_triple.TabIndex = 34
        Me.ckh_triple.Text = "TRIPLE"
        Me.ckh_triple.UseVisualStyleBackColor = True
        '
        'ckh_doble
        '
        Me.ckh_doble.AutoSize = True
        Me.ckh_doble.Location = New System.Drawing.Point(6, 38)
        Me.ckh_doble.Name = "ckh_doble"
        Me.ckh_doble.Size = New System.Drawing.Size(62, 17)
        Me.ckh_doble.TabIndex = 32
        Me.ckh_doble.Text = "DOBLE"
        Me.ckh_doble.UseVisualStyleBackColor = True
        '
        'ckh_dui
        '
        Me.ckh_dui.AutoSize = True
        Me.ckh_dui.Location = New System.Drawing.Point(6, 16)
        Me.ckh_dui.Name = "ckh_dui"
        Me.ckh_dui.Size = New System.Drawing.Size(45, 17)
        Me.ckh_dui.TabIndex = 30
        Me.ckh_dui.Text = "DUI"
        Me.ckh_dui.UseVisualStyleBackColor = True
        '
        'cbh_provincia
        '
        Me.tlp_datoshotel1.SetColumnSpan(Me.cbh_provincia, 2)
        Me.cbh_provincia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbh_provincia.FormattingEnabled = True
        Me.cbh_provincia.Location = New System.Drawing.Point(107, 59)
        Me.cbh_provincia.Name = "cbh_provincia"
        Me.cbh_provincia.Size = New System.Drawing.Size(202, 21)
        Me.cbh_provincia.TabIndex = 14
        '
        'TpListReservas
        '
        Me.TpListReservas.Location = New System.Drawing.Point(4, 26)
        Me.TpListReservas.Name = "TpListReservas"
        Me.TpListReservas.Padding = New System.Windows.Forms.Padding(3)
        Me.TpListReservas.Size = New System.Drawing.Size(852, 588)
        Me.TpListReservas.TabIndex = 2
        Me.TpListReservas.Text = "Listado Reservas"
        Me.TpListReservas.UseVisualStyleBackColor = True
        '
        'TpListViajes
        '
        Me.TpListViajes.Location = New System.Drawing.Point(4, 26)
        Me.TpListViajes.Name = "TpListViajes"
        Me.TpListViajes.Padding = New System.Windows.Forms.Padding(3)
        Me.TpListViajes.Size = New System.Drawing.Size(852, 588)
        Me.TpListViajes.TabIndex = 3
        Me.TpListViajes.Text = "Listado Viajes"
        Me.TpListViajes.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'Alojamientos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1442, 678)
        Me.Controls.Add(Me.tlp_alojamientos)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Alojamientos"
        Me.Text = "Hoteles"
        Me.tlp_alojamientos.ResumeLayout(False)
        Me.TcAlojamientos.ResumeLayout(False)
        Me.TpReservas.ResumeLayout(False)
        Me.tlp_diseño.ResumeLayout(False)
        Me.gb_transporte.ResumeLayout(False)
        Me.tlp_t_transporte.ResumeLayout(False)
        Me.tlp_t_transporte.PerformLayout()
        Me.gb_gestor.ResumeLayout(False)
        Me.tlp_gestionado.ResumeLayout(False)
        Me.tlp_gestionado.PerformLayout()
        Me.tlp_informacion_empleado_hotel.ResumeLayout(False)
        Me.tlp_informacion_empleado_hotel.PerformLayout()
        Me.gb_beneficiario.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.gb_observaciones.ResumeLayout(False)
        Me.tlp_observaciones.ResumeLayout(False)
        Me.tlp_observaciones.PerformLayout()
        Me.gb_Condiciones.ResumeLayout(False)
        Me.tlp_condiciones_alojamiento.ResumeLayout(False)
        Me.tlp_condiciones_alojamiento.PerformLayout()
        Me.gb_dto_empleado.ResumeLayout(False)
        Me.gb_dto_empleado.PerformLayout()
        CType(Me.dgv_alojamiento_multiple, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TpHoteles.ResumeLayout(False)
        Me.Tlp_configurarHotel.ResumeLayout(False)
        Me.tlp_datoshotel2.ResumeLayout(False)
        Me.tlp_datoshotel2.PerformLayout()
        Me.gbh_observaciones.ResumeLayout(False)
        Me.gbh_observaciones.PerformLayout()
        Me.tlp_datoshotel1.ResumeLayout(False)
        Me.tlp_datoshotel1.PerformLayout()
        Me.gbh_tiposhabitacion.ResumeLayout(False)
        Me.gbh_tiposhabitacion.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
