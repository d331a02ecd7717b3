' Builds the panels of the accommodation form at runtime: transport selection, employee and
' destination, and hotel booking details. Each function takes a column and row count, creates a
' docked, auto-sizing TableLayoutPanel, and creates its child controls through a fresh
' ConsultasCaptador built from id_asunto_, _auth_id and id_cliente_. It then wires events to
' handlers on this form or on Empleado objects, places the controls in cells and returns the panel
' for the caller to insert. Lookup lists and combo boxes are filled by database queries when a
' panel is built, so they reflect the tables at that moment. Tooltips are attached last because
' they are read from the buttons already placed in the panel.
Partial Public Class Nuevo_Alojamiento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the transport panel with two lookup groups, medium and company, side by side, and a
    ''' column of action buttons. The placements below use columns 0 to 4 and rows 0 to 3, so the
    ''' caller is expected to pass at least 5 columns and 4 rows.
    ''' </summary>
    Public Function anadir_tlp_transporte(ByVal col As Integer, ByVal fila As Integer) As TableLayoutPanel
        Dim f As New ConsultasCaptador(CStr(id_asunto_), _auth_id, id_cliente_)

        Dim tlp As New TableLayoutPanel
        tlp.Location = New Point(1, 1)
        tlp.Name = "tlp_transportes"
        tlp.ColumnCount = col
        tlp.RowCount = fila
        tlp.AutoSize = True
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink

        ' Every row gets the same percent weight, 1 / RowCount. For fila = 4 each row gets 0.25,
        ' and the rows share the height equally.
        For i As Integer = 0 To tlp.RowCount - 1
            tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp.RowCount))
        Next

        ' Percent styles act as relative weights. With col = 5 the weights come out as 0.35, 0.05,
        ' 0.35, 0.05 and 0.2. They total 1.0, so each lookup group, which spans a 0.35 and a 0.05
        ' column, gets 40% of the width and the button column gets 20%. Any column past index 4
        ' falls to the final branch and gets 0.05.
        For i As Integer = 0 To tlp.ColumnCount - 1
            If i = 0 Or i = 2 Then
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.35))
            ElseIf i = 0 Or i = 4 Then
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.2))
            Else
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.05))
            End If
        Next

        tlp.Dock = DockStyle.Fill

        ' Inner 2x2 grid for the transport medium: the text box sits in row 0, the list box below
        ' it in row 1, and the select button in a fixed 40-pixel column to the right. Row weights
        ' of 0.25 and 0.75 give the list most of the height.
        Dim tlp_medio_transporte As New TableLayoutPanel
        tlp_medio_transporte.Location = New Point(1, 1)
        tlp_medio_transporte.Name = "tlp_transportes1"
        tlp_medio_transporte.ColumnCount = 2
        tlp_medio_transporte.RowCount = 2
        tlp_medio_transporte.AutoSize = True
        tlp_medio_transporte.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i As Integer = 0 To tlp_medio_transporte.RowCount - 1
            If i = 0 Then
                tlp_medio_transporte.RowStyles.Add(New RowStyle(SizeType.Percent, 0.25))
            Else
                tlp_medio_transporte.RowStyles.Add(New RowStyle(SizeType.Percent, 0.75))
            End If
        Next

        For i As Integer = 0 To tlp_medio_transporte.ColumnCount - 1
            If i = 1 Then
                tlp_medio_transporte.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 40))
            Else
                tlp_medio_transporte.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            End If
        Next

        tlp_medio_transporte.Dock = DockStyle.Fill

        ' Same 2x2 layout as the medium group, repeated for the company lookup so both groups line
        ' up column for column.
        Dim tlp_compañia As New TableLayoutPanel
        tlp_compañia.Location = New Point(1, 1)
        tlp_compañia.Name = "tlp_transportes2"
        tlp_compañia.ColumnCount = 2
        tlp_compañia.RowCount = 2
        tlp_compañia.AutoSize = True
        tlp_compañia.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i As Integer = 0 To tlp_compañia.RowCount - 1
            If i = 0 Then
                tlp_compañia.RowStyles.Add(New RowStyle(SizeType.Percent, 0.25))
            Else
                tlp_compañia.RowStyles.Add(New RowStyle(SizeType.Percent, 0.75))
            End If
        Next

        For i As Integer = 0 To tlp_compañia.ColumnCount - 1
            If i = 1 Then
                tlp_compañia.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 40))
            Else
                tlp_compañia.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            End If
        Next

        tlp_compañia.Dock = DockStyle.Fill

        'Creacion de controles
        Dim tb_medio_transporte As New TextBox
        Dim lbx_medio_transporte As New ListBox
        ' nuevo_objeto returns the finished control, and the instance created by New on the line
        ' above is replaced. The list box starts hidden.
        tb_medio_transporte = f.nuevo_objeto(2, "tb_medio_transporte", "", "")
        lbx_medio_transporte = f.nuevo_objeto(9, "lbx_medio_transporte", "", "")
        lbx_medio_transporte.Visible = False
        'Añadir lista de medios de transporte
        Dim tb_medio_transportes_consulta As String
        ' Takes rows whose f_eliminar is null, aliased as id and cod and sorted by cod. The
        ' resulting string list is handed to a dedicated Empleado instance.
        tb_medio_transportes_consulta = "SELECT id_medio_transporte as id, cod_medio_transporte as cod 
FROM cptcn_viajes_medios_transporte WHERE f_eliminar IS NULL ORDER BY cod_medio_transporte ASC"
        Dim lista_clientes As List(Of String)
        lista_clientes = f.consulta_lista_string(tb_medio_transportes_consulta)
        ' Each lookup gets its own Empleado object holding its own list, so transport-medium and
        ' company entries are never mixed. The text box's TextChanged and Click events and the
        ' list box's KeyUp event are all routed to that one instance.
        Dim cls As New Empleado(CStr(id_asunto_), _auth_id, lista_clientes)
        AddHandler tb_medio_transporte.TextChanged, AddressOf cls.tb_TextChanged
        AddHandler tb_medio_transporte.Click, AddressOf cls.input_Click
        AddHandler lbx_medio_transporte.KeyUp, AddressOf cls.lista_autocomplete_KeyUp

        Dim bt_seleccionar_medio As New Button
        bt_seleccionar_medio = f.nuevo_objeto(5, "bt_seleccionar_transporte", "", "Activa el transporte seleccionado")
        Dim valor_boton_est As String = "play"
        ' GetObject looks up the image resource by name. If no resource has that name it returns
        ' Nothing, and the button has no background image.
        bt_seleccionar_medio.BackgroundImage = My.Resources.ResourceManager.GetObject(valor_boton_est)
        bt_seleccionar_medio.BackgroundImageLayout = ImageLayout.Zoom
        bt_seleccionar_medio.TextImageRelation = TextImageRelation.ImageAboveText
        ' Both select buttons, medium and company, share this single Click handler.
        AddHandler bt_seleccionar_medio.Click, AddressOf bt_activar_textbox


        Dim tb_compañia As New TextBox
        Dim lbx_compañia As New ListBox
        tb_compañia = f.nuevo_objeto(2, "tb_compañia", "", "")
        lbx_compañia = f.nuevo_objeto(9, "lbx_compañia", "", "")
        lbx_compañia.Visible = False
        'Añadir lista de compañias de transporte
        Dim tb_compañias_consulta As String
        ' Same query pattern as the medium list, here read from the agencies table. The company
        ' box therefore suggests agencies ordered by cod_agencia.
        tb_compañias_consulta = "SELECT id_agencia as id, cod_agencia as cod 
FROM cptcn_viajes_agencias WHERE f_eliminar IS NULL ORDER BY cod_agencia ASC"
        Dim lista_companias As List(Of String)
        lista_companias = f.consulta_lista_string(tb_compañias_consulta)
        ' Separate Empleado instance for the company lookup, built the same way as cls but over
        ' the agency list.
        Dim cls_c As New Empleado(CStr(id_asunto_), _auth_id, lista_companias)
        AddHandler tb_compañia.TextChanged, AddressOf cls_c.tb_TextChanged
        AddHandler tb_compañia.Click, AddressOf cls_c.input_Click
        AddHandler lbx_compañia.KeyUp, AddressOf cls_c.lista_autocomplete_KeyUp

        Dim bt_seleccionar_compañia As New Button
        bt_seleccionar_compañia = f.nuevo_objeto(5, "bt_seleccionar_compañia", "", "Activa el compañia seleccionada")
        valor_boton_est = "play"
        bt_seleccionar_compañia.BackgroundImage = My.Resources.ResourceManager.GetObject(valor_boton_est)
        bt_seleccionar_compañia.BackgroundImageLayout = ImageLayout.Zoom
        bt_seleccionar_compañia.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_seleccionar_compañia.Click, AddressOf bt_activar_textbox

        ' The three action buttons open other forms or listings through this form's handlers. They
        ' carry text rather than an image.
        Dim bt_nuevo_medio_transporte As New Button
        bt_nuevo_medio_transporte = f.nuevo_objeto(5, "bt_nuevo_medio_transp", "Nuevo Medio Transp.", "Formulario para crear un nuevo medio de transporte")
        AddHandler bt_nuevo_medio_transporte.Click, AddressOf bt_nuevo_medio_transp_

        Dim bt_nueva_agencia_transporte As New Button
        bt_nueva_agencia_transporte = f.nuevo_objeto(5, "bt_nueva_agencia_transp", "Nueva Agencia Transp.", "Formulario para crear una nueva agencia de transporte")
        AddHandler bt_nueva_agencia_transporte.Click, AddressOf bt_nuevo_agencia_transp_

        Dim bt_listado_viajes As New Button
        bt_listado_viajes = f.nuevo_objeto(5, "bt_listado_viajes", "Listado de Viajes", "Abre el listado de todos los viajes realizados")
        AddHandler bt_listado_viajes.Click, AddressOf bt_lista_de_viajes_

        'Estructura de tablas
        tlp_medio_transporte.Controls.Add(tb_medio_transporte, 0, 0)
        tlp_medio_transporte.Controls.Add(lbx_medio_transporte, 0, 1)
        tlp_medio_transporte.Controls.Add(bt_seleccionar_medio, 1, 0)

        tlp_compañia.Controls.Add(tb_compañia, 0, 0)
        tlp_compañia.Controls.Add(lbx_compañia, 0, 1)
        tlp_compañia.Controls.Add(bt_seleccionar_compañia, 1, 0)


        ' Each group spans 4 rows and 2 columns. The medium group covers columns 0 and 1 and the
        ' company group covers columns 2 and 3, which leaves column 4 for the action buttons.
        tlp.Controls.Add(tlp_medio_transporte, 0, 0)
        tlp.SetRowSpan(tlp_medio_transporte, 4)
        tlp.SetColumnSpan(tlp_medio_transporte, 2)

        tlp.Controls.Add(tlp_compañia, 2, 0)
        tlp.SetRowSpan(tlp_compañia, 4)
        tlp.SetColumnSpan(tlp_compañia, 2)

        ' Action buttons stack in column 4 on rows 0 to 2, inside the vertical span of the two
        ' groups.
        tlp.Controls.Add(bt_nuevo_medio_transporte, 4, 0)
        tlp.Controls.Add(bt_nueva_agencia_transporte, 4, 1)
        tlp.Controls.Add(bt_listado_viajes, 4, 2)

        'Inserción de tooltip a los controles
        Dim tp_botones_erp As New ToolTip()
        For Each btn As Control In f.ObtenerControles(Of Button)(tlp)
            Dim c_btn As New Button
            c_btn = btn
            tp_botones_erp.SetToolTip(c_btn, c_btn.Tag)
        Next
        Return tlp
    End Function
    ''' <summary>
    ''' Builds a small grid showing the selected employee and an editable work destination. The
    ''' layout uses columns 0 to 2 and rows 0 and 1.
    ''' </summary>
    Public Function anadir_tlp_empleado_hotel(ByVal col As Integer, ByVal fila As Integer) As TableLayoutPanel
        Dim f As New ConsultasCaptador(CStr(id_asunto_), _auth_id, id_cliente_)
        Dim tlp As New TableLayoutPanel
        tlp.Location = New Point(1, 1)
        tlp.Name = "tlp_empleado_hotel"
        tlp.ColumnCount = col
        tlp.RowCount = fila
        tlp.AutoSize = True
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i As Integer = 0 To tlp.RowCount - 1
            tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp.RowCount))
        Next

        ' Column weights of 0.2, 0.6 and 0.2 give the middle column three times the width of each
        ' side column. Every column past index 2 also gets 0.2.
        For i As Integer = 0 To tlp.ColumnCount - 1
            If i = 0 Then
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.2))
            ElseIf i = 1 Then
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.6))
            Else
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.2))
            End If
        Next

        tlp.Dock = DockStyle.Fill

        Dim lb_empleado_seleccionado As New Label
        Dim tb_empleado_seleccionado As New TextBox
        Dim tb_cod_empleado_seleccionado As New TextBox
        ' The employee name and code boxes are disabled, so the user cannot type in them and only
        ' code can set their text. The destination box stays editable.
        lb_empleado_seleccionado = f.nuevo_objeto(4, "lb_empleado_seleccionado", "Empleado", "")
        tb_empleado_seleccionado = f.nuevo_objeto(2, "tb_empleado_seleccionado", "", "")
        tb_empleado_seleccionado.Enabled = False
        tb_cod_empleado_seleccionado = f.nuevo_objeto(2, "tb_cod_empleado_seleccionado", "", "")
        tb_cod_empleado_seleccionado.Enabled = False

        Dim lb_destino_obra As New Label
        Dim tb_destino_obra As New TextBox
        lb_destino_obra = f.nuevo_objeto(4, "lb_destino_obra", "Destino obra", "")
        tb_destino_obra = f.nuevo_objeto(2, "tb_destino_obra", "", "")

        ' Row 0 holds the label, the employee name and the employee code. Row 1 holds the
        ' destination label and its text box, with column 2 left empty.
        tlp.Controls.Add(lb_empleado_seleccionado, 0, 0)
        tlp.Controls.Add(tb_empleado_seleccionado, 1, 0)
        tlp.Controls.Add(tb_cod_empleado_seleccionado, 2, 0)

        tlp.Controls.Add(lb_destino_obra, 0, 1)
        tlp.Controls.Add(tb_destino_obra, 1, 1)

        Return tlp
    End Function
    ''' <summary>
    ''' Builds the booking panel with hotel, reservation and invoice numbers, room type, board,
    ''' booking channel, check-in and check-out dates, an employee-discount group and the create and
    ''' modify buttons. The placements use columns 0 to 6 and rows 0 to 5, so the caller is expected
    ''' to pass at least 7 columns and 6 rows.
    ''' </summary>
    Public Function anadir_tlp_regimen_alojamiento(ByVal col As Integer, ByVal fila As Integer) As TableLayoutPanel
        Dim f As New ConsultasCaptador(CStr(id_asunto_), _auth_id, id_cliente_)

        Dim tlp As New TableLayoutPanel
        tlp.Location = New Point(1, 1)
        tlp.Name = "tlp_regimen_alojamiento"
        tlp.ColumnCount = col
        tlp.RowCount = fila
        ' Padding of 1 and zero margin keep the panel tight against its container.
        tlp.Padding = New Padding(1)
        tlp.Margin = New Padding(0)
        tlp.AutoSize = True
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i As Integer = 0 To tlp.RowCount - 1
            tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp.RowCount))
        Next

        ' With col = 7, columns 0 to 4 get 0.15 and columns 5 and 6 get 0.125. That totals 5 x
        ' 0.15 + 2 x 0.125 = 1.0, so the two narrower columns together take 25% of the width.
        For i As Integer = 0 To tlp.ColumnCount - 1
            If i = 5 Or i = 6 Then
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.125))
            Else
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.15))
            End If
        Next

        tlp.Dock = DockStyle.Fill

        Dim lb_hotel_seleccionado As New Label
        Dim tb_hotel_seleccionado As New TextBox
        Dim tb_id_hotel_seleccionado As New TextBox
        Dim tb_id_hotel_requerido As New TextBox
        lb_hotel_seleccionado = f.nuevo_objeto(4, "lb_hotel_seleccionado", "Hotel", "")
        ' The hotel name and both id boxes are disabled, so only code fills them.
        tb_hotel_seleccionado = f.nuevo_objeto(2, "tb_hotel_seleccionado", "", "")
        tb_hotel_seleccionado.Enabled = False
        tb_id_hotel_seleccionado = f.nuevo_objeto(2, "tb_id_hotel_seleccionado", "", "")
        ' Changing the selected hotel id runs cargar_tipos_habitacion, so setting this box from
        ' code triggers that step without any user action.
        AddHandler tb_id_hotel_seleccionado.TextChanged, AddressOf cargar_tipos_habitacion
        tb_id_hotel_seleccionado.Enabled = False
        tb_id_hotel_requerido = f.nuevo_objeto(2, "tb_id_hotel_requerido", "", "")
        tb_id_hotel_requerido.Enabled = False

        Dim lb_num_reserva As New Label
        Dim tb_num_reserva As New TextBox
        lb_num_reserva = f.nuevo_objeto(4, "lb_num_reserva", "Nº Reserva", "")
        tb_num_reserva = f.nuevo_objeto(2, "tb_num_reserva", "", "")
        ' The reservation number is disabled but has a TextChanged handler, so
        ' tb_num_reserva_TextChanged runs when code writes a number here.
        tb_num_reserva.Enabled = False
        AddHandler tb_num_reserva.TextChanged, AddressOf tb_num_reserva_TextChanged

        Dim lb_num_factura As New Label
        Dim tb_num_factura As New TextBox
        lb_num_factura = f.nuevo_objeto(4, "lb_num_factura", "Nº Factura", "")
        tb_num_factura = f.nuevo_objeto(2, "tb_num_factura", "", "")

        Dim lb_tipo_habitacion As New Label
        Dim cb_tipo_habitacion As New ComboBox
        lb_tipo_habitacion = f.nuevo_objeto(4, "lb_tipo_habitacion", "Tipo Habitación", "")
        ' Unlike the régimen and canal combos below, the room-type combo is not loaded here.
        cb_tipo_habitacion = f.nuevo_objeto(1, "cb_tipo_habitacion", "", "")

        'cargo combox tipo de regimen
        Dim lb_regimen As New Label
        Dim cb_regimen As New ComboBox
        lb_regimen = f.nuevo_objeto(4, "lb_regimen", "Régimen", "")
        cb_regimen = f.nuevo_objeto(1, "cb_regimen", "", "")

        Dim dt_e_regimen As New DataTable
        ' Only rows whose f_eliminar is null are loaded. The cod and id column names are passed to
        ' cargar_combobox, which returns the combo that gets placed in the grid.
        dt_e_regimen = f.consulta_datatable("SELECT cod_regimen_alojamiento, id_regimen_alojamiento FROM cptcn_regimenes_alojamiento WHERE f_eliminar IS NULL;")
        cb_regimen = f.cargar_combobox(cb_regimen, dt_e_regimen, "cod_regimen_alojamiento", "id_regimen_alojamiento")

        'Cargo combox canal de reserva
        Dim lb_canal_reserva As New Label
        Dim cb_canal_reserva As New ComboBox
        lb_canal_reserva = f.nuevo_objeto(4, "lb_canal_reserva", "Canal Reserva", "")
        cb_canal_reserva = f.nuevo_objeto(1, "cb_canal_reserva", "", "")

        Dim dt_canales_reserva As New DataTable
        ' Same loading pattern as the régimen combo, reading the booking-channel table.
        dt_canales_reserva = f.consulta_datatable("SELECT cod_canal_reserva, id_canal_reserva FROM cptcn_canales_reserva WHERE f_eliminar IS NULL;")
        cb_canal_reserva = f.cargar_combobox(cb_canal_reserva, dt_canales_reserva, "cod_canal_reserva", "id_canal_reserva")

        Dim lb_chekin As New Label
        Dim dtp_chekin As New DateTimePicker
        lb_chekin = f.nuevo_objeto(4, "lb_chekin", "Chek In", "")
        dtp_chekin = f.nuevo_objeto(3, "dtp_chekin", "", "")
        ' Both date pickers share dtp_MouseDown.
        AddHandler dtp_chekin.MouseDown, AddressOf dtp_MouseDown

        Dim lb_chekout As New Label
        Dim dtp_chekout As New DateTimePicker
        lb_chekout = f.nuevo_objeto(4, "lb_chekout", "Chek Out", "")
        dtp_chekout = f.nuevo_objeto(3, "dtp_chekout", "", "")
        AddHandler dtp_chekout.MouseDown, AddressOf dtp_MouseDown

        Dim bt_generar_alojamiento As New Button
        ' The create and modify buttons get resource images and no text. Their fourth nuevo_objeto
        ' argument is a description, and the tooltip pass at the end reads Tag.
        bt_generar_alojamiento = f.nuevo_objeto(5, "bt_generar_alojamiento", "", "Crea nuevo alojamiento en la bbdd")
        Dim valor_boton_est As String = "checkverde"
        bt_generar_alojamiento.BackgroundImage = My.Resources.ResourceManager.GetObject(valor_boton_est)
        bt_generar_alojamiento.BackgroundImageLayout = ImageLayout.Zoom
        bt_generar_alojamiento.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_generar_alojamiento.Click, AddressOf btGenerar_alojamiento_Click

        Dim bt_modificar_alojamiento As New Button
        bt_modificar_alojamiento = f.nuevo_objeto(5, "bt_modificar_alojamiento", "", "Modifica el alojamiento seleccionado")
        valor_boton_est = "actualizar1"
        bt_modificar_alojamiento.BackgroundImage = My.Resources.ResourceManager.GetObject(valor_boton_est)
        bt_modificar_alojamiento.BackgroundImageLayout = ImageLayout.Zoom
        bt_modificar_alojamiento.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_modificar_alojamiento.Click, AddressOf bt_ModificarReserva_Click

        Dim gb_dto_empleado As New GroupBox
        Dim tlp_dto_empleado As New TableLayoutPanel
        Dim tb_descuento As New TextBox
        Dim tb_modo_devolucion As New TextBox
        Dim ck_vehiculo As New CheckBox
        Dim rd_descuento_si, rd_descuento_no As New RadioButton

        ' The group box hosts its own 2x3 grid, so the discount controls lay out independently of
        ' the outer columns.
        gb_dto_empleado = crear_gb("gb_dto_empleado", "Descuento Empleado", "1")
        gb_dto_empleado.Padding = New Padding(3)
        gb_dto_empleado.Margin = New Padding(1)

        'tlp_dto_empleado
        tlp_dto_empleado.Location = New Point(1, 1)
        tlp_dto_empleado.Name = "tlp_dto_empleado"
        tlp_dto_empleado.ColumnCount = 2
        tlp_dto_empleado.RowCount = 3
        tlp_dto_empleado.Padding = New Padding(0)
        tlp_dto_empleado.Margin = New Padding(0)
        tlp_dto_empleado.AutoSize = True
        tlp_dto_empleado.AutoSizeMode = AutoSizeMode.GrowAndShrink

        'Seccion filas y columnas de cada Tablalayoutpanel
        For i As Integer = 0 To tlp_dto_empleado.RowCount - 1
            tlp_dto_empleado.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp_dto_empleado.RowCount))
        Next

        For i As Integer = 0 To tlp_dto_empleado.ColumnCount - 1
            If i = 1 Then
                tlp_dto_empleado.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.6))
            Else
                tlp_dto_empleado.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.4))
            End If
        Next
        tlp_dto_empleado.Dock = DockStyle.Fill

        tb_descuento = f.nuevo_objeto(2, "tb_descuento", "", "")
        tb_modo_devolucion = f.nuevo_objeto(2, "tb_modo_devolucion", "", "")
        ck_vehiculo = f.nuevo_objeto(6, "ck_vehiculo", "Solicita vehículo", "")
        ' RightToLeft places the check box to the right of its caption, and the caption is
        ' left-aligned.
        ck_vehiculo.RightToLeft = RightToLeft.Yes
        ck_vehiculo.TextAlign = ContentAlignment.MiddleLeft

        ' Both radio buttons share tlp_dto_empleado as their parent, so WinForms treats them as
        ' one group and checking one clears the other.
        rd_descuento_si = f.nuevo_objeto(8, "rb_descuento_si", "Sí", "")
        rd_descuento_no = f.nuevo_objeto(8, "rb_descuento_no", "No", "")

        ' Row 0 holds the Sí and No radios. Row 1 holds the discount box and the vehicle checkbox.
        ' Row 2 holds the return-mode box spanning both columns.
        tlp_dto_empleado.Controls.Add(rd_descuento_si, 0, 0)
        tlp_dto_empleado.Controls.Add(rd_descuento_no, 1, 0)
        tlp_dto_empleado.Controls.Add(tb_descuento, 0, 1)
        tlp_dto_empleado.Controls.Add(tb_modo_devolucion, 0, 2)
        tlp_dto_empleado.SetColumnSpan(tb_modo_devolucion, 2)
        tlp_dto_empleado.Controls.Add(ck_vehiculo, 1, 1)

        gb_dto_empleado.Controls.Add(tlp_dto_empleado)

        ' Row 0: the hotel name spans columns 1 to 4, followed by the two disabled id boxes in
        ' columns 5 and 6.
        tlp.Controls.Add(lb_hotel_seleccionado, 0, 0)
        tlp.Controls.Add(tb_hotel_seleccionado, 1, 0)
        tlp.SetColumnSpan(tb_hotel_seleccionado, 4)
        tlp.Controls.Add(tb_id_hotel_seleccionado, 5, 0)
        tlp.Controls.Add(tb_id_hotel_requerido, 6, 0)

        ' Rows 1 and 2 pair each label with its control across columns 0 to 6. The invoice and
        ' régimen controls span the last two columns to match the width of the id boxes above.
        tlp.Controls.Add(lb_num_reserva, 0, 1)
        tlp.Controls.Add(tb_num_reserva, 1, 1)
        tlp.Controls.Add(lb_chekin, 2, 1)
        tlp.Controls.Add(dtp_chekin, 3, 1)
        tlp.Controls.Add(lb_num_factura, 4, 1)
        tlp.Controls.Add(tb_num_factura, 5, 1)
        tlp.SetColumnSpan(tb_num_factura, 2)

        tlp.Controls.Add(lb_tipo_habitacion, 0, 2)
        tlp.Controls.Add(cb_tipo_habitacion, 1, 2)
        tlp.Controls.Add(lb_chekout, 2, 2)
        tlp.Controls.Add(dtp_chekout, 3, 2)
        tlp.Controls.Add(lb_regimen, 4, 2)
        tlp.Controls.Add(cb_regimen, 5, 2)
        tlp.SetColumnSpan(cb_regimen, 2)

        ' The discount group fills columns 0 to 2 across rows 3 to 5. Canal Reserva and the
        ' buttons occupy columns 4 to 6 in those rows, and column 3 stays empty there.
        tlp.Controls.Add(gb_dto_empleado, 0, 3)
        tlp.SetColumnSpan(gb_dto_empleado, 3)
        tlp.SetRowSpan(gb_dto_empleado, 3)

        tlp.Controls.Add(lb_canal_reserva, 4, 3)
        tlp.Controls.Add(cb_canal_reserva, 5, 3)
        tlp.SetColumnSpan(cb_canal_reserva, 2)

        ' Modify sits in column 4 and create spans columns 5 and 6. Both span rows 4 and 5, so
        ' they appear as large image buttons.
        tlp.Controls.Add(bt_modificar_alojamiento, 4, 4)
        tlp.SetRowSpan(bt_modificar_alojamiento, 2)

        tlp.Controls.Add(bt_generar_alojamiento, 5, 4)
        tlp.SetColumnSpan(bt_generar_alojamiento, 2)
        tlp.SetRowSpan(bt_generar_alojamiento, 2)

        'Inserción de tooltip a los controles
        Dim tp_botones_erp As New ToolTip()
        For Each btn As Control In f.ObtenerControles(Of Button)(tlp)
            Dim c_btn As New Button
            c_btn = btn
            tp_botones_erp.SetToolTip(c_btn, c_btn.Tag)
        Next

        Return tlp
    End Function
End Class
