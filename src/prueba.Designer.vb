<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class prueba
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.gb_buscar_empleado = New System.Windows.Forms.GroupBox()
        Me.tlp_buscar_empleado = New System.Windows.Forms.TableLayoutPanel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.tb_buscar_empleado = New System.Windows.Forms.TextBox()
        Me.lbx_buscar_empleado = New System.Windows.Forms.ListBox()
        Me.bt_seleccionar_empleado = New System.Windows.Forms.Button()
        Me.bt_empleado_sin_codigo = New System.Windows.Forms.Button()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.puntuaciones = New System.Windows.Forms.ListBox()
        Me.llamadas = New System.Windows.Forms.ListBox()
        Me.incidencias = New System.Windows.Forms.ListBox()
        Me.procesos_seleccion = New System.Windows.Forms.ListBox()
        Me.historial_laboral = New System.Windows.Forms.ListBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.gb_observaciones = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.listado_observaciones_ind = New System.Windows.Forms.ListBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.gb_buscar_empleado.SuspendLayout()
        Me.tlp_buscar_empleado.SuspendLayout()
        Me.gb_observaciones.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 12
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.6!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.6!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.6!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.6!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.6!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.6!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.6!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.6!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.6!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.6!))
        Me.TableLayoutPanel1.Controls.Add(Me.gb_buscar_empleado, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.puntuaciones, 9, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.llamadas, 6, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.incidencias, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.procesos_seleccion, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.historial_laboral, 6, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.gb_observaciones, 0, 5)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 10
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1110, 611)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'gb_buscar_empleado
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.gb_buscar_empleado, 2)
        Me.gb_buscar_empleado.Controls.Add(Me.tlp_buscar_empleado)
        Me.gb_buscar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_buscar_empleado.Location = New System.Drawing.Point(3, 3)
        Me.gb_buscar_empleado.Name = "gb_buscar_empleado"
        Me.TableLayoutPanel1.SetRowSpan(Me.gb_buscar_empleado, 3)
        Me.gb_buscar_empleado.Size = New System.Drawing.Size(260, 177)
        Me.gb_buscar_empleado.TabIndex = 24
        Me.gb_buscar_empleado.TabStop = False
        Me.gb_buscar_empleado.Text = "Buscar Empleado"
        '
        'tlp_buscar_empleado
        '
        Me.tlp_buscar_empleado.ColumnCount = 2
        Me.tlp_buscar_empleado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp_buscar_empleado.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tlp_buscar_empleado.Controls.Add(Me.Button2, 0, 2)
        Me.tlp_buscar_empleado.Controls.Add(Me.tb_buscar_empleado, 0, 0)
        Me.tlp_buscar_empleado.Controls.Add(Me.lbx_buscar_empleado, 0, 1)
        Me.tlp_buscar_empleado.Controls.Add(Me.bt_seleccionar_empleado, 1, 0)
        Me.tlp_buscar_empleado.Controls.Add(Me.bt_empleado_sin_codigo, 1, 1)
        Me.tlp_buscar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_buscar_empleado.Location = New System.Drawing.Point(3, 16)
        Me.tlp_buscar_empleado.Name = "tlp_buscar_empleado"
        Me.tlp_buscar_empleado.RowCount = 4
        Me.tlp_buscar_empleado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_buscar_empleado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_buscar_empleado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_buscar_empleado.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlp_buscar_empleado.Size = New System.Drawing.Size(254, 158)
        Me.tlp_buscar_empleado.TabIndex = 0
        '
        'Button2
        '
        Me.Button2.BackgroundImage = Global.SeleccionPersonal.My.Resources.Resources.mas1
        Me.Button2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Button2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button2.Enabled = False
        Me.Button2.Location = New System.Drawing.Point(217, 81)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(34, 33)
        Me.Button2.TabIndex = 24
        Me.Button2.UseVisualStyleBackColor = True
        '
        'tb_buscar_empleado
        '
        Me.tb_buscar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_buscar_empleado.Location = New System.Drawing.Point(3, 3)
        Me.tb_buscar_empleado.Name = "tb_buscar_empleado"
        Me.tb_buscar_empleado.Size = New System.Drawing.Size(208, 20)
        Me.tb_buscar_empleado.TabIndex = 0
        '
        'lbx_buscar_empleado
        '
        Me.lbx_buscar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbx_buscar_empleado.FormattingEnabled = True
        Me.lbx_buscar_empleado.Location = New System.Drawing.Point(3, 42)
        Me.lbx_buscar_empleado.Name = "lbx_buscar_empleado"
        Me.tlp_buscar_empleado.SetRowSpan(Me.lbx_buscar_empleado, 3)
        Me.lbx_buscar_empleado.Size = New System.Drawing.Size(208, 113)
        Me.lbx_buscar_empleado.TabIndex = 1
        Me.lbx_buscar_empleado.Visible = False
        '
        'bt_seleccionar_empleado
        '
        Me.bt_seleccionar_empleado.BackgroundImage = Global.SeleccionPersonal.My.Resources.Resources.play
        Me.bt_seleccionar_empleado.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_seleccionar_empleado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_seleccionar_empleado.Location = New System.Drawing.Point(214, 0)
        Me.bt_seleccionar_empleado.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_seleccionar_empleado.Name = "bt_seleccionar_empleado"
        Me.bt_seleccionar_empleado.Size = New System.Drawing.Size(40, 39)
        Me.bt_seleccionar_empleado.TabIndex = 2
        Me.bt_seleccionar_empleado.UseVisualStyleBackColor = True
        '
        'bt_empleado_sin_codigo
        '
        Me.bt_empleado_sin_codigo.BackgroundImage = Global.SeleccionPersonal.My.Resources.Resources.limpiar
        Me.bt_empleado_sin_codigo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bt_empleado_sin_codigo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bt_empleado_sin_codigo.Location = New System.Drawing.Point(214, 39)
        Me.bt_empleado_sin_codigo.Margin = New System.Windows.Forms.Padding(0)
        Me.bt_empleado_sin_codigo.Name = "bt_empleado_sin_codigo"
        Me.bt_empleado_sin_codigo.Size = New System.Drawing.Size(40, 39)
        Me.bt_empleado_sin_codigo.TabIndex = 3
        Me.bt_empleado_sin_codigo.UseVisualStyleBackColor = True
        '
        'TextBox5
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.TextBox5, 2)
        Me.TextBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox5.Location = New System.Drawing.Point(185, 227)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(176, 20)
        Me.TextBox5.TabIndex = 21
        '
        'TextBox4
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.TextBox4, 2)
        Me.TextBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox4.Location = New System.Drawing.Point(185, 171)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(176, 20)
        Me.TextBox4.TabIndex = 20
        '
        'TextBox3
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.TextBox3, 2)
        Me.TextBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox3.Location = New System.Drawing.Point(185, 115)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(176, 20)
        Me.TextBox3.TabIndex = 19
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label5.Location = New System.Drawing.Point(94, 224)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(85, 57)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "subcapitulo"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label4.Location = New System.Drawing.Point(94, 168)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 56)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "capitulo turno"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.Location = New System.Drawing.Point(94, 112)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(85, 56)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "estructura"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'puntuaciones
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.puntuaciones, 3)
        Me.puntuaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.puntuaciones.FormattingEnabled = True
        Me.puntuaciones.Location = New System.Drawing.Point(857, 186)
        Me.puntuaciones.Name = "puntuaciones"
        Me.TableLayoutPanel1.SetRowSpan(Me.puntuaciones, 2)
        Me.puntuaciones.Size = New System.Drawing.Size(250, 116)
        Me.puntuaciones.TabIndex = 5
        '
        'llamadas
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.llamadas, 6)
        Me.llamadas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.llamadas.FormattingEnabled = True
        Me.llamadas.Location = New System.Drawing.Point(605, 3)
        Me.llamadas.Name = "llamadas"
        Me.TableLayoutPanel1.SetRowSpan(Me.llamadas, 3)
        Me.llamadas.Size = New System.Drawing.Size(502, 177)
        Me.llamadas.TabIndex = 4
        '
        'incidencias
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.incidencias, 4)
        Me.incidencias.Dock = System.Windows.Forms.DockStyle.Fill
        Me.incidencias.FormattingEnabled = True
        Me.incidencias.Location = New System.Drawing.Point(269, 3)
        Me.incidencias.Name = "incidencias"
        Me.TableLayoutPanel1.SetRowSpan(Me.incidencias, 2)
        Me.incidencias.Size = New System.Drawing.Size(330, 116)
        Me.incidencias.TabIndex = 3
        '
        'procesos_seleccion
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.procesos_seleccion, 4)
        Me.procesos_seleccion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.procesos_seleccion.FormattingEnabled = True
        Me.procesos_seleccion.Location = New System.Drawing.Point(269, 125)
        Me.procesos_seleccion.Name = "procesos_seleccion"
        Me.TableLayoutPanel1.SetRowSpan(Me.procesos_seleccion, 3)
        Me.procesos_seleccion.Size = New System.Drawing.Size(330, 177)
        Me.procesos_seleccion.TabIndex = 2
        '
        'historial_laboral
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.historial_laboral, 3)
        Me.historial_laboral.Dock = System.Windows.Forms.DockStyle.Fill
        Me.historial_laboral.FormattingEnabled = True
        Me.historial_laboral.Location = New System.Drawing.Point(605, 186)
        Me.historial_laboral.Name = "historial_laboral"
        Me.TableLayoutPanel1.SetRowSpan(Me.historial_laboral, 2)
        Me.historial_laboral.Size = New System.Drawing.Size(246, 116)
        Me.historial_laboral.TabIndex = 1
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RadioButton1.Location = New System.Drawing.Point(3, 59)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(85, 50)
        Me.RadioButton1.TabIndex = 11
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "General proceso"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RadioButton2.Location = New System.Drawing.Point(3, 115)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(85, 50)
        Me.RadioButton2.TabIndex = 12
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "colectiva"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RadioButton3.Location = New System.Drawing.Point(3, 171)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(85, 50)
        Me.RadioButton3.TabIndex = 13
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "individual"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'DateTimePicker1
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.DateTimePicker1, 2)
        Me.DateTimePicker1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePicker1.Location = New System.Drawing.Point(185, 59)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(176, 20)
        Me.DateTimePicker1.TabIndex = 15
        '
        'gb_observaciones
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.gb_observaciones, 12)
        Me.gb_observaciones.Controls.Add(Me.TableLayoutPanel2)
        Me.gb_observaciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_observaciones.Location = New System.Drawing.Point(3, 308)
        Me.gb_observaciones.Name = "gb_observaciones"
        Me.TableLayoutPanel1.SetRowSpan(Me.gb_observaciones, 5)
        Me.gb_observaciones.Size = New System.Drawing.Size(1104, 300)
        Me.gb_observaciones.TabIndex = 25
        Me.gb_observaciones.TabStop = False
        Me.gb_observaciones.Text = "Observaciones"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 12
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 8.333333!))
        Me.TableLayoutPanel2.Controls.Add(Me.Label2, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.TextBox5, 2, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.Button1, 11, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.TextBox4, 2, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.listado_observaciones_ind, 5, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.TextBox3, 2, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.TextBox2, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label5, 1, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.RadioButton1, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label4, 1, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.RadioButton2, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Label3, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.RadioButton3, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.DateTimePicker1, 2, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 5
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(1098, 281)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'listado_observaciones_ind
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.listado_observaciones_ind, 7)
        Me.listado_observaciones_ind.Dock = System.Windows.Forms.DockStyle.Fill
        Me.listado_observaciones_ind.FormattingEnabled = True
        Me.listado_observaciones_ind.Location = New System.Drawing.Point(458, 59)
        Me.listado_observaciones_ind.Name = "listado_observaciones_ind"
        Me.TableLayoutPanel2.SetRowSpan(Me.listado_observaciones_ind, 4)
        Me.listado_observaciones_ind.Size = New System.Drawing.Size(637, 219)
        Me.listado_observaciones_ind.TabIndex = 25
        '
        'TextBox2
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.TextBox2, 11)
        Me.TextBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox2.Location = New System.Drawing.Point(3, 3)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(995, 50)
        Me.TextBox2.TabIndex = 10
        '
        'Button1
        '
        Me.Button1.BackgroundImage = Global.SeleccionPersonal.My.Resources.Resources.mas1
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Button1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button1.Enabled = False
        Me.Button1.Location = New System.Drawing.Point(1004, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(91, 50)
        Me.Button1.TabIndex = 26
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Location = New System.Drawing.Point(94, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 56)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "vencimiento"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'prueba
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1110, 611)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "prueba"
        Me.Text = "prueba"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.gb_buscar_empleado.ResumeLayout(False)
        Me.tlp_buscar_empleado.ResumeLayout(False)
        Me.tlp_buscar_empleado.PerformLayout()
        Me.gb_observaciones.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents puntuaciones As ListBox
    Friend WithEvents llamadas As ListBox
    Friend WithEvents incidencias As ListBox
    Friend WithEvents procesos_seleccion As ListBox
    Friend WithEvents historial_laboral As ListBox
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents DateTimePicker1 As DateTimePicker
    Friend WithEvents gb_buscar_empleado As GroupBox
    Friend WithEvents tlp_buscar_empleado As TableLayoutPanel
    Friend WithEvents tb_buscar_empleado As TextBox
    Friend WithEvents lbx_buscar_empleado As ListBox
    Friend WithEvents bt_seleccionar_empleado As Button
    Friend WithEvents bt_empleado_sin_codigo As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents gb_observaciones As GroupBox
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents listado_observaciones_ind As ListBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Button1 As Button
End Class
