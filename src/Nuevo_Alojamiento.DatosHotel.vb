' Builds the hotel-details panel of the accommodation form, fills it with one hotel's stored data,
' and wires its buttons and fields to handlers defined elsewhere in the class. The handler reads a
' hotel id from the TextBox beside the clicked button and, if it is numeric, clears the form's
' grid cell at column 0, row 6. It then builds a 20-column grid of labels, inputs, an observations
' box and a room-type block, and docks that into the cell. The hotel row and its room types are
' then loaded through the ConsultasCaptador helper. Last, the province's towns are stored in
' municipio and the town TextChanged handler is attached.
Partial Class Nuevo_Alojamiento
    Inherits System.Windows.Forms.Form

    Private Sub bt_datos_hotel_(sender As Object, e As EventArgs)
        ' The helper is created with the form's current subject, auth and client ids and does
        ' every query, control creation and control lookup below.
        Dim f As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        'Elimina los click anteriores a la opcion cliente
        Dim bt As New Button
        ' sender is converted to a Button at run time; a sender of any other control type raises
        ' an invalid cast here.
        bt = sender

        Dim resultado_borrado As Boolean = False
        ' Column 0, row 6 is the same cell of tlp_nuevo_alojamiento that the new group box is
        ' added to further down.
        resultado_borrado = borrar_gb_posicion(0, 6)

        Dim tb_cliente As New TextBox
        ' Only the last TextBox found in the button's parent is kept; if there is none, tb_cliente
        ' stays the fresh empty TextBox and its empty Text goes to id_dato.
        For Each tbc As TextBox In f.ObtenerControles(Of TextBox)(bt.Parent)
            tb_cliente = tbc
        Next
        Dim id_hotel = f.id_dato(tb_cliente.Text)
        ' Leaving here, before any control is built or the grid is cleared further, means an empty
        ' or non-numeric id changes nothing else. It also ensures id_hotel is numeric when it is
        ' concatenated into the SQL below.
        If id_hotel = "" OrElse Not IsNumeric(id_hotel) Then
            Exit Sub
        End If

        Dim gb_datos_ As New GroupBox
        gb_datos_ = crear_gb("gb_datos_hotel", "Datos Hotel", "2")

        Dim tlp_datos_hotel As New TableLayoutPanel
        tlp_datos_hotel.Location = New Point(1, 1)
        tlp_datos_hotel.Name = "tlp_hoteles"
        tlp_datos_hotel.ColumnCount = 20
        tlp_datos_hotel.RowCount = 9
        tlp_datos_hotel.AutoSize = True
        tlp_datos_hotel.AutoSizeMode = AutoSizeMode.GrowAndShrink
        For i As Integer = 0 To tlp_datos_hotel.RowCount - 1
            ' Percent styles share the space in proportion to one another, so nine equal values of
            ' 1/9 give nine rows of equal height.
            tlp_datos_hotel.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp_datos_hotel.RowCount))
        Next
        For i As Integer = 0 To tlp_datos_hotel.ColumnCount - 1
            ' All 20 columns get the same 0.1 weight, so each is 1/20 of the width; the spans
            ' further down are counted in these units.
            tlp_datos_hotel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / 10))
        Next
        tlp_datos_hotel.Dock = DockStyle.Fill

        Dim bt_cerrar As New Button
        bt_cerrar = f.nuevo_objeto(5, "bt_cerrar", "", "Cerrar listado")
        Dim carpeta As String = "x_cerrar"
        ' GetObject returns Object, and it is converted to an Image on assignment; the same
        ' pattern is repeated for each icon button.
        bt_cerrar.BackgroundImage = My.Resources.ResourceManager.GetObject(carpeta)
        bt_cerrar.BackgroundImageLayout = ImageLayout.Zoom
        bt_cerrar.TextImageRelation = 1
        ' Only the wiring is done here; closing, saving and clearing are done by the named
        ' handlers.
        AddHandler bt_cerrar.Click, AddressOf bt_cerrar_hoteles_

        Dim bt_actualizar As New Button
        bt_actualizar = f.nuevo_objeto(5, "bt_actualizar", "", "Modifica los datos del hotel")
        carpeta = "actualizar1"
        bt_actualizar.BackgroundImage = My.Resources.ResourceManager.GetObject(carpeta)
        bt_actualizar.BackgroundImageLayout = ImageLayout.Zoom
        bt_actualizar.TextImageRelation = 1
        AddHandler bt_actualizar.Click, AddressOf Guardar_nuevo_hotel_

        Dim bt_limpiar As New Button
        bt_limpiar = f.nuevo_objeto(5, "bt_limpiar", "", "Borra los campos de nuevo hotel")
        bt_limpiar.Padding = New Padding(0)
        carpeta = "limpiar"
        bt_limpiar.BackgroundImage = My.Resources.ResourceManager.GetObject(carpeta)
        bt_limpiar.BackgroundImageLayout = ImageLayout.Zoom
        bt_limpiar.TextImageRelation = 1
        AddHandler bt_limpiar.Click, AddressOf limpiar_groupbox_

        Dim lb_hotel As New Label
        lb_hotel = f.nuevo_objeto(4, "lb_hotel", "Hotel", "1")

        Dim lb_direccion As New Label
        lb_direccion = f.nuevo_objeto(4, "lb_direccion", "Dirección", "2")

        Dim lb_provincia As New Label
        lb_provincia = f.nuevo_objeto(4, "lb_provincia", "Provincia", "3")

        Dim lb_poblacion As New Label
        lb_poblacion = f.nuevo_objeto(4, "lb_poblacion", "Población", "4")

        Dim lb_cod_postal As New Label
        lb_cod_postal = f.nuevo_objeto(4, "lb_codigo_postal", "C. Postal", "5")

        Dim lb_com_autonoma As New Label
        lb_com_autonoma = f.nuevo_objeto(4, "lb_com_autonoma", "Com. Autónoma", "6")

        Dim lb_pais As New Label
        lb_pais = f.nuevo_objeto(4, "lb_pais", "Pais", "7")

        Dim lb_destino As New Label
        lb_destino = f.nuevo_objeto(4, "lb_destino", "Destino", "8")

        Dim lb_telefono As New Label
        lb_telefono = f.nuevo_objeto(4, "lb_telefono", "Teléfono", "9")

        Dim lb_email As New Label
        lb_email = f.nuevo_objeto(4, "lb_email", "E-mail", "10")

        Dim lb_contacto As New Label
        lb_contacto = f.nuevo_objeto(4, "lb_contacto", "Contacto", "11")

        Dim lb_coordenadas As New Label
        lb_coordenadas = f.nuevo_objeto(4, "lb_coordenadas", "Coordenadas", "12")

        Dim tb_hotel As New TextBox
        tb_hotel = f.nuevo_objeto(2, "tb_hotel", "", "1")

        Dim tb_id_hotel As New TextBox
        tb_id_hotel = f.nuevo_objeto(2, "tb_id_hotel", "", "2")

        Dim tb_direccion As New TextBox
        tb_direccion = f.nuevo_objeto(2, "tb_direccion", "", "3")

        Dim cb_provincia As New ComboBox
        cb_provincia = f.nuevo_objeto(1, "cb_provincia", "", "4")
        Dim dt As New DataTable
        dt = f.consulta_datatable("SELECT cod_prov as codigo, provincia as nombre FROM provincias2;")
        ' The combo gets nombre as the text to show and codigo as the value. The poblaciones query
        ' at the end filters cod_prov by this combo's SelectedValue.
        cb_provincia = f.cargar_combobox(cb_provincia, dt, "nombre", "codigo")
        ' Attached before any data is loaded, so assigning the province text later does not raise
        ' LostFocus.
        AddHandler cb_provincia.LostFocus, AddressOf cbh_provincia_LostFocus

        Dim tb_poblacion As New TextBox
        tb_poblacion = f.nuevo_objeto(2, "tb_poblacion", "", "5")

        Dim tb_cod_postal As New TextBox
        tb_cod_postal = f.nuevo_objeto(2, "tb_codigo_postal", "", "6")

        Dim tb_com_autonoma As New TextBox
        tb_com_autonoma = f.nuevo_objeto(2, "tb_com_autonoma", "", "7")

        Dim tb_pais As New TextBox
        tb_pais = f.nuevo_objeto(2, "tb_pais", "", "8")

        Dim tb_destino As New TextBox
        tb_destino = f.nuevo_objeto(2, "tb_destino", "", "9")

        Dim tb_telefono As New TextBox
        tb_telefono = f.nuevo_objeto(2, "tb_telefono", "", "10")

        Dim tb_email As New TextBox
        tb_email = f.nuevo_objeto(2, "tb_email", "", "11")

        Dim tb_contacto As New TextBox
        tb_contacto = f.nuevo_objeto(2, "tb_contacto", "", "12")

        Dim tb_coordenadas As New TextBox
        tb_coordenadas = f.nuevo_objeto(2, "tb_coordenadas", "", "13")

        Dim gb_observaciones As New GroupBox
        gb_observaciones = crear_gb("gb_observaciones", "Observaciones", "14")

        Dim tb_observaciones As New TextBox
        tb_observaciones = f.nuevo_objeto(2, "tb_observaciones", "", "15")
        tb_observaciones.Multiline = True
        ' The observations TextBox sits inside its own group box, not directly in the grid, and
        ' that group box spans a 13 by 3 block.
        gb_observaciones.Controls.Add(tb_observaciones)

        Dim gb_tipos_habitacion As New GroupBox
        gb_tipos_habitacion = crear_gb("gb_tipos_habitacion", "Tipos Habitación", "16")

        Dim tlp_habitaciones As New TableLayoutPanel
        tlp_habitaciones.Location = New Point(1, 1)
        tlp_habitaciones.Name = "tlp_tipos_habitacion"
        tlp_habitaciones.ColumnCount = 7
        tlp_habitaciones.RowCount = 2
        tlp_habitaciones.AutoSize = True
        tlp_habitaciones.AutoSizeMode = AutoSizeMode.GrowAndShrink
        For i As Integer = 0 To tlp_habitaciones.RowCount - 1
            tlp_habitaciones.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp_habitaciones.RowCount))
        Next
        For i As Integer = 0 To tlp_habitaciones.ColumnCount - 1
            If i = 0 Or i = 3 Then
                ' Weights are 0.26 for columns 0 and 3 (checkboxes), 0.16 for 1 and 4 (prices),
                ' 0.04 for 2 and 5, and 0.07 for 6. They sum to 0.99, so column 0, for example,
                ' gets about 0.26 / 0.99, roughly 26% of the width.
                tlp_habitaciones.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, (1 / 10) + 0.16))
            ElseIf i = 1 Or i = 4 Then
                tlp_habitaciones.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, (1 / 10) + 0.06))
            ElseIf i = 2 Or i = 5 Then
                tlp_habitaciones.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, (1 / 10) - 0.06))
            ElseIf i = 6 Then
                tlp_habitaciones.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, (1 / 10) - 0.03))
            End If
        Next
        tlp_habitaciones.Dock = DockStyle.Fill

        Dim ck_dui As New CheckBox
        ck_dui = f.nuevo_objeto(6, "ck_dui", "DUI", "17")

        Dim ck_doble As New CheckBox
        ck_doble = f.nuevo_objeto(6, "ck_doble", "DOBLE", "18")

        Dim ck_triple As New CheckBox
        ck_triple = f.nuevo_objeto(6, "ck_triple", "TRIPLE", "19")

        Dim ck_apartamento As New CheckBox
        ck_apartamento = f.nuevo_objeto(6, "ck_apartamento", "Apartamento", "20")

        Dim tb_dui As New TextBox
        tb_dui = f.nuevo_objeto(2, "tb_dui", "", "17")

        Dim tb_doble As New TextBox
        tb_doble = f.nuevo_objeto(2, "tb_doble", "", "18")

        Dim tb_triple As New TextBox
        tb_triple = f.nuevo_objeto(2, "tb_triple", "", "19")

        Dim tb_apartamento As New TextBox
        tb_apartamento = f.nuevo_objeto(2, "tb_apartamento", "", "20")

        Dim bt_guardar_tipos_habitaciones As New Button
        bt_guardar_tipos_habitaciones = f.nuevo_objeto(5, "bt_guardar_tipos_habitaciones", "", "Guarda tipo de habitaciones de hotel")
        carpeta = "checkverde"
        bt_guardar_tipos_habitaciones.BackgroundImage = My.Resources.ResourceManager.GetObject(carpeta)
        bt_guardar_tipos_habitaciones.BackgroundImageLayout = ImageLayout.Zoom
        bt_guardar_tipos_habitaciones.TextImageRelation = 1
        AddHandler bt_guardar_tipos_habitaciones.Click, AddressOf guardar_tipo_habitacion_Click

        ' Nothing is placed in columns 2 and 5, so those narrow columns only separate the two
        ' checkbox and price pairs.
        tlp_habitaciones.Controls.Add(ck_dui, 0, 0)
        tlp_habitaciones.Controls.Add(ck_doble, 0, 1)
        tlp_habitaciones.Controls.Add(ck_triple, 3, 0)
        tlp_habitaciones.Controls.Add(ck_apartamento, 3, 1)
        tlp_habitaciones.Controls.Add(tb_dui, 1, 0)
        tlp_habitaciones.Controls.Add(tb_doble, 1, 1)
        tlp_habitaciones.Controls.Add(tb_triple, 4, 0)
        tlp_habitaciones.Controls.Add(tb_apartamento, 4, 1)
        tlp_habitaciones.Controls.Add(bt_guardar_tipos_habitaciones, 6, 0)
        gb_tipos_habitacion.Controls.Add(tlp_habitaciones)

        ' The three action buttons take the last three of the 20 columns in row 0; the rest of row
        ' 0 stays empty.
        tlp_datos_hotel.Controls.Add(bt_limpiar, 17, 0)
        tlp_datos_hotel.Controls.Add(bt_actualizar, 18, 0)
        tlp_datos_hotel.Controls.Add(bt_cerrar, 19, 0)

        ' The left block has labels in columns 0 and 1 for rows 1 to 8, so every left-hand input
        ' starts at column 2.
        tlp_datos_hotel.Controls.Add(lb_hotel, 0, 1)
        tlp_datos_hotel.SetColumnSpan(lb_hotel, 2)
        tlp_datos_hotel.Controls.Add(lb_direccion, 0, 2)
        tlp_datos_hotel.SetColumnSpan(lb_direccion, 2)
        tlp_datos_hotel.Controls.Add(lb_provincia, 0, 3)
        tlp_datos_hotel.SetColumnSpan(lb_provincia, 2)
        tlp_datos_hotel.Controls.Add(lb_poblacion, 0, 4)
        tlp_datos_hotel.SetColumnSpan(lb_poblacion, 2)
        tlp_datos_hotel.Controls.Add(lb_cod_postal, 0, 5)
        tlp_datos_hotel.SetColumnSpan(lb_cod_postal, 2)
        tlp_datos_hotel.Controls.Add(lb_com_autonoma, 0, 6)
        tlp_datos_hotel.SetColumnSpan(lb_com_autonoma, 2)
        tlp_datos_hotel.Controls.Add(lb_pais, 0, 7)
        tlp_datos_hotel.SetColumnSpan(lb_pais, 2)
        tlp_datos_hotel.Controls.Add(lb_destino, 0, 8)
        tlp_datos_hotel.SetColumnSpan(lb_destino, 2)

        ' The right block has two label pairs: telefono and email labels in columns 9 and 10, and
        ' contacto and coordenadas labels in columns 14 and 15.
        tlp_datos_hotel.Controls.Add(lb_telefono, 9, 1)
        tlp_datos_hotel.SetColumnSpan(lb_telefono, 2)
        tlp_datos_hotel.Controls.Add(lb_email, 9, 2)
        tlp_datos_hotel.SetColumnSpan(lb_email, 2)
        tlp_datos_hotel.Controls.Add(lb_contacto, 14, 1)
        tlp_datos_hotel.SetColumnSpan(lb_contacto, 2)
        tlp_datos_hotel.Controls.Add(lb_coordenadas, 14, 2)
        tlp_datos_hotel.SetColumnSpan(lb_coordenadas, 2)

        ' tb_hotel covers columns 2 to 6 and tb_id_hotel covers 7 and 8, so the pair ends at the
        ' same column as tb_direccion, which spans 2 to 8.
        tlp_datos_hotel.Controls.Add(tb_hotel, 2, 1)
        tlp_datos_hotel.SetColumnSpan(tb_hotel, 5)
        tlp_datos_hotel.Controls.Add(tb_id_hotel, 7, 1)
        tlp_datos_hotel.SetColumnSpan(tb_id_hotel, 2)
        tlp_datos_hotel.Controls.Add(tb_direccion, 2, 2)
        tlp_datos_hotel.SetColumnSpan(tb_direccion, 7)
        tlp_datos_hotel.Controls.Add(cb_provincia, 2, 3)
        tlp_datos_hotel.SetColumnSpan(cb_provincia, 4)
        tlp_datos_hotel.Controls.Add(tb_poblacion, 2, 4)
        tlp_datos_hotel.SetColumnSpan(tb_poblacion, 4)
        tlp_datos_hotel.Controls.Add(tb_cod_postal, 2, 5)
        tlp_datos_hotel.SetColumnSpan(tb_cod_postal, 3)
        tlp_datos_hotel.Controls.Add(tb_com_autonoma, 2, 6)
        tlp_datos_hotel.SetColumnSpan(tb_com_autonoma, 3)
        tlp_datos_hotel.Controls.Add(tb_pais, 2, 7)
        tlp_datos_hotel.SetColumnSpan(tb_pais, 3)
        tlp_datos_hotel.Controls.Add(tb_destino, 2, 8)
        tlp_datos_hotel.SetColumnSpan(tb_destino, 5)

        ' Telephone and e-mail inputs cover columns 11 to 13, and contact and coordinates inputs
        ' cover 16 to 19, up to the grid's right edge.
        tlp_datos_hotel.Controls.Add(tb_telefono, 11, 1)
        tlp_datos_hotel.SetColumnSpan(tb_telefono, 3)
        tlp_datos_hotel.Controls.Add(tb_email, 11, 2)
        tlp_datos_hotel.SetColumnSpan(tb_email, 3)
        tlp_datos_hotel.Controls.Add(tb_contacto, 16, 1)
        tlp_datos_hotel.SetColumnSpan(tb_contacto, 4)
        tlp_datos_hotel.Controls.Add(tb_coordenadas, 16, 2)
        tlp_datos_hotel.SetColumnSpan(tb_coordenadas, 4)

        ' Observations fill rows 3 to 5 and columns 7 to 19, to the right of the province to
        ' country fields. The room types below fill rows 6 to 8 and columns 7 to 15.
        tlp_datos_hotel.Controls.Add(gb_observaciones, 7, 3)
        tlp_datos_hotel.SetColumnSpan(gb_observaciones, 13)
        tlp_datos_hotel.SetRowSpan(gb_observaciones, 3)

        tlp_datos_hotel.Controls.Add(gb_tipos_habitacion, 7, 6)
        tlp_datos_hotel.SetColumnSpan(gb_tipos_habitacion, 9)
        tlp_datos_hotel.SetRowSpan(gb_tipos_habitacion, 3)

        gb_datos_.Controls.Add(tlp_datos_hotel)

        ' gb_datos_ directly holds only the grid, so one Font is set there. Child controls that do
        ' not set their own Font take it from their parent.
        For Each control As Control In gb_datos_.Controls
            control.Font = New Font("arial", 10, FontStyle.Regular)
        Next

        ' The panel covers 6 columns and 4 rows of the form's main grid, starting at the cell
        ' cleared earlier.
        tlp_nuevo_alojamiento.Controls.Add(gb_datos_, 0, 6)
        tlp_nuevo_alojamiento.SetRowSpan(gb_datos_, 4)
        tlp_nuevo_alojamiento.SetColumnSpan(gb_datos_, 6)

        Dim tlp_tt As New ToolTip
        Dim bt_tt As Button
        For Each control As Control In f.ObtenerControles(Of Button)(gb_datos_)
            bt_tt = New Button
            bt_tt = control
            ' Each button's Tag, read as a String, becomes its tooltip; a button with no Tag gets
            ' no tooltip text.
            tlp_tt.SetToolTip(bt_tt, CType(bt_tt.Tag, String))
        Next

        ' Mostrar los datos 
        Dim sql As String
        Dim dt_hoteles As New DataTable
        ' Rows with f_eliminar set are excluded, so a hotel id that exists only in deleted form
        ' leaves every field empty.
        sql = "Select h.id_hotel, h.cod_hotel, h.direccion, h.poblacion, h.codigo_postal, h.provincia, h.comunidad_autonoma," & vbCrLf &
                "h.pais, h.destino, h.e_mail, h.telefono, h.contacto, h.observaciones, h.coordenadas, h.id_cliente " &
                "FROM cptcn_hoteles As h WHERE h.f_eliminar Is NULL And h.id_hotel = " & id_hotel & " ORDER BY h.cod_hotel ASC"

        dt_hoteles = f.consulta_datatable(sql)
        ' If more than one row came back, the later row's values overwrite the earlier ones.
        For Each row In dt_hoteles.Rows
            ' NULL columns are shown as an empty field, which the save leaves out.
            tb_hotel.Text = If(IsDBNull(row.Item("cod_hotel")), "", row.Item("cod_hotel"))
            tb_id_hotel.Text = If(IsDBNull(row.Item("id_hotel")), "", row.Item("id_hotel"))
            tb_direccion.Text = If(IsDBNull(row.Item("direccion")), "", row.Item("direccion"))
            tb_poblacion.Text = If(IsDBNull(row.Item("poblacion")), "", row.Item("poblacion"))
            tb_cod_postal.Text = If(IsDBNull(row.Item("codigo_postal")), "", row.Item("codigo_postal"))
            tb_com_autonoma.Text = If(IsDBNull(row.Item("comunidad_autonoma")), "", row.Item("comunidad_autonoma"))
            ' Setting Text on the combo also selects the item with that text if one exists, which
            ' decides the SelectedValue used for the town query.
            cb_provincia.Text = If(IsDBNull(row.Item("provincia")), "", row.Item("provincia"))
            tb_pais.Text = If(IsDBNull(row.Item("pais")), "", row.Item("pais"))
            tb_destino.Text = If(IsDBNull(row.Item("destino")), "", row.Item("destino"))
            tb_telefono.Text = If(IsDBNull(row.Item("telefono")), "", row.Item("telefono"))
            tb_email.Text = If(IsDBNull(row.Item("e_mail")), "", row.Item("e_mail"))
            tb_contacto.Text = If(IsDBNull(row.Item("contacto")), "", row.Item("contacto"))
            tb_coordenadas.Text = If(IsDBNull(row.Item("coordenadas")), "", row.Item("coordenadas"))
            tb_observaciones.Text = If(IsDBNull(row.Item("observaciones")), "", row.Item("observaciones"))
        Next
        For Each tipo_habitacion As CheckBox In f.ObtenerControles(Of CheckBox)(gb_tipos_habitacion)
            ' Every checkbox and price box in the room-type block starts unchecked and empty
            ' before the stored room types are applied.
            tipo_habitacion.Checked = False
        Next
        For Each tb_habitacion As TextBox In f.ObtenerControles(Of TextBox)(gb_tipos_habitacion)
            tb_habitacion.ResetText()
        Next
        sql = "Select t.id_hotel, th.cod_tipo_habitacion_pax As cod_tipo_habitacion, tp.precio " & vbCrLf &
                "From cptcn_tipos_habitacion AS t LEFT JOIN cptcn_tipos_habitacion_pax as th ON th.id_tipo_habitacion_pax=t.id_tipo_habitacion_pax " & vbCrLf &
                "LEFT JOIN cptcn_tipos_habitacion_precio as tp ON tp.id_tipo_habitacion=t.id_tipo_habitacion " &
                "WHERE t.f_eliminar IS NULL AND tp.f_eliminar IS NULL AND t.id_hotel = " & id_hotel & ""

        Dim dt_tipo_habitaciones As DataTable
        dt_tipo_habitaciones = f.consulta_datatable(sql)
        For Each row In dt_tipo_habitaciones.Rows
            For Each ck_tipo As CheckBox In f.ObtenerControles(Of CheckBox)(gb_tipos_habitacion)
                Dim tkh As CheckBox
                tkh = ck_tipo
                ' A control is matched when its name contains the lower-cased room code. For
                ' example, DOBLE becomes doble and matches both ck_doble and tb_doble.
                If tkh.Name.Contains(LCase(row.Item("cod_tipo_habitacion"))) Then
                    tkh.Checked = True
                End If
            Next
            For Each tb_precio As Control In f.ObtenerControles(Of TextBox)(gb_tipos_habitacion)
                Dim tbp As TextBox
                tbp = tb_precio
                If tbp.Name.Contains(LCase(row.Item("cod_tipo_habitacion"))) Then
                    ' A NULL price becomes 0, so the box shows 0. Otherwise the stored price is
                    ' converted to text, parsed as a Decimal and converted back to text for the
                    ' box.
                    tbp.Text = Decimal.Parse(IIf(IsDBNull(row.Item("precio")), 0, row.Item("precio")))
                End If
            Next
        Next

        Dim dt_poblaciones As New DataTable
        ' The query uses the province code selected after loading; if no province was matched, no
        ' town is found for it.
        dt_poblaciones = f.consulta_datatable("SELECT poblacion FROM poblaciones2 WHERE cod_prov = '" & cb_provincia.SelectedValue & "'")
        ' Copy gives municipio its own table of rows, separate from dt_poblaciones.
        municipio = dt_poblaciones.Copy
        ' Attached only after tb_poblacion.Text has been loaded, so filling the field does not
        ' raise the handler.
        AddHandler tb_poblacion.TextChanged, AddressOf tbh_poblacion_TextChanged
    End Sub

End Class
