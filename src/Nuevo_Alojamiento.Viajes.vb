Partial Public Class Nuevo_Alojamiento
    Inherits System.Windows.Forms.Form



#Region "Viajes"

    ''' <summary>
    ''' Copies the outbound endpoints into the return leg, swapped: the outbound origin becomes the
    ''' return destination and the outbound destination becomes the return origin. For example,
    ''' typing "Madrid" in tb_origen_ida sets tb_destino_vuelta to "Madrid". The sender must be a
    ''' TextBox, or the assignment below throws InvalidCastException.
    ''' </summary>
    Private Sub textos_vuelta(sender As Object, e As EventArgs)
        'carga en ida lo que hay en el textbox
        'carga en vuelta al reves
        Dim cc As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tb_act As New TextBox
        tb_act = sender

        Dim tb_origen_vuelta As New TextBox
        Dim tb_destino_vuelta As New TextBox

        Dim gb_padre As New GroupBox
        ' The search below is limited to the GroupBox that cc.gb_padre returns for the sender, so
        ' return boxes with the same names in other groups are not touched.
        gb_padre = cc.gb_padre(tb_act)

        ' The return boxes are found by Name, not by reference. If the group holds no box with one
        ' of these names, the variable keeps the detached TextBox created above and the copied
        ' text does not appear on screen.
        For Each c In cc.ObtenerControles(Of TextBox)(gb_padre)
            If c.Name = "tb_origen_vuelta" Then
                tb_origen_vuelta = c
            ElseIf c.Name = "tb_destino_vuelta" Then
                tb_destino_vuelta = c
            End If
        Next

        ' A sender with any other name matches neither branch, and nothing is copied.
        If tb_act.Name = "tb_origen_ida" Then
            tb_destino_vuelta.Text = tb_act.Text
        ElseIf tb_act.Name = "tb_destino_ida" Then
            tb_origen_vuelta.Text = tb_act.Text
        End If

    End Sub


    ''' <summary>
    ''' Fills slot (0,6) with a small entry panel holding one text field for a new means of
    ''' transport, plus clear, save and close buttons. Saving is handled by guardar_medio_transp_.
    ''' </summary>
    Private Sub bt_nuevo_medio_transp_(sender As Object, e As EventArgs)

        'Creo el objeto de ConsltasCaptador 
        Dim cc As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim limpio_gb As Boolean = False
        ' The slot is cleared before the new GroupBox is added to the same cell, so the new panel
        ' does not end up on top of the old one.
        limpio_gb = borrar_gb_posicion(0, 6)

        Dim gb_nuevo_medio_de_tra As New GroupBox
        gb_nuevo_medio_de_tra = crear_gb("gb_nuevo_medio_transporte", "Crear Medio Transporte", 2)


        '/////////////////////////////////////////////////////////
        ' PANEL DE NUEVO MEDIO DE TRANSPORTE/////////////////////////////////////
        Dim tlp_medio_transp As New TableLayoutPanel
        tlp_medio_transp.Location = New Point(1, 1)
        tlp_medio_transp.Name = "tlp_medio_transp"
        tlp_medio_transp.ColumnCount = 20
        tlp_medio_transp.RowCount = 9
        tlp_medio_transp.AutoSize = True
        tlp_medio_transp.AutoSizeMode = AutoSizeMode.GrowAndShrink

        Dim x As Integer
        For x = 0 To tlp_medio_transp.RowCount - 1

            ' Percent row styles share out the remaining height in proportion, so nine rows of 1/9
            ' each get equal heights.
            tlp_medio_transp.RowStyles.Add(New System.Windows.Forms.RowStyle(SizeType.Percent, 1 / tlp_medio_transp.RowCount))
        Next

        For x = 0 To tlp_medio_transp.ColumnCount - 1
            ' Each of the 20 columns gets 1/10. Percent widths are shared in proportion, so the
            ' total of 2 is scaled down and each column ends up with 1/20 of the width.
            tlp_medio_transp.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(SizeType.Percent, 1 / 10))
        Next

        tlp_medio_transp.Dock = DockStyle.Fill

        '############################# botones para cerrar el panel
        Dim bt_cerrar As New Button

        bt_cerrar = cc.nuevo_objeto(5, "bt_cerrar", "", "Cerrar Formulario")

        Dim n_img As String
        n_img = "x_cerrar"
        bt_cerrar.BackgroundImage = My.Resources.ResourceManager.GetObject(n_img)
        bt_cerrar.BackgroundImageLayout = ImageLayout.Zoom
        bt_cerrar.TextImageRelation = TextImageRelation.ImageAboveText
        ' The close button uses bt_cerrar_hoteles_, the same handler the trip list attaches to its
        ' own close button.
        AddHandler bt_cerrar.Click, AddressOf bt_cerrar_hoteles_

        Dim bt_guardar_cambios As New Button
        bt_guardar_cambios = cc.nuevo_objeto(5, "bt_guardar", "", "Guarda Nuevo Medio de Transporte")
        n_img = "checkverde"
        bt_guardar_cambios.BackgroundImage = My.Resources.ResourceManager.GetObject(n_img)
        bt_guardar_cambios.BackgroundImageLayout = ImageLayout.Zoom
        bt_guardar_cambios.TextImageRelation = TextImageRelation.ImageAboveText
        ' guardar_medio_transp_ finds the text field by the name "tb_medio_transporte", so that
        ' Name must stay in step with the one given below.
        AddHandler bt_guardar_cambios.Click, AddressOf guardar_medio_transp_ '////////// manda llamar a insertar

        Dim bt_limpiar_cambios As New Button
        bt_limpiar_cambios = cc.nuevo_objeto(5, "bt_limpiar", "", "Borra los campos de nuevo medio de transporte")
        bt_limpiar_cambios.Padding = New Padding(0)
        n_img = "limpiar"
        bt_limpiar_cambios.BackgroundImage = My.Resources.ResourceManager.GetObject(n_img)
        bt_limpiar_cambios.BackgroundImageLayout = ImageLayout.Zoom
        bt_limpiar_cambios.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_limpiar_cambios.Click, AddressOf limpiar_groupbox_

        '############################### datos del medio de transporte
        Dim lb_medio_transporte As New Label
        lb_medio_transporte = cc.nuevo_objeto(4, "lb_medio_transporte", "Medio Transporte", "1")

        Dim tb_medio_transporte As New TextBox
        tb_medio_transporte = cc.nuevo_objeto(2, "tb_medio_transporte", "", "1")

        ' The three buttons take the last three of the 20 columns in row 0. The label spans
        ' columns 0 to 1 and the text field spans columns 2 to 6 of row 1.
        tlp_medio_transp.Controls.Add(bt_limpiar_cambios, 17, 0)
        tlp_medio_transp.Controls.Add(bt_guardar_cambios, 18, 0)
        tlp_medio_transp.Controls.Add(bt_cerrar, 19, 0)

        tlp_medio_transp.Controls.Add(lb_medio_transporte, 0, 1)
        tlp_medio_transp.SetColumnSpan(lb_medio_transporte, 2)
        tlp_medio_transp.Controls.Add(tb_medio_transporte, 2, 1)
        tlp_medio_transp.SetColumnSpan(tb_medio_transporte, 5)


        gb_nuevo_medio_de_tra.Controls.Add(tlp_medio_transp)

        ' formateamos todas las letras
        For Each c As Control In gb_nuevo_medio_de_tra.Controls
            ' This loop reaches only the direct children of the group, which here is the
            ' TableLayoutPanel. The controls inside it inherit this font through WinForms ambient
            ' font, unless their own Font was set.
            c.Font = New Font("arial", 10, FontStyle.Regular)
        Next

        ' The group goes into column 0, row 6 of the form's main layout, the same cell
        ' borrar_gb_posicion(0,6) just cleared, and spans 4 rows and 6 columns.
        Me.tlp_nuevo_alojamiento.Controls.Add(gb_nuevo_medio_de_tra, 0, 6)
        Me.tlp_nuevo_alojamiento.SetRowSpan(gb_nuevo_medio_de_tra, 4)
        Me.tlp_nuevo_alojamiento.SetColumnSpan(gb_nuevo_medio_de_tra, 6)


        '///////////////////////////////TOOL TIP para los botones
        Dim TT_botones_hotel As New ToolTip

        ' One ToolTip instance serves every button in the group, and the text for each button is
        ' its Tag.
        For Each bt As Button In cc.ObtenerControles(Of Button)(gb_nuevo_medio_de_tra)
            Dim my_bt As New Button
            my_bt = bt

            TT_botones_hotel.SetToolTip(my_bt, my_bt.Tag)

        Next



    End Sub

    ''' <summary>
    ''' Handles the save button of the transport panel. The sender must be a Button, since the
    ''' parent GroupBox is found from it. The method builds a one-row DataTable and passes it to
    ''' cc.insert_tabla with the target table name.
    ''' </summary>
    Private Sub guardar_medio_transp_(sender As Object, e As EventArgs)
        'recibe toda la info para que se puedo subir al alojamiento,


        Dim cc As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim bt_sender As New Button
        bt_sender = sender

        Dim gb_padre As New GroupBox
        gb_padre = cc.gb_padre(bt_sender)


        Dim tb_medio_transporte As New TextBox

        ' Exit For keeps the first box found with this name.
        For Each c As TextBox In cc.ObtenerControles(Of TextBox)(gb_padre)
            If c.Name = "tb_medio_transporte" Then
                tb_medio_transporte = c
                Exit For
            End If
        Next
        Dim medio_transp As String = tb_medio_transporte.Text

        Dim f_update As New DataTable

        ' Empty text inserts nothing. Only Length is checked, so text made only of spaces is still
        ' inserted. For example, "Tren" becomes the row ("Tren", _auth_id, Now).
        If medio_transp.Length > 0 Then
            ' These columns are added without a DataType, so they are String columns. _auth_id and
            ' Now are therefore stored as text, and Now is formatted by the current culture.
            f_update.Columns.Add("cod_medio_transporte")
            f_update.Columns.Add("e_crear")
            f_update.Columns.Add("f_crear")

            f_update.Rows.Add(
                medio_transp,
                _auth_id,
                Now)

            ' After the insert the panel stays open and the text field keeps its value, because
            ' nothing here clears or closes it.
            Dim n_insert As Integer = cc.insert_tabla(f_update, "cptcn_viajes_medios_transporte")

        End If

    End Sub


    ''' <summary>
    ''' Builds the same kind of panel as bt_nuevo_medio_transp_, but for a transport company: one
    ''' text field with clear, save and close buttons in slot (0,6). Saving is handled by
    ''' guardar_agencia_transp_.
    ''' </summary>
    Private Sub bt_nuevo_agencia_transp_(sender As Object, e As EventArgs)

        'Creo el objeto de ConsltasCaptador 
        Dim cc As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim limpio_gb As Boolean = False
        limpio_gb = borrar_gb_posicion(0, 6)

        Dim gb_nuevo_agencia_de_tran As New GroupBox
        gb_nuevo_agencia_de_tran = crear_gb("gb_nuevo_agencia_transporte", "Crear Compañia", 2)


        '/////////////////////////////////////////////////////////
        ' PANEL DE NUEVA AGENCIA DE TRANSPORTE/////////////////////////////////////
        Dim tlp_agencia_transp As New TableLayoutPanel
        tlp_agencia_transp.Location = New Point(1, 1)
        tlp_agencia_transp.Name = "tlp_agencia_transp"
        tlp_agencia_transp.ColumnCount = 20
        tlp_agencia_transp.RowCount = 9
        tlp_agencia_transp.AutoSize = True
        tlp_agencia_transp.AutoSizeMode = AutoSizeMode.GrowAndShrink

        Dim x As Integer
        For x = 0 To tlp_agencia_transp.RowCount - 1

            tlp_agencia_transp.RowStyles.Add(New System.Windows.Forms.RowStyle(SizeType.Percent, 1 / tlp_agencia_transp.RowCount))
        Next

        For x = 0 To tlp_agencia_transp.ColumnCount - 1
            tlp_agencia_transp.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(SizeType.Percent, 1 / 10))
        Next

        tlp_agencia_transp.Dock = DockStyle.Fill

        '############################# botones para cerrar el panel
        Dim bt_cerrar As New Button

        bt_cerrar = cc.nuevo_objeto(5, "bt_cerrar", "", "Cerrar Formulario")

        Dim n_img As String
        n_img = "x_cerrar"
        bt_cerrar.BackgroundImage = My.Resources.ResourceManager.GetObject(n_img)
        bt_cerrar.BackgroundImageLayout = ImageLayout.Zoom
        bt_cerrar.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_cerrar.Click, AddressOf bt_cerrar_hoteles_

        Dim bt_guardar_cambios As New Button
        bt_guardar_cambios = cc.nuevo_objeto(5, "bt_guardar", "", "Guarda Nueva Compañía de Transporte")
        n_img = "checkverde"
        bt_guardar_cambios.BackgroundImage = My.Resources.ResourceManager.GetObject(n_img)
        bt_guardar_cambios.BackgroundImageLayout = ImageLayout.Zoom
        bt_guardar_cambios.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_guardar_cambios.Click, AddressOf guardar_agencia_transp_ '////////// manda llamar a insertar

        Dim bt_limpiar_cambios As New Button
        bt_limpiar_cambios = cc.nuevo_objeto(5, "bt_limpiar", "", "Borra los campos de nueva Compañía de transporte")
        bt_limpiar_cambios.Padding = New Padding(0)
        n_img = "limpiar"
        bt_limpiar_cambios.BackgroundImage = My.Resources.ResourceManager.GetObject(n_img)
        bt_limpiar_cambios.BackgroundImageLayout = ImageLayout.Zoom
        bt_limpiar_cambios.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_limpiar_cambios.Click, AddressOf limpiar_groupbox_

        '############################### datos de la agencia de transporte
        Dim lb_agencia_transporte As New Label
        lb_agencia_transporte = cc.nuevo_objeto(4, "lb_agencia_transporte", "Agencia Transporte", "1")

        Dim tb_nuevo_agencia_transp As New TextBox
        ' The control's Name is "tb_agencia_transporte", not its variable name.
        ' guardar_agencia_transp_ searches for that Name.
        tb_nuevo_agencia_transp = cc.nuevo_objeto(2, "tb_agencia_transporte", "", "1")

        tlp_agencia_transp.Controls.Add(bt_limpiar_cambios, 17, 0)
        tlp_agencia_transp.Controls.Add(bt_guardar_cambios, 18, 0)
        tlp_agencia_transp.Controls.Add(bt_cerrar, 19, 0)

        tlp_agencia_transp.Controls.Add(lb_agencia_transporte, 0, 1)
        tlp_agencia_transp.SetColumnSpan(lb_agencia_transporte, 2)
        tlp_agencia_transp.Controls.Add(tb_nuevo_agencia_transp, 2, 1)
        tlp_agencia_transp.SetColumnSpan(tb_nuevo_agencia_transp, 5)


        gb_nuevo_agencia_de_tran.Controls.Add(tlp_agencia_transp)

        ' formateamos todas las letras
        For Each c As Control In gb_nuevo_agencia_de_tran.Controls
            c.Font = New Font("arial", 10, FontStyle.Regular)
        Next

        ' The group uses the same cell and the same 4 by 6 span as the means-of-transport panel,
        ' so opening either one replaces the other.
        Me.tlp_nuevo_alojamiento.Controls.Add(gb_nuevo_agencia_de_tran, 0, 6)
        Me.tlp_nuevo_alojamiento.SetRowSpan(gb_nuevo_agencia_de_tran, 4)
        Me.tlp_nuevo_alojamiento.SetColumnSpan(gb_nuevo_agencia_de_tran, 6)


        '///////////////////////////////TOOL TIP para los botones
        Dim TT_botones_hotel As New ToolTip

        For Each bt As Button In cc.ObtenerControles(Of Button)(gb_nuevo_agencia_de_tran)
            Dim my_bt As New Button
            my_bt = bt

            TT_botones_hotel.SetToolTip(my_bt, my_bt.Tag)
        Next

    End Sub

    ''' <summary>
    ''' Works like guardar_medio_transp_, but writes the text into column cod_agencia of
    ''' cptcn_viajes_agencias. The sender must be a Button.
    ''' </summary>
    Private Sub guardar_agencia_transp_(sender As Object, e As EventArgs)
        'recibe toda la info para que se puedo subir al alojamiento,


        Dim cc As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim bt_sender As New Button
        bt_sender = sender

        Dim gb_padre As New GroupBox
        gb_padre = cc.gb_padre(bt_sender)


        Dim tb_nuevo_agencia_transp As New TextBox

        ' There is no Exit For here, so if several boxes share the name, the last one returned is
        ' used.
        For Each c As TextBox In cc.ObtenerControles(Of TextBox)(gb_padre)
            If c.Name = "tb_agencia_transporte" Then
                tb_nuevo_agencia_transp = c
            End If
        Next
        Dim nuevo_agencia_transp As String = tb_nuevo_agencia_transp.Text

        Dim f_update As New DataTable

        ' Same rules as the transport insert: empty text is skipped, and all three columns are
        ' String, so _auth_id and Now are stored as text.
        If nuevo_agencia_transp.Length > 0 Then
            f_update.Columns.Add("cod_agencia")
            f_update.Columns.Add("e_crear")
            f_update.Columns.Add("f_crear")

            f_update.Rows.Add(
                nuevo_agencia_transp,
                _auth_id,
                Now)

            Dim n_insert As Integer = cc.insert_tabla(f_update, "cptcn_viajes_agencias")

        End If

    End Sub

    ''' <summary>
    ''' Builds the trip list panel in slot (0,6). It contains a toolbar strip, a search box, small
    ''' icon buttons and a grid filled from cc.GetEmpleados_viajes_empresa, with formatting and
    ''' double-click handling provided by Formatos_dtg.
    ''' </summary>
    Private Sub bt_lista_de_viajes_(sender As Object, e As EventArgs)
        '////////////////// Crea un gb y un tlp si la cuestión es para crear un tlp

        Dim cc As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' fp is the object whose methods are attached below as the grid's DataBindingComplete and
        ' CellDoubleClick handlers.
        Dim fp As New Formatos_dtg(_permisos, _auth_id)


        Dim limpio_gb As Boolean = False
        limpio_gb = borrar_gb_posicion(0, 6)


        '///////////////////////////////////////////////////////////////
        Dim gb_lista_viajes As New GroupBox

        gb_lista_viajes = crear_gb("gb_listado_viajes", "Lista de Viajes", 1)


        '/////////////////////////////////////////////////////////////////////////////////
        'creo el panel del origen del alojamiento

        Dim tlp_viajes As New TableLayoutPanel
        tlp_viajes.Location = New Point(1, 1)
        tlp_viajes.Name = "tlp_viajes"
        tlp_viajes.ColumnCount = 10
        tlp_viajes.RowCount = 10
        tlp_viajes.AutoSize = True
        tlp_viajes.AutoSizeMode = AutoSizeMode.GrowAndShrink

        Dim x As Integer
        For x = 0 To tlp_viajes.RowCount - 1

            tlp_viajes.RowStyles.Add(New System.Windows.Forms.RowStyle(SizeType.Percent, 1 / tlp_viajes.RowCount))
        Next

        ' The column shares are 0.14 five times, 0.17 once and 0.03 four times, which add up to
        ' 0.99. Scaled in proportion, columns 0 to 4 get about 14.1% each, column 5 (the search
        ' box) gets about 17.2%, and columns 6 to 9 (the icon buttons) get about 3% each.
        For x = 0 To tlp_viajes.ColumnCount - 1
            If x > 5 Then
                tlp_viajes.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(SizeType.Percent, 0.03))
            ElseIf x = 5 Then
                tlp_viajes.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(SizeType.Percent, 0.17))
            Else
                tlp_viajes.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(SizeType.Percent, 0.14))
            End If

        Next

        tlp_viajes.Dock = DockStyle.Fill
        '//////////////////////////////////////////////////////////// pintar la tabla de viajes

        Dim dt_viajes As New DataTable
        ' The third argument is an SQL LIMIT fragment passed as text, with a leading space. It
        ' matches the refresh button's tooltip, which mentions the last 500 records.
        dt_viajes = cc.GetEmpleados_viajes_empresa("", "", " LIMIT 500")


        '///////////////////////////////////////

        Dim dg_registros As New DataGridView

        dg_registros = dgv_relacion_reservas(dt_viajes, "dtg_relacion_viajes")
        ' Formatting runs once the data binding finishes. Double-clicking a cell calls
        ' fp.recuperar_viaje.
        AddHandler dg_registros.DataBindingComplete, AddressOf fp.dgv_DataBindingComplete_listado_viajes

        '/////////// evento para abrir el objeto clickado
        AddHandler dg_registros.CellDoubleClick, AddressOf fp.recuperar_viaje


        '/////////////////////////////////////////////////////////////////////////////////////////
        '/////////////////////////////////////////////////////////////////////////////////////////
        '/////////////////////////////////////////////////////////////////////////////////////////


        Dim bt_cerrar_dtd As New Button

        bt_cerrar_dtd = cc.nuevo_objeto(5, "bt_cerrar", "", "Cerrar listado")
        Dim n_img As String
        n_img = "x_cerrar"
        bt_cerrar_dtd.BackgroundImage = My.Resources.ResourceManager.GetObject(n_img)
        bt_cerrar_dtd.BackgroundImageLayout = ImageLayout.Zoom
        bt_cerrar_dtd.TextImageRelation = TextImageRelation.ImageAboveText

        AddHandler bt_cerrar_dtd.Click, AddressOf bt_cerrar_hoteles_


        Dim tb_buscar As New TextBox
        tb_buscar = cc.nuevo_objeto(2, "tb_buscar", "", "Introduce el texto a buscar en cualquier campo texto de la tabla")
        tb_buscar.Padding = New Padding(0)
        ' Multiline lets the box take the height the layout gives it, instead of a fixed
        ' single-line height set by the font.
        tb_buscar.Multiline = True
        ' The grid is filtered again on every change to the text, one keystroke at a time.
        AddHandler tb_buscar.TextChanged, AddressOf tb_buscar_reservas_por_texto


        Dim bt_limpiar_buscador As New Button
        bt_limpiar_buscador = cc.nuevo_objeto(5, "bt_limpiar_buscador", "", "Borra el cuadro de texto de buscar cursos")
        bt_limpiar_buscador.Padding = New Padding(0)
        n_img = "limpiar"
        bt_limpiar_buscador.BackgroundImage = My.Resources.ResourceManager.GetObject(n_img)
        bt_limpiar_buscador.BackgroundImageLayout = ImageLayout.Zoom
        bt_limpiar_buscador.TextImageRelation = TextImageRelation.ImageAboveText

        AddHandler bt_limpiar_buscador.Click, AddressOf limpiar_datos_buscador


        Dim bt_actualizar_datos As New Button
        bt_actualizar_datos = cc.nuevo_objeto(5, "bt_actualizar_datos", "", "Actualiza el listado de reservas, solo las 500 últimas")
        bt_actualizar_datos.Padding = New Padding(0)
        n_img = "actualizar1"
        bt_actualizar_datos.BackgroundImage = My.Resources.ResourceManager.GetObject(n_img)
        bt_actualizar_datos.BackgroundImageLayout = ImageLayout.Zoom
        bt_actualizar_datos.TextImageRelation = TextImageRelation.ImageAboveText

        AddHandler bt_actualizar_datos.Click, AddressOf restaurar_listado_viajes_limit_500

        Dim bt_eliminar_reserva As New Button
        bt_eliminar_reserva = cc.nuevo_objeto(5, "bt_eliminar_reserva", "", 4)
        bt_eliminar_reserva.Padding = New Padding(0)
        n_img = "menos1"
        bt_eliminar_reserva.BackgroundImage = My.Resources.ResourceManager.GetObject(n_img)
        bt_eliminar_reserva.BackgroundImageLayout = ImageLayout.Zoom
        bt_eliminar_reserva.TextImageRelation = TextImageRelation.ImageAboveText

        '//////////////////////////////////////////////////////////////////////////////////////////////////////////////

        Dim tlp_Botones_lista_reservas As New TableLayoutPanel
        tlp_Botones_lista_reservas.Name = "tlp_Botones_lista_reservas"
        tlp_Botones_lista_reservas.ColumnCount = 12
        tlp_Botones_lista_reservas.RowCount = 1
        tlp_Botones_lista_reservas.AutoSize = True
        tlp_Botones_lista_reservas.AutoSizeMode = AutoSizeMode.GrowAndShrink

        ' The strip has 12 equal columns of 1/12 each. Controls are placed only in columns 0 to 7,
        ' so columns 8 to 11 stay empty.
        For fc = 0 To tlp_Botones_lista_reservas.ColumnCount - 1
            tlp_Botones_lista_reservas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(SizeType.Percent, 1 / tlp_Botones_lista_reservas.ColumnCount))
        Next
        For fr = 0 To tlp_Botones_lista_reservas.RowCount - 1
            tlp_Botones_lista_reservas.RowStyles.Add(New System.Windows.Forms.RowStyle(SizeType.Percent, 1 / tlp_Botones_lista_reservas.RowCount))
        Next
        tlp_Botones_lista_reservas.Dock = DockStyle.Fill

        ' bt_Modificar CheckIn CheckOut 
        Dim bt_Modificar_alojamiento As New Button
        bt_Modificar_alojamiento = cc.nuevo_objeto(5, "bt_Modificar", "Mod Check In, Check out", 2)
        tlp_Botones_lista_reservas.Controls.Add(bt_Modificar_alojamiento, 0, 0)


        ' bt_Anular cancelacion del cliente dentro del alojamiento
        Dim bt_Anular_alojamiento As New Button
        bt_Anular_alojamiento = cc.nuevo_objeto(5, "bt_Anular_alojamiento", "Anular", 1)
        tlp_Botones_lista_reservas.Controls.Add(bt_Anular_alojamiento, 1, 0)

        ' bt_Sms cancelacion del cliente dentro del los sms enviados
        Dim cl_bt_sms_anulado As New Button
        cl_bt_sms_anulado = cc.nuevo_objeto(5, "bt_sms_anulado", "SMS Anulado", 6)
        tlp_Botones_lista_reservas.Controls.Add(cl_bt_sms_anulado, 2, 0)


        ' Restaurar el Listado a limit_500 menos las viajes de Anulada y Sms Anulados
        Dim bt_listado_viajes_sin_limit As New Button
        bt_listado_viajes_sin_limit = cc.nuevo_objeto(5, "bt_listado_completo", "Restaurar Listado", "Actualiza el listado de reservas, el listado completo")
        tlp_Botones_lista_reservas.Controls.Add(bt_listado_viajes_sin_limit, 4, 0)

        ' Convertie el listado en Autofiltro
        Dim bt_convertir_en_autofiltro As New Button
        bt_convertir_en_autofiltro = cc.nuevo_objeto(5, "bt_viajes_con_filtro_1", "Autofiltros", "Inserta los filtros automaticos en el listado")
        AddHandler bt_convertir_en_autofiltro.Click, AddressOf convertir_en_autofiltro
        tlp_Botones_lista_reservas.Controls.Add(bt_convertir_en_autofiltro, 5, 0)

        Dim dtp_filtro_mensua As New DateTimePicker
        dtp_filtro_mensua = cc.nuevo_objeto(3, "dtp_filtro_mensual", "", 5)
        tlp_Botones_lista_reservas.Controls.Add(dtp_filtro_mensua, 3, 0)


        '///////////////////////////////////////////////////////////////////////
        Dim cb_camiar_delegacion As New ComboBox
        cb_camiar_delegacion = cc.nuevo_objeto(1, "cb_camiar_delegacion", "", 7)
        Dim dt_delegaciones As New DataTable
        ' Loads the delegations for the combo box: distinct ids with their names in upper case,
        ' limited to the listed id_empresa values and excluding rows whose cod_tipo is
        ' 'Eliminada'. cargar_combobox shows "nombre" and uses "codigo" as the value.
        dt_delegaciones = cc.consulta_datatable("SELECT DISTINCT id_delegacion as codigo, ucase(delegacion) as nombre " &
                                                "FROM " &
                                                   "delegaciones " &
                                                "WHERE id_empresa IN(1,3) AND cod_tipo NOT IN('Eliminada');")
        cc.cargar_combobox(cb_camiar_delegacion, dt_delegaciones, "nombre", "codigo")
        tlp_Botones_lista_reservas.Controls.Add(cb_camiar_delegacion, 6, 0)

        Dim bt_cambiar_delegacion As New Button
        bt_cambiar_delegacion = cc.nuevo_objeto(5, "bt_cambiar_delegacion", "Cambiar Dlg", 5)
        tlp_Botones_lista_reservas.Controls.Add(bt_cambiar_delegacion, 7, 0)


        ' Row 0 holds the toolbar strip across columns 0 to 4, the search box in column 5 and the
        ' icon buttons in columns 6 to 9. The grid takes rows 1 to 9 across all 10 columns.
        tlp_viajes.Controls.Add(tlp_Botones_lista_reservas, 0, 0)
        tlp_viajes.SetColumnSpan(tlp_Botones_lista_reservas, 5)

        tlp_viajes.Controls.Add(tb_buscar, 5, 0)
        tlp_viajes.Controls.Add(bt_limpiar_buscador, 6, 0)
        tlp_viajes.Controls.Add(bt_eliminar_reserva, 7, 0)
        tlp_viajes.Controls.Add(bt_actualizar_datos, 8, 0)
        tlp_viajes.Controls.Add(bt_cerrar_dtd, 9, 0)


        tlp_viajes.Controls.Add(dg_registros, 0, 1)
        tlp_viajes.SetColumnSpan(dg_registros, 10)
        tlp_viajes.SetRowSpan(dg_registros, 9)

        gb_lista_viajes.Controls.Add(tlp_viajes)

        '///////////// asignamos el tamaño de toda las letras del Gb
        ' formateamos todas las letras
        For Each c As Control In gb_lista_viajes.Controls
            ' The list uses size 8, smaller than the size 10 of the entry panels. As in those
            ' panels, it is set on the direct child and inherited by the controls inside.
            c.Font = New Font("arial", 8, FontStyle.Regular)
        Next

        '///////////////////////////////////////////////////
        Me.tlp_nuevo_alojamiento.Controls.Add(gb_lista_viajes, 0, 6)
        ' The list takes a larger area than the entry panels: 6 rows by 10 columns, starting at
        ' the same cell.
        Me.tlp_nuevo_alojamiento.SetRowSpan(gb_lista_viajes, 6)
        Me.tlp_nuevo_alojamiento.SetColumnSpan(gb_lista_viajes, 10)

        '///////////////////////////////TOOL TIP para los botones del listado
        Dim TT_botones_hotel As New ToolTip

        ' One ToolTip serves the buttons and text boxes of the list, and each control's Tag is its
        ' text.
        For Each bt As Button In cc.ObtenerControles(Of Button)(gb_lista_viajes)
            Dim my_bt As New Button
            my_bt = bt
            TT_botones_hotel.SetToolTip(my_bt, my_bt.Tag)
        Next

        '///////////////////////////////TOOL TIP para los textBoxs del listado
        For Each bt As TextBox In cc.ObtenerControles(Of TextBox)(gb_lista_viajes)
            Dim my_bt As New TextBox
            my_bt = bt
            TT_botones_hotel.SetToolTip(my_bt, my_bt.Tag)
        Next

    End Sub

    ''' <summary>
    ''' A left click switches the picker back to a short date display. A right click sets a Custom
    ''' format of a single space, so the picker shows blank. Only the display changes: Value keeps
    ''' its date, so code that reads Value still gets a date after a right click. Other mouse
    ''' buttons leave the format unchanged.
    ''' </summary>
    Private Sub dtp_MouseDown(sender As Object, e As MouseEventArgs)
        Dim dtp_sender As DateTimePicker = sender
        Select Case e.Button
            Case MouseButtons.Left
                dtp_sender.Format = DateTimePickerFormat.Short

            Case MouseButtons.Right
                dtp_sender.Format = DateTimePickerFormat.Custom
                dtp_sender.CustomFormat = " "
        End Select

    End Sub




#End Region

End Class
