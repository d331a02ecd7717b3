Partial Class Listado
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Listado))
        Me.lb_proceso_seleccion = New System.Windows.Forms.Label()
        Me.lb_estructura = New System.Windows.Forms.Label()
        Me.lb_subcapitulo = New System.Windows.Forms.Label()
        Me.lb_categoría = New System.Windows.Forms.Label()
        Me.lb_turno = New System.Windows.Forms.Label()
        Me.cb_proceso_seleccion = New System.Windows.Forms.ComboBox()
        Me.cb_estructura = New System.Windows.Forms.ComboBox()
        Me.cb_subcapitulo = New System.Windows.Forms.ComboBox()
        Me.cb_categoria = New System.Windows.Forms.ComboBox()
        Me.cb_turno = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.tb_comentarios_vehiculos = New System.Windows.Forms.TextBox()
        Me.bt_comentarios_vehiculos = New System.Windows.Forms.Button()
        Me.tb_zona = New System.Windows.Forms.TextBox()
        Me.bt_zona = New System.Windows.Forms.Button()
        Me.bt_visible_excel = New System.Windows.Forms.Button()
        Me.lb_delegacion = New System.Windows.Forms.Label()
        Me.bt_guardar_delegacion = New System.Windows.Forms.Button()
        Me.cb_delegacion = New System.Windows.Forms.ComboBox()
        Me.bt_no_disponible = New System.Windows.Forms.Button()
        Me.bt_incorporado = New System.Windows.Forms.Button()
        Me.lb_confirmado = New System.Windows.Forms.Label()
        Me.bt_nodisponible = New System.Windows.Forms.Button()
        Me.bt_pendiente = New System.Windows.Forms.Button()
        Me.bt_confirmado = New System.Windows.Forms.Button()
        Me.bt_observaciones_listado = New System.Windows.Forms.Button()
        Me.dtp_fin = New System.Windows.Forms.DateTimePicker()
        Me.dtp_inicio = New System.Windows.Forms.DateTimePicker()
        Me.gb_conductor = New System.Windows.Forms.GroupBox()
        Me.bt_eliminar_vehiculo = New System.Windows.Forms.Button()
        Me.rb_conductor_no = New System.Windows.Forms.RadioButton()
        Me.rb_conductor_si = New System.Windows.Forms.RadioButton()
        Me.bt_vehiculo = New System.Windows.Forms.Button()
        Me.bt_alojamiento = New System.Windows.Forms.Button()
        Me.bt_guardar_puesto = New System.Windows.Forms.Button()
        Me.cb_especialidad = New System.Windows.Forms.ComboBox()
        Me.cb_rama = New System.Windows.Forms.ComboBox()
        Me.cb_puesto = New System.Windows.Forms.ComboBox()
        Me.lb_especialidad = New System.Windows.Forms.Label()
        Me.lb_rama = New System.Windows.Forms.Label()
        Me.lb_puesto = New System.Windows.Forms.Label()
        Me.bt_inicio = New System.Windows.Forms.Button()
        Me.bt_listado = New System.Windows.Forms.Button()
        Me.bt_reserva = New System.Windows.Forms.Button()
        Me.bt_baja = New System.Windows.Forms.Button()
        Me.bt_fin = New System.Windows.Forms.Button()
        Me.gb_casero = New System.Windows.Forms.GroupBox()
        Me.bt_eliminar_alojamiento = New System.Windows.Forms.Button()
        Me.rb_casero_no = New System.Windows.Forms.RadioButton()
        Me.rb_casero_si = New System.Windows.Forms.RadioButton()
        Me.dtg_procesos_activos = New System.Windows.Forms.DataGridView()
        Me.tb_observaciones_listado = New System.Windows.Forms.TextBox()
        Me.lb_puesto_gestoria = New System.Windows.Forms.Label()
        Me.tlp_casero = New System.Windows.Forms.TableLayoutPanel()
        Me.lb_casero = New System.Windows.Forms.Label()
        Me.cb_casero = New System.Windows.Forms.ComboBox()
        Me.tlp_conductor = New System.Windows.Forms.TableLayoutPanel()
        Me.lb_conductor = New System.Windows.Forms.Label()
        Me.cb_conductor = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.gb_conductor.SuspendLayout()
        Me.gb_casero.SuspendLayout()
        CType(Me.dtg_procesos_activos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlp_casero.SuspendLayout()
        Me.tlp_conductor.SuspendLayout()
        Me.SuspendLayout()
        '
        'lb_proceso_seleccion
        '
        Me.lb_proceso_seleccion.AutoSize = True
        Me.lb_proceso_seleccion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_proceso_seleccion.Location = New System.Drawing.Point(3, 0)
        Me.lb_proceso_seleccion.Name = "lb_proceso_seleccion"
        Me.lb_proceso_seleccion.Size = New System.Drawing.Size(156, 30)
        Me.lb_proceso_seleccion.TabIndex = 0
        Me.lb_proceso_seleccion.Text = "Proceso_Selección"
        Me.lb_proceso_seleccion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lb_estructura
        '
        Me.lb_estructura.AutoSize = True
        Me.lb_estructura.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_estructura.Location = New System.Drawing.Point(3, 30)
        Me.lb_estructura.Name = "lb_estructura"
        Me.lb_estructura.Size = New System.Drawing.Size(156, 30)
        Me.lb_estructura.TabIndex = 1
        Me.lb_estructura.Text = "Estructura"
        Me.lb_estructura.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lb_subcapitulo
        '
        Me.lb_subcapitulo.AutoSize = True
        Me.lb_subcapitulo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_subcapitulo.Location = New System.Drawing.Point(3, 60)
        Me.lb_subcapitulo.Name = "lb_subcapitulo"
        Me.lb_subcapitulo.Size = New System.Drawing.Size(156, 30)
        Me.lb_subcapitulo.TabIndex = 2
        Me.lb_subcapitulo.Text = "Subcapitulo"
        Me.lb_subcapitulo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lb_categoría
        '
        Me.lb_categoría.AutoSize = True
        Me.lb_categoría.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_categoría.Location = New System.Drawing.Point(3, 90)
        Me.lb_categoría.Name = "lb_categoría"
        Me.lb_categoría.Size = New System.Drawing.Size(156, 30)
        Me.lb_categoría.TabIndex = 3
        Me.lb_categoría.Text = "Categoría"
        Me.lb_categoría.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lb_turno
        '
        Me.lb_turno.AutoSize = True
        Me.lb_turno.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_turno.Location = New System.Drawing.Point(3, 120)
        Me.lb_turno.Name = "lb_turno"
        Me.lb_turno.Size = New System.Drawing.Size(156, 30)
        Me.lb_turno.TabIndex = 4
        Me.lb_turno.Text = "Turno"
        Me.lb_turno.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cb_proceso_seleccion
        '
        Me.cb_proceso_seleccion.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_proceso_seleccion.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.TableLayoutPanel1.SetColumnSpan(Me.cb_proceso_seleccion, 3)
        Me.cb_proceso_seleccion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_proceso_seleccion.FormattingEnabled = True
        Me.cb_proceso_seleccion.Location = New System.Drawing.Point(165, 3)
        Me.cb_proceso_seleccion.Name = "cb_proceso_seleccion"
        Me.cb_proceso_seleccion.Size = New System.Drawing.Size(480, 21)
        Me.cb_proceso_seleccion.TabIndex = 7
        '
        'cb_estructura
        '
        Me.cb_estructura.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_estructura.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.TableLayoutPanel1.SetColumnSpan(Me.cb_estructura, 2)
        Me.cb_estructura.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_estructura.FormattingEnabled = True
        Me.cb_estructura.Location = New System.Drawing.Point(165, 33)
        Me.cb_estructura.Name = "cb_estructura"
        Me.cb_estructura.Size = New System.Drawing.Size(318, 21)
        Me.cb_estructura.TabIndex = 8
        '
        'cb_subcapitulo
        '
        Me.cb_subcapitulo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_subcapitulo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.TableLayoutPanel1.SetColumnSpan(Me.cb_subcapitulo, 3)
        Me.cb_subcapitulo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_subcapitulo.FormattingEnabled = True
        Me.cb_subcapitulo.Location = New System.Drawing.Point(165, 63)
        Me.cb_subcapitulo.Name = "cb_subcapitulo"
        Me.cb_subcapitulo.Size = New System.Drawing.Size(480, 21)
        Me.cb_subcapitulo.TabIndex = 9
        '
        'cb_categoria
        '
        Me.cb_categoria.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_categoria.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.TableLayoutPanel1.SetColumnSpan(Me.cb_categoria, 2)
        Me.cb_categoria.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_categoria.FormattingEnabled = True
        Me.cb_categoria.Location = New System.Drawing.Point(165, 93)
        Me.cb_categoria.Name = "cb_categoria"
        Me.cb_categoria.Size = New System.Drawing.Size(318, 21)
        Me.cb_categoria.TabIndex = 10
        '
        'cb_turno
        '
        Me.cb_turno.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_turno.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cb_turno.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_turno.FormattingEnabled = True
        Me.cb_turno.Location = New System.Drawing.Point(165, 123)
        Me.cb_turno.Name = "cb_turno"
        Me.cb_turno.Size = New System.Drawing.Size(156, 21)
        Me.cb_turno.TabIndex = 11
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 6
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.Controls.Add(Me.tb_comentarios_vehiculos, 3, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_comentarios_vehiculos, 2, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.tb_zona, 4, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_zona, 3, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_visible_excel, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lb_delegacion, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_guardar_delegacion, 3, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.cb_delegacion, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_no_disponible, 5, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_incorporado, 0, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.lb_confirmado, 5, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_nodisponible, 5, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_pendiente, 5, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_confirmado, 5, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_observaciones_listado, 0, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.dtp_fin, 1, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.dtp_inicio, 1, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.gb_conductor, 3, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_vehiculo, 2, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_alojamiento, 2, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_guardar_puesto, 3, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.cb_especialidad, 3, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.cb_rama, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.cb_puesto, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.lb_especialidad, 2, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lb_rama, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lb_puesto, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.lb_proceso_seleccion, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cb_turno, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.cb_proceso_seleccion, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cb_categoria, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.cb_estructura, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cb_subcapitulo, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lb_estructura, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lb_turno, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lb_subcapitulo, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lb_categoría, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_inicio, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_listado, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_reserva, 4, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_baja, 4, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.bt_fin, 0, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.gb_casero, 3, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.dtg_procesos_activos, 0, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.tb_observaciones_listado, 1, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.lb_puesto_gestoria, 2, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.tlp_casero, 4, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.tlp_conductor, 4, 9)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 13
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 22.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(974, 546)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'tb_comentarios_vehiculos
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.tb_comentarios_vehiculos, 2)
        Me.tb_comentarios_vehiculos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_comentarios_vehiculos.Location = New System.Drawing.Point(489, 335)
        Me.tb_comentarios_vehiculos.Multiline = True
        Me.tb_comentarios_vehiculos.Name = "tb_comentarios_vehiculos"
        Me.tb_comentarios_vehiculos.Size = New System.Drawing.Size(318, 40)
        Me.tb_comentarios_vehiculos.TabIndex = 54
        '
        'bt_comentarios_vehiculos
        '
        Me.bt_comentarios_vehiculos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_comentarios_vehiculos.Location = New System.Drawing.Point(327, 335)
        Me.bt_comentarios_vehiculos.Name = "bt_comentarios_vehiculos"
        Me.bt_comentarios_vehiculos.Size = New System.Drawing.Size(156, 40)
        Me.bt_comentarios_vehiculos.TabIndex = 53
        Me.bt_comentarios_vehiculos.Text = "Comentarios Vehículos"
        Me.bt_comentarios_vehiculos.UseVisualStyleBackColor = True
        '
        'tb_zona
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.tb_zona, 2)
        Me.tb_zona.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_zona.Location = New System.Drawing.Point(651, 381)
        Me.tb_zona.Multiline = True
        Me.tb_zona.Name = "tb_zona"
        Me.tb_zona.Size = New System.Drawing.Size(320, 40)
        Me.tb_zona.TabIndex = 52
        '
        'bt_zona
        '
        Me.bt_zona.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_zona.Location = New System.Drawing.Point(489, 381)
        Me.bt_zona.Name = "bt_zona"
        Me.bt_zona.Size = New System.Drawing.Size(156, 40)
        Me.bt_zona.TabIndex = 51
        Me.bt_zona.Text = "Comentarios Zona"
        Me.bt_zona.UseVisualStyleBackColor = True
        '
        'bt_visible_excel
        '
        Me.bt_visible_excel.BackgroundImage = My.Resources.Resources.mono_ve
        Me.bt_visible_excel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_visible_excel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_visible_excel.Location = New System.Drawing.Point(813, 3)
        Me.bt_visible_excel.Name = "bt_visible_excel"
        Me.TableLayoutPanel1.SetRowSpan(Me.bt_visible_excel, 2)
        Me.bt_visible_excel.Size = New System.Drawing.Size(158, 54)
        Me.bt_visible_excel.TabIndex = 50
        Me.bt_visible_excel.UseVisualStyleBackColor = True
        '
        'lb_delegacion
        '
        Me.lb_delegacion.AutoSize = True
        Me.lb_delegacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_delegacion.Location = New System.Drawing.Point(3, 210)
        Me.lb_delegacion.Name = "lb_delegacion"
        Me.lb_delegacion.Size = New System.Drawing.Size(156, 30)
        Me.lb_delegacion.TabIndex = 46
        Me.lb_delegacion.Text = "Delegación"
        Me.lb_delegacion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'bt_guardar_delegacion
        '
        Me.bt_guardar_delegacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_guardar_delegacion.Location = New System.Drawing.Point(489, 213)
        Me.bt_guardar_delegacion.Name = "bt_guardar_delegacion"
        Me.bt_guardar_delegacion.Size = New System.Drawing.Size(156, 24)
        Me.bt_guardar_delegacion.TabIndex = 45
        Me.bt_guardar_delegacion.Text = "Guardar Delegación"
        Me.bt_guardar_delegacion.UseVisualStyleBackColor = True
        '
        'cb_delegacion
        '
        Me.cb_delegacion.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_delegacion.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.TableLayoutPanel1.SetColumnSpan(Me.cb_delegacion, 2)
        Me.cb_delegacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_delegacion.FormattingEnabled = True
        Me.cb_delegacion.Location = New System.Drawing.Point(165, 213)
        Me.cb_delegacion.Name = "cb_delegacion"
        Me.cb_delegacion.Size = New System.Drawing.Size(318, 21)
        Me.cb_delegacion.TabIndex = 44
        '
        'bt_no_disponible
        '
        Me.bt_no_disponible.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.bt_no_disponible.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_no_disponible.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_no_disponible.ForeColor = System.Drawing.Color.Goldenrod
        Me.bt_no_disponible.Location = New System.Drawing.Point(813, 123)
        Me.bt_no_disponible.Name = "bt_no_disponible"
        Me.TableLayoutPanel1.SetRowSpan(Me.bt_no_disponible, 2)
        Me.bt_no_disponible.Size = New System.Drawing.Size(158, 54)
        Me.bt_no_disponible.TabIndex = 43
        Me.bt_no_disponible.Text = "No Disponible"
        Me.bt_no_disponible.UseVisualStyleBackColor = False
        '
        'bt_incorporado
        '
        Me.bt_incorporado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_incorporado.Location = New System.Drawing.Point(3, 335)
        Me.bt_incorporado.Name = "bt_incorporado"
        Me.bt_incorporado.Size = New System.Drawing.Size(156, 40)
        Me.bt_incorporado.TabIndex = 42
        Me.bt_incorporado.Text = "Incorporado"
        Me.bt_incorporado.UseVisualStyleBackColor = True
        '
        'lb_confirmado
        '
        Me.lb_confirmado.AutoSize = True
        Me.lb_confirmado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_confirmado.Location = New System.Drawing.Point(813, 180)
        Me.lb_confirmado.Name = "lb_confirmado"
        Me.lb_confirmado.Size = New System.Drawing.Size(158, 30)
        Me.lb_confirmado.TabIndex = 41
        Me.lb_confirmado.Text = "sin informar"
        Me.lb_confirmado.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'bt_nodisponible
        '
        Me.bt_nodisponible.BackColor = System.Drawing.Color.LightPink
        Me.bt_nodisponible.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_nodisponible.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_nodisponible.ForeColor = System.Drawing.Color.DarkRed
        Me.bt_nodisponible.Location = New System.Drawing.Point(813, 335)
        Me.bt_nodisponible.Name = "bt_nodisponible"
        Me.bt_nodisponible.Size = New System.Drawing.Size(158, 40)
        Me.bt_nodisponible.TabIndex = 40
        Me.bt_nodisponible.Text = "No disponible"
        Me.bt_nodisponible.UseVisualStyleBackColor = False
        Me.bt_nodisponible.Visible = False
        '
        'bt_pendiente
        '
        Me.bt_pendiente.BackColor = System.Drawing.Color.PaleTurquoise
        Me.bt_pendiente.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_pendiente.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_pendiente.ForeColor = System.Drawing.Color.DodgerBlue
        Me.bt_pendiente.Location = New System.Drawing.Point(813, 289)
        Me.bt_pendiente.Name = "bt_pendiente"
        Me.bt_pendiente.Size = New System.Drawing.Size(158, 40)
        Me.bt_pendiente.TabIndex = 39
        Me.bt_pendiente.Text = "Pendiente"
        Me.bt_pendiente.UseVisualStyleBackColor = False
        '
        'bt_confirmado
        '
        Me.bt_confirmado.BackColor = System.Drawing.Color.PaleGreen
        Me.bt_confirmado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_confirmado.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_confirmado.ForeColor = System.Drawing.Color.DarkGreen
        Me.bt_confirmado.Location = New System.Drawing.Point(813, 243)
        Me.bt_confirmado.Name = "bt_confirmado"
        Me.bt_confirmado.Size = New System.Drawing.Size(158, 40)
        Me.bt_confirmado.TabIndex = 38
        Me.bt_confirmado.Text = "Confirmado"
        Me.bt_confirmado.UseVisualStyleBackColor = False
        '
        'bt_observaciones_listado
        '
        Me.bt_observaciones_listado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_observaciones_listado.Location = New System.Drawing.Point(3, 381)
        Me.bt_observaciones_listado.Name = "bt_observaciones_listado"
        Me.bt_observaciones_listado.Size = New System.Drawing.Size(156, 40)
        Me.bt_observaciones_listado.TabIndex = 35
        Me.bt_observaciones_listado.Text = "Observaciones Listado"
        Me.bt_observaciones_listado.UseVisualStyleBackColor = True
        '
        'dtp_fin
        '
        Me.dtp_fin.CustomFormat = " "
        Me.dtp_fin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_fin.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtp_fin.Location = New System.Drawing.Point(163, 287)
        Me.dtp_fin.Margin = New System.Windows.Forms.Padding(1)
        Me.dtp_fin.Name = "dtp_fin"
        Me.dtp_fin.Size = New System.Drawing.Size(160, 20)
        Me.dtp_fin.TabIndex = 34
        '
        'dtp_inicio
        '
        Me.dtp_inicio.CustomFormat = " "
        Me.dtp_inicio.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp_inicio.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtp_inicio.Location = New System.Drawing.Point(163, 241)
        Me.dtp_inicio.Margin = New System.Windows.Forms.Padding(1)
        Me.dtp_inicio.Name = "dtp_inicio"
        Me.dtp_inicio.Size = New System.Drawing.Size(160, 20)
        Me.dtp_inicio.TabIndex = 33
        '
        'gb_conductor
        '
        Me.gb_conductor.Controls.Add(Me.bt_eliminar_vehiculo)
        Me.gb_conductor.Controls.Add(Me.rb_conductor_no)
        Me.gb_conductor.Controls.Add(Me.rb_conductor_si)
        Me.gb_conductor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_conductor.Location = New System.Drawing.Point(489, 289)
        Me.gb_conductor.Name = "gb_conductor"
        Me.gb_conductor.Size = New System.Drawing.Size(156, 40)
        Me.gb_conductor.TabIndex = 29
        Me.gb_conductor.TabStop = False
        Me.gb_conductor.Text = "Conductor"
        '
        'bt_eliminar_vehiculo
        '
        Me.bt_eliminar_vehiculo.BackgroundImage = My.Resources.Resources.x_cerrar
        Me.bt_eliminar_vehiculo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_eliminar_vehiculo.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.bt_eliminar_vehiculo.Location = New System.Drawing.Point(124, 9)
        Me.bt_eliminar_vehiculo.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_eliminar_vehiculo.Name = "bt_eliminar_vehiculo"
        Me.bt_eliminar_vehiculo.Size = New System.Drawing.Size(24, 23)
        Me.bt_eliminar_vehiculo.TabIndex = 3
        Me.bt_eliminar_vehiculo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.bt_eliminar_vehiculo.UseVisualStyleBackColor = True
        '
        'rb_conductor_no
        '
        Me.rb_conductor_no.AutoSize = True
        Me.rb_conductor_no.Location = New System.Drawing.Point(64, 15)
        Me.rb_conductor_no.Name = "rb_conductor_no"
        Me.rb_conductor_no.Size = New System.Drawing.Size(39, 17)
        Me.rb_conductor_no.TabIndex = 1
        Me.rb_conductor_no.TabStop = True
        Me.rb_conductor_no.Text = "No"
        Me.rb_conductor_no.UseVisualStyleBackColor = True
        '
        'rb_conductor_si
        '
        Me.rb_conductor_si.AutoSize = True
        Me.rb_conductor_si.Location = New System.Drawing.Point(6, 15)
        Me.rb_conductor_si.Name = "rb_conductor_si"
        Me.rb_conductor_si.Size = New System.Drawing.Size(36, 17)
        Me.rb_conductor_si.TabIndex = 0
        Me.rb_conductor_si.TabStop = True
        Me.rb_conductor_si.Text = "Sí"
        Me.rb_conductor_si.UseVisualStyleBackColor = True
        '
        'bt_vehiculo
        '
        Me.bt_vehiculo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_vehiculo.Location = New System.Drawing.Point(327, 289)
        Me.bt_vehiculo.Name = "bt_vehiculo"
        Me.bt_vehiculo.Size = New System.Drawing.Size(156, 40)
        Me.bt_vehiculo.TabIndex = 25
        Me.bt_vehiculo.Text = "Vehículo"
        Me.bt_vehiculo.UseVisualStyleBackColor = True
        '
        'bt_alojamiento
        '
        Me.bt_alojamiento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_alojamiento.Location = New System.Drawing.Point(327, 243)
        Me.bt_alojamiento.Name = "bt_alojamiento"
        Me.bt_alojamiento.Size = New System.Drawing.Size(156, 40)
        Me.bt_alojamiento.TabIndex = 24
        Me.bt_alojamiento.Text = "Alojamiento"
        Me.bt_alojamiento.UseVisualStyleBackColor = True
        '
        'bt_guardar_puesto
        '
        Me.bt_guardar_puesto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_guardar_puesto.Location = New System.Drawing.Point(489, 183)
        Me.bt_guardar_puesto.Name = "bt_guardar_puesto"
        Me.bt_guardar_puesto.Size = New System.Drawing.Size(156, 24)
        Me.bt_guardar_puesto.TabIndex = 23
        Me.bt_guardar_puesto.Text = "Guardar Puesto"
        Me.bt_guardar_puesto.UseVisualStyleBackColor = True
        '
        'cb_especialidad
        '
        Me.cb_especialidad.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_especialidad.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cb_especialidad.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_especialidad.FormattingEnabled = True
        Me.cb_especialidad.Location = New System.Drawing.Point(489, 153)
        Me.cb_especialidad.Name = "cb_especialidad"
        Me.cb_especialidad.Size = New System.Drawing.Size(156, 21)
        Me.cb_especialidad.TabIndex = 22
        '
        'cb_rama
        '
        Me.cb_rama.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_rama.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cb_rama.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_rama.FormattingEnabled = True
        Me.cb_rama.Location = New System.Drawing.Point(165, 153)
        Me.cb_rama.Name = "cb_rama"
        Me.cb_rama.Size = New System.Drawing.Size(156, 21)
        Me.cb_rama.TabIndex = 21
        '
        'cb_puesto
        '
        Me.cb_puesto.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_puesto.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.TableLayoutPanel1.SetColumnSpan(Me.cb_puesto, 2)
        Me.cb_puesto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_puesto.FormattingEnabled = True
        Me.cb_puesto.Location = New System.Drawing.Point(165, 183)
        Me.cb_puesto.Name = "cb_puesto"
        Me.cb_puesto.Size = New System.Drawing.Size(318, 21)
        Me.cb_puesto.TabIndex = 20
        '
        'lb_especialidad
        '
        Me.lb_especialidad.AutoSize = True
        Me.lb_especialidad.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_especialidad.Location = New System.Drawing.Point(327, 150)
        Me.lb_especialidad.Name = "lb_especialidad"
        Me.lb_especialidad.Size = New System.Drawing.Size(156, 30)
        Me.lb_especialidad.TabIndex = 19
        Me.lb_especialidad.Text = "Especialidad"
        Me.lb_especialidad.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lb_rama
        '
        Me.lb_rama.AutoSize = True
        Me.lb_rama.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_rama.Location = New System.Drawing.Point(3, 150)
        Me.lb_rama.Name = "lb_rama"
        Me.lb_rama.Size = New System.Drawing.Size(156, 30)
        Me.lb_rama.TabIndex = 18
        Me.lb_rama.Text = "Rama"
        Me.lb_rama.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lb_puesto
        '
        Me.lb_puesto.AutoSize = True
        Me.lb_puesto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_puesto.Location = New System.Drawing.Point(3, 180)
        Me.lb_puesto.Name = "lb_puesto"
        Me.lb_puesto.Size = New System.Drawing.Size(156, 30)
        Me.lb_puesto.TabIndex = 17
        Me.lb_puesto.Text = "Puesto"
        Me.lb_puesto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'bt_inicio
        '
        Me.bt_inicio.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_inicio.Location = New System.Drawing.Point(3, 243)
        Me.bt_inicio.Name = "bt_inicio"
        Me.bt_inicio.Size = New System.Drawing.Size(156, 40)
        Me.bt_inicio.TabIndex = 12
        Me.bt_inicio.Text = "Inicio"
        Me.bt_inicio.UseVisualStyleBackColor = True
        '
        'bt_listado
        '
        Me.bt_listado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_listado.Enabled = False
        Me.bt_listado.Location = New System.Drawing.Point(651, 3)
        Me.bt_listado.Name = "bt_listado"
        Me.TableLayoutPanel1.SetRowSpan(Me.bt_listado, 2)
        Me.bt_listado.Size = New System.Drawing.Size(156, 54)
        Me.bt_listado.TabIndex = 14
        Me.bt_listado.Text = "Listado"
        Me.bt_listado.UseVisualStyleBackColor = True
        '
        'bt_reserva
        '
        Me.bt_reserva.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_reserva.Location = New System.Drawing.Point(651, 63)
        Me.bt_reserva.Name = "bt_reserva"
        Me.TableLayoutPanel1.SetRowSpan(Me.bt_reserva, 2)
        Me.bt_reserva.Size = New System.Drawing.Size(156, 54)
        Me.bt_reserva.TabIndex = 15
        Me.bt_reserva.Text = "Reserva"
        Me.bt_reserva.UseVisualStyleBackColor = True
        '
        'bt_baja
        '
        Me.bt_baja.BackColor = System.Drawing.Color.LightPink
        Me.bt_baja.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_baja.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_baja.ForeColor = System.Drawing.Color.DarkRed
        Me.bt_baja.Location = New System.Drawing.Point(651, 123)
        Me.bt_baja.Name = "bt_baja"
        Me.TableLayoutPanel1.SetRowSpan(Me.bt_baja, 2)
        Me.bt_baja.Size = New System.Drawing.Size(156, 54)
        Me.bt_baja.TabIndex = 16
        Me.bt_baja.Text = "Baja"
        Me.bt_baja.UseVisualStyleBackColor = False
        '
        'bt_fin
        '
        Me.bt_fin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_fin.Location = New System.Drawing.Point(3, 289)
        Me.bt_fin.Name = "bt_fin"
        Me.bt_fin.Size = New System.Drawing.Size(156, 40)
        Me.bt_fin.TabIndex = 13
        Me.bt_fin.Text = "Fin"
        Me.bt_fin.UseVisualStyleBackColor = True
        '
        'gb_casero
        '
        Me.gb_casero.Controls.Add(Me.bt_eliminar_alojamiento)
        Me.gb_casero.Controls.Add(Me.rb_casero_no)
        Me.gb_casero.Controls.Add(Me.rb_casero_si)
        Me.gb_casero.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_casero.Location = New System.Drawing.Point(489, 243)
        Me.gb_casero.Name = "gb_casero"
        Me.gb_casero.Size = New System.Drawing.Size(156, 40)
        Me.gb_casero.TabIndex = 28
        Me.gb_casero.TabStop = False
        Me.gb_casero.Text = "Casero"
        '
        'bt_eliminar_alojamiento
        '
        Me.bt_eliminar_alojamiento.BackgroundImage = My.Resources.Resources.x_cerrar
        Me.bt_eliminar_alojamiento.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_eliminar_alojamiento.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.bt_eliminar_alojamiento.Location = New System.Drawing.Point(124, 9)
        Me.bt_eliminar_alojamiento.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_eliminar_alojamiento.Name = "bt_eliminar_alojamiento"
        Me.bt_eliminar_alojamiento.Size = New System.Drawing.Size(24, 23)
        Me.bt_eliminar_alojamiento.TabIndex = 2
        Me.bt_eliminar_alojamiento.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.bt_eliminar_alojamiento.UseVisualStyleBackColor = True
        '
        'rb_casero_no
        '
        Me.rb_casero_no.AutoSize = True
        Me.rb_casero_no.Location = New System.Drawing.Point(64, 15)
        Me.rb_casero_no.Name = "rb_casero_no"
        Me.rb_casero_no.Size = New System.Drawing.Size(39, 17)
        Me.rb_casero_no.TabIndex = 1
        Me.rb_casero_no.TabStop = True
        Me.rb_casero_no.Text = "No"
        Me.rb_casero_no.UseVisualStyleBackColor = True
        '
        'rb_casero_si
        '
        Me.rb_casero_si.AutoSize = True
        Me.rb_casero_si.Location = New System.Drawing.Point(6, 15)
        Me.rb_casero_si.Name = "rb_casero_si"
        Me.rb_casero_si.Size = New System.Drawing.Size(36, 17)
        Me.rb_casero_si.TabIndex = 0
        Me.rb_casero_si.TabStop = True
        Me.rb_casero_si.Text = "Sí"
        Me.rb_casero_si.UseVisualStyleBackColor = True
        '
        'dtg_procesos_activos
        '
        Me.dtg_procesos_activos.AllowUserToAddRows = False
        Me.dtg_procesos_activos.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dtg_procesos_activos.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.dtg_procesos_activos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TableLayoutPanel1.SetColumnSpan(Me.dtg_procesos_activos, 6)
        Me.dtg_procesos_activos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtg_procesos_activos.Location = New System.Drawing.Point(3, 427)
        Me.dtg_procesos_activos.Name = "dtg_procesos_activos"
        Me.dtg_procesos_activos.Size = New System.Drawing.Size(968, 116)
        Me.dtg_procesos_activos.TabIndex = 32
        '
        'tb_observaciones_listado
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.tb_observaciones_listado, 2)
        Me.tb_observaciones_listado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_observaciones_listado.Location = New System.Drawing.Point(165, 381)
        Me.tb_observaciones_listado.Multiline = True
        Me.tb_observaciones_listado.Name = "tb_observaciones_listado"
        Me.tb_observaciones_listado.Size = New System.Drawing.Size(318, 40)
        Me.tb_observaciones_listado.TabIndex = 36
        '
        'lb_puesto_gestoria
        '
        Me.lb_puesto_gestoria.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.lb_puesto_gestoria, 2)
        Me.lb_puesto_gestoria.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_puesto_gestoria.Location = New System.Drawing.Point(327, 120)
        Me.lb_puesto_gestoria.Name = "lb_puesto_gestoria"
        Me.lb_puesto_gestoria.Size = New System.Drawing.Size(318, 30)
        Me.lb_puesto_gestoria.TabIndex = 37
        Me.lb_puesto_gestoria.Text = "Puesto_solvirel: "
        Me.lb_puesto_gestoria.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tlp_casero
        '
        Me.tlp_casero.ColumnCount = 1
        Me.tlp_casero.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_casero.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_casero.Controls.Add(Me.lb_casero, 0, 1)
        Me.tlp_casero.Controls.Add(Me.cb_casero, 0, 0)
        Me.tlp_casero.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_casero.Location = New System.Drawing.Point(648, 240)
        Me.tlp_casero.Margin = New System.Windows.Forms.Padding(0)
        Me.tlp_casero.Name = "tlp_casero"
        Me.tlp_casero.RowCount = 2
        Me.tlp_casero.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_casero.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_casero.Size = New System.Drawing.Size(162, 46)
        Me.tlp_casero.TabIndex = 48
        '
        'lb_casero
        '
        Me.lb_casero.AutoSize = True
        Me.lb_casero.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_casero.Location = New System.Drawing.Point(0, 23)
        Me.lb_casero.Margin = New System.Windows.Forms.Padding(0)
        Me.lb_casero.Name = "lb_casero"
        Me.lb_casero.Size = New System.Drawing.Size(162, 23)
        Me.lb_casero.TabIndex = 47
        Me.lb_casero.Text = "Selecciona casero"
        Me.lb_casero.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cb_casero
        '
        Me.cb_casero.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_casero.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cb_casero.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_casero.FormattingEnabled = True
        Me.cb_casero.Location = New System.Drawing.Point(0, 0)
        Me.cb_casero.Margin = New System.Windows.Forms.Padding(0)
        Me.cb_casero.Name = "cb_casero"
        Me.cb_casero.Size = New System.Drawing.Size(162, 21)
        Me.cb_casero.TabIndex = 30
        '
        'tlp_conductor
        '
        Me.tlp_conductor.ColumnCount = 1
        Me.tlp_conductor.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_conductor.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlp_conductor.Controls.Add(Me.lb_conductor, 0, 1)
        Me.tlp_conductor.Controls.Add(Me.cb_conductor, 0, 0)
        Me.tlp_conductor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_conductor.Location = New System.Drawing.Point(648, 286)
        Me.tlp_conductor.Margin = New System.Windows.Forms.Padding(0)
        Me.tlp_conductor.Name = "tlp_conductor"
        Me.tlp_conductor.RowCount = 2
        Me.tlp_conductor.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_conductor.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_conductor.Size = New System.Drawing.Size(162, 46)
        Me.tlp_conductor.TabIndex = 49
        '
        'lb_conductor
        '
        Me.lb_conductor.AutoSize = True
        Me.lb_conductor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_conductor.Location = New System.Drawing.Point(0, 23)
        Me.lb_conductor.Margin = New System.Windows.Forms.Padding(0)
        Me.lb_conductor.Name = "lb_conductor"
        Me.lb_conductor.Size = New System.Drawing.Size(162, 23)
        Me.lb_conductor.TabIndex = 48
        Me.lb_conductor.Text = "Selecciona conductor"
        Me.lb_conductor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cb_conductor
        '
        Me.cb_conductor.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cb_conductor.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cb_conductor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_conductor.FormattingEnabled = True
        Me.cb_conductor.Location = New System.Drawing.Point(0, 0)
        Me.cb_conductor.Margin = New System.Windows.Forms.Padding(0)
        Me.cb_conductor.Name = "cb_conductor"
        Me.cb_conductor.Size = New System.Drawing.Size(162, 21)
        Me.cb_conductor.TabIndex = 31
        '
        'Listado
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(974, 546)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Listado"
        Me.Text = "Listado"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.gb_conductor.ResumeLayout(False)
        Me.gb_conductor.PerformLayout()
        Me.gb_casero.ResumeLayout(False)
        Me.gb_casero.PerformLayout()
        CType(Me.dtg_procesos_activos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlp_casero.ResumeLayout(False)
        Me.tlp_casero.PerformLayout()
        Me.tlp_conductor.ResumeLayout(False)
        Me.tlp_conductor.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
