' Builds the parts of the accommodation form that list hotels and bookings in grids, filter those
' grids by typed words, and lay out the panel for entering a new hotel. Both grid builders bind a
' DataTable through a BindingSource and store three copies in shared fields: dt_original for
' restoring, dt_filtrar as the source every search filters, and dt_copy as the current result.
' GetFiltroDatagrid therefore depends on one of the grid builders having run first, and each call
' filters the full loaded set rather than the previous result. bt_nuevo_hotel_ makes labels,
' inputs and buttons through ConsultasCaptador, places them in a 20 by 9 grid and wires their
' click, focus and text handlers.
Imports System.Data.SqlClient
Imports MySqlConnector
Imports DataGridViewAutoFilter

Partial Public Class Nuevo_Alojamiento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns the words in tb into a DataTable row filter, applies it to dt_filtrar and stores the
    ''' matches in dt_copy, which it returns; an empty box instead resets dt_copy to dt_original.
    ''' </summary>
    Public Function GetFiltroDatagrid(tb As TextBox) As DataTable
        Dim dt_resultado As New DataTable
        ' dt_resultado is only read for its columns, so the filter covers the columns of the
        ' current dt_copy.
        dt_resultado = dt_copy.Copy


        ' Splitting on single spaces means two spaces in a row yield an empty word; its clause
        ' "like '%%'" matches every non-null string, so it narrows nothing.
        Dim total_palabras As Integer = tb.Text.ToString.Split(" ").Count
        Dim texto As String = ""
        Dim query As String = ""
        Dim columna As String = ""

        For i = 0 To total_palabras - 1
            ' Doubles single quotes so a word cannot close the literal, and wraps [, ], * and % in
            ' brackets so LIKE takes them literally; for example the text O'Neil 50% gives the
            ' words O''Neil and 50[%].
            Dim texto_busqueda As String = System.Text.RegularExpressions.Regex.Replace(tb.Text.ToString.Split(" ")(i).Replace("'", "''"), "[\[\]*%]", "[$0]")
            ' The first word opens the filter and later words are joined with "and", so a row must
            ' contain every word, each in at least one text column.
            If i = 0 Then
                Dim cont_columnas_string As Integer = 0
                For Each column As DataColumn In dt_resultado.Columns
                    columna = column.ColumnName
                    ' Only String columns take part; number and date columns are never searched.
                    If column.DataType = Type.GetType("System.String") Then
                        If cont_columnas_string = 0 Then
                            ' query restarts at the first text column for each word, so it holds
                            ' only the current word's alternatives.
                            query = columna & " like '%" & texto_busqueda & "%'"
                        Else
                            query = query & " or " & columna & " like '%" & texto_busqueda & "%'"
                        End If
                        cont_columnas_string = cont_columnas_string + 1
                    End If
                Next
                texto = "(" & query & ")"
            Else
                Dim cont_columnas_string As Integer = 0
                For Each column As DataColumn In dt_resultado.Columns
                    columna = column.ColumnName
                    If column.DataType = Type.GetType("System.String") Then
                        If cont_columnas_string = 0 Then
                            query = columna & " like '%" & texto_busqueda & "%'"
                        Else
                            query = query & " or " & columna & " like '%" & texto_busqueda & "%'"
                        End If
                        cont_columnas_string = cont_columnas_string + 1
                    End If
                Next
                ' Example: with text columns nombre and poblacion and the text "playa sol", texto
                ' becomes "(nombre like '%playa%' or poblacion like '%playa%')and (nombre like
                ' '%sol%' or poblacion like '%sol%')".
                texto = texto & "and (" & query & ")"
            End If
        Next

        ' Clone copies the schema without rows, so the result keeps the same columns as the table
        ' being filtered.
        Dim dt_filtrar_tabla As DataTable = dt_copy.Clone
        Dim dr() As DataRow

        ' The sort argument is columna, which after the loops holds the name of the last column in
        ' dt_copy whatever its type, so matches come back ordered by that column.
        dr = dt_filtrar.Select(texto, columna)
        For Each drr As DataRow In dr
            dt_filtrar_tabla.ImportRow(drr)
        Next

        ' The filter still runs for an empty box, but its result is dropped and the full loaded
        ' table is restored.
        If tb.Text = "" Then
            dt_copy = dt_original.Copy
        Else
            dt_copy = dt_filtrar_tabla.Copy
        End If


        ' dt_copy is replaced on each call, and the caller gets the same table the field now
        ' refers to.
        Return dt_copy
    End Function
    ''' <summary>
    ''' Builds a group box that fills its parent cell and uses a bold version of its default font.
    ''' </summary>
    Public Function crear_gb(nombre As String, texto As String, tag As String) As GroupBox

        Dim gb As New GroupBox
        gb.Name = nombre
        gb.Text = texto
        gb.Tag = tag
        gb.Dock = DockStyle.Fill
        gb.Font = New Font(gb.Font, FontStyle.Bold)
        Return gb
    End Function
    ''' <summary>
    ''' Creates a grid through ConsultasCaptador, fills it from the SQL text in consulta and resets
    ''' the three shared tables used by GetFiltroDatagrid.
    ''' </summary>
    Public Function dgv_relacion_hoteles(consulta As String, nombre As String) As DataGridView

        Dim consultas_captador As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dgv As New DataGridView
        dgv = consultas_captador.crear_dtg(nombre)
        dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
        Dim dtt As New DataTable

        dtt = consultas_captador.consulta_datatable(consulta)

        dgv.DataSource = Nothing

        ' The handler is attached before the data source is set, so the resize runs for the first
        ' binding and again after every later rebinding of this grid.
        AddHandler dgv.DataBindingComplete, Sub(sender As Object, e As DataGridViewBindingCompleteEventArgs)
                                                consultas_captador.redimensionar_grid(CType(sender, DataGridView))
                                            End Sub
        Dim bind_ As New BindingSource
        bind_.DataSource = dtt
        dgv.DataSource = bind_

        ' The grid stays bound to dtt while these are separate copies, so a filtered result
        ' reaches the screen only if the caller binds the table returned by GetFiltroDatagrid.
        dt_copy = dtt.Copy
        dt_filtrar = dt_copy.Copy
        dt_original = dt_copy.Copy

        Return dgv
    End Function
    ''' <summary>
    ''' Works like dgv_relacion_hoteles but shows a DataTable the caller already holds and attaches
    ''' no resize handler.
    ''' </summary>
    Public Function dgv_relacion_reservas(dt As DataTable, nombre As String) As DataGridView
        Dim consultas_captador As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dgv As New DataGridView

        dgv = consultas_captador.crear_dtg(nombre)

        dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells

        dgv.DataSource = Nothing

        Dim bind_ As New BindingSource
        ' The grid is bound to dt itself, so later changes to dt show in the grid, while the three
        ' shared tables are copies taken at this moment.
        bind_.DataSource = dt
        dgv.DataSource = bind_

        dt_copy = dt.Copy
        dt_filtrar = dt_copy.Copy
        dt_original = dt_copy.Copy

        Return dgv
    End Function


    ''' <summary>
    ''' Replaces what sits at column 0, row 6 of tlp_nuevo_alojamiento with a group box holding the
    ''' new-hotel fields, the room-type inputs and their buttons.
    ''' </summary>
    Private Sub bt_nuevo_hotel_(sender As Object, e As EventArgs)
        Dim consultas_captador As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim borrada As Boolean = False


        ' Called with the same column and row where the new group box is placed at the end of this
        ' method.
        borrada = borrar_gb_posicion(0, 6)

        Dim gb As New GroupBox
        gb = crear_gb("gb_nuevo_hotel", "Crear Nuevo Hotel", "2")

        Dim tlp As New TableLayoutPanel
        tlp.Location = New Point(1, 1) 'ubicar columna y fila
        tlp.Name = "tlp_hoteles"
        ' Row 0 holds the three action buttons in columns 17 to 19, and rows 1 to 8 hold the
        ' fields.
        tlp.ColumnCount = 20
        tlp.RowCount = 9
        tlp.AutoSize = True
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i As Integer = 0 To tlp.RowCount - 1
            ' Percent styles are shared out in proportion to each other, so equal values give
            ' equal rows and equal columns whatever the numbers are.
            tlp.RowStyles.Add(New RowStyle(SizeType.Percent, CSng(1 / tlp.RowCount))) 'hacer filas con cierto tamaño
        Next

        For j As Integer = 0 To tlp.ColumnCount - 1
            tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.1)) 'hacer columnas con cierto tamaño
        Next
        tlp.Dock = DockStyle.Fill
        Dim bt_cerrar_gb As New Button
        ' The first argument of nuevo_objeto selects the control kind, matching the variable each
        ' result goes to: 1 combo box, 2 text box, 4 label, 5 button, 6 check box.
        bt_cerrar_gb = consultas_captador.nuevo_objeto(5, "bt_cerrar", "", "Cerrar listado")
        Dim valor As String = "x_cerrar"
        ' The image is looked up by resource name at run time, so a name that is not found leaves
        ' the button without an image instead of failing to compile.
        bt_cerrar_gb.BackgroundImage = My.Resources.ResourceManager.GetObject(valor)
        bt_cerrar_gb.BackgroundImageLayout = ImageLayout.Zoom 'centrar imagen
        bt_cerrar_gb.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_cerrar_gb.Click, AddressOf bt_cerrar_hoteles_

        Dim bt_guardar_nuevo_hotel As New Button
        bt_guardar_nuevo_hotel = consultas_captador.nuevo_objeto(5, "bt_guardar", "", "Guarda Nuevo hotel")
        valor = "checkverde"
        bt_guardar_nuevo_hotel.BackgroundImage = My.Resources.ResourceManager.GetObject(valor)
        bt_guardar_nuevo_hotel.BackgroundImageLayout = ImageLayout.Zoom 'centrar imagen
        bt_guardar_nuevo_hotel.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_guardar_nuevo_hotel.Click, AddressOf Guardar_nuevo_hotel_

        Dim bt_limpiar As New Button
        bt_limpiar = consultas_captador.nuevo_objeto(5, "bt_limpiar", "", "Borra los campos de nuevo hotel")
        bt_limpiar.Padding = New Padding(0)
        valor = "limpiar"
        bt_limpiar.BackgroundImage = My.Resources.ResourceManager.GetObject(valor)
        bt_limpiar.BackgroundImageLayout = ImageLayout.Zoom 'centrar imagen
        bt_limpiar.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_limpiar.Click, AddressOf limpiar_groupbox_

        Dim lb_nombre_hotel As New Label
        ' Label numbers and text box numbers run separately, so they do not pair one to one;
        ' "Dirección" gets 2 while tb_direccion gets 3.
        lb_nombre_hotel = consultas_captador.nuevo_objeto(4, "lb_hotel", "Hotel", "1")

        Dim lb_Direccion As New Label
        lb_Direccion = consultas_captador.nuevo_objeto(4, "lb_direccion", "Dirección", "2")

        Dim lb_provincia As New Label
        lb_provincia = consultas_captador.nuevo_objeto(4, "lb_provincia", "Provincia", "3")

        Dim lb_poblacion As New Label
        lb_poblacion = consultas_captador.nuevo_objeto(4, "lb_poblacion", "Población", "4")

        Dim lb_codigo_postal As New Label
        lb_codigo_postal = consultas_captador.nuevo_objeto(4, "lb_codigo_postal", "C. Postal", "5")

        Dim lb_com_autonoma As New Label
        lb_com_autonoma = consultas_captador.nuevo_objeto(4, "lb_com_autonoma", "Com. Autónoma", "6")

        Dim lb_pais As New Label
        lb_pais = consultas_captador.nuevo_objeto(4, "lb_pais", "Pais", "7")

        Dim lb_destino As New Label
        lb_destino = consultas_captador.nuevo_objeto(4, "lb_destino", "Destino", "8")

        Dim lb_telefono As New Label
        lb_telefono = consultas_captador.nuevo_objeto(4, "lb_telefono", "Teléfono", "9")

        Dim lb_email As New Label
        lb_email = consultas_captador.nuevo_objeto(4, "lb_email", "E-mail", "10")

        Dim lb_contacto As New Label
        lb_contacto = consultas_captador.nuevo_objeto(4, "lb_contacto", "Contacto", "11")

        Dim lb_coordenadas As New Label
        lb_coordenadas = consultas_captador.nuevo_objeto(4, "lb_coordenadas", "Coordenadas", "12")

        Dim tb_nombre_hotel As New TextBox
        tb_nombre_hotel = consultas_captador.nuevo_objeto(2, "tb_hotel", "", "1")

        Dim tb_id_hotel As New TextBox
        ' tb_id_hotel has no label of its own; it sits beside the hotel name in columns 7 and 8 of
        ' row 1.
        tb_id_hotel = consultas_captador.nuevo_objeto(2, "tb_id_hotel", "", "2")

        Dim tb_direccion As New TextBox
        tb_direccion = consultas_captador.nuevo_objeto(2, "tb_direccion", "", "3")

        Dim cb_provincia As New ComboBox
        cb_provincia = consultas_captador.nuevo_objeto(1, "cb_provincia", "", "4")
        Dim dt_provincias As New DataTable
        ' The aliases codigo and nombre let cargar_combobox show the province name while keeping
        ' cod_prov as the value.
        dt_provincias = consultas_captador.consulta_datatable("SELECT cod_prov as codigo, provincia as nombre FROM provincias2;")
        cb_provincia = consultas_captador.cargar_combobox(cb_provincia, dt_provincias, "nombre", "codigo")
        ' Province focus loss and town text changes are the field events wired in this method.
        AddHandler cb_provincia.LostFocus, AddressOf cbh_provincia_LostFocus

        Dim tb_poblacion As New TextBox
        tb_poblacion = consultas_captador.nuevo_objeto(2, "tb_poblacion", "", "5")
        AddHandler tb_poblacion.TextChanged, AddressOf tbh_poblacion_TextChanged

        Dim tb_codigo_postal As New TextBox
        tb_codigo_postal = consultas_captador.nuevo_objeto(2, "tb_codigo_postal", "", "6")

        Dim tb_com_autonoma As New TextBox
        tb_com_autonoma = consultas_captador.nuevo_objeto(2, "tb_com_autonoma", "", "7")

        Dim tb_pais As New TextBox
        tb_pais = consultas_captador.nuevo_objeto(2, "tb_pais", "", "8")

        Dim tb_destino As New TextBox
        tb_destino = consultas_captador.nuevo_objeto(2, "tb_destino", "", "9")

        Dim tb_telefono As New TextBox
        tb_telefono = consultas_captador.nuevo_objeto(2, "tb_telefono", "", "10")

        Dim tb_email As New TextBox
        tb_email = consultas_captador.nuevo_objeto(2, "tb_email", "", "11")

        Dim tb_contacto As New TextBox
        tb_contacto = consultas_captador.nuevo_objeto(2, "tb_contacto", "", "12")

        Dim tb_coordenadas As New TextBox
        tb_coordenadas = consultas_captador.nuevo_objeto(2, "tb_coordenadas", "", "13")

        Dim gb_observaciones As New GroupBox
        gb_observaciones = crear_gb("gb_observaciones", "Observaciones", "14")

        Dim tb_observaciones As New TextBox
        tb_observaciones = consultas_captador.nuevo_objeto(2, "tb_observaciones", "", "15")
        ' Multiline lets the notes box grow to the height of its group box instead of staying one
        ' line tall.
        tb_observaciones.Multiline = True
        gb_observaciones.Controls.Add(tb_observaciones)

        Dim gb_tipos_habitacion As New GroupBox
        gb_tipos_habitacion = crear_gb("gb_tipos_habitacion", "Tipos Habitación", "16")
        Dim tlp1 As New TableLayoutPanel
        tlp1.Location = New Point(1, 1) 'ubicar columna y fila
        tlp1.Name = "tlp_tipos_habitacion"
        tlp1.ColumnCount = 7
        tlp1.RowCount = 2
        tlp1.AutoSize = True
        tlp1.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i As Integer = 0 To tlp1.RowCount - 1
            tlp1.RowStyles.Add(New RowStyle(SizeType.Percent, CSng(1 / tlp1.RowCount))) 'hacer filas con cierto tamaño
        Next

        For j As Integer = 0 To tlp1.ColumnCount - 1
            ' Columns 0 and 3 hold the check boxes, 1 and 4 their text boxes, 2 and 5 stay empty
            ' as gaps and 6 holds the save button; the weights sum to 0.99, so each check box
            ' column gets about 26 percent of the width.
            If j = 0 Or j = 3 Then
                tlp1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.26)) 'hacer columnas con cierto tamaño
            ElseIf j = 1 Or j = 4 Then
                tlp1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.16)) 'hacer columnas con cierto tamaño
            ElseIf j = 2 Or j = 5 Then
                tlp1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.04)) 'hacer columnas con cierto tamaño
            ElseIf j = 6 Then
                tlp1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.07)) 'hacer columnas con cierto tamaño
            End If

        Next
        tlp1.Dock = DockStyle.Fill
        Dim ck_DUI As New CheckBox
        ' Each check box gets the same last argument as the text box next to it, 17 to 20, pairing
        ' DUI, DOBLE, TRIPLE and Apartamento with their inputs.
        ck_DUI = consultas_captador.nuevo_objeto(6, "ck_dui", "DUI", "17")
        Dim ck_DOBLE As New CheckBox
        ck_DOBLE = consultas_captador.nuevo_objeto(6, "ck_doble", "DOBLE", "18")
        Dim ck_TRIPLE As New CheckBox
        ck_TRIPLE = consultas_captador.nuevo_objeto(6, "ck_triple", "TRIPLE", "19")
        Dim ck_APARTAMENTO As New CheckBox
        ck_APARTAMENTO = consultas_captador.nuevo_objeto(6, "ck_apartamento", "Apartamento", "20")

        Dim tb_DUI As New TextBox
        tb_DUI = consultas_captador.nuevo_objeto(2, "tb_dui", "", "17")
        Dim tb_DOBLE As New TextBox
        tb_DOBLE = consultas_captador.nuevo_objeto(2, "tb_doble", "", "18")
        Dim tb_TRIPLE As New TextBox
        tb_TRIPLE = consultas_captador.nuevo_objeto(2, "tb_triple", "", "19")
        Dim tb_APARTAMENTO As New TextBox
        tb_APARTAMENTO = consultas_captador.nuevo_objeto(2, "tb_apartamento", "", "20")

        Dim bt_guardar_tipos_habitaciones As New Button
        bt_guardar_tipos_habitaciones = consultas_captador.nuevo_objeto(5, "bt_guardar_tipos_habitaciones", "", "Guarda tipo de habitaciones de hotel")
        valor = "checkverde"
        bt_guardar_tipos_habitaciones.BackgroundImage = My.Resources.ResourceManager.GetObject(valor)
        bt_guardar_tipos_habitaciones.BackgroundImageLayout = ImageLayout.Zoom 'centrar imagen
        bt_guardar_tipos_habitaciones.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_guardar_tipos_habitaciones.Click, AddressOf guardar_tipo_habitacion_Click

        tlp1.Controls.Add(ck_DUI, 0, 0)
        tlp1.Controls.Add(ck_DOBLE, 0, 1)
        tlp1.Controls.Add(ck_TRIPLE, 3, 0)
        tlp1.Controls.Add(ck_APARTAMENTO, 3, 1)
        tlp1.Controls.Add(tb_DUI, 1, 0)
        tlp1.Controls.Add(tb_DOBLE, 1, 1)
        tlp1.Controls.Add(tb_TRIPLE, 4, 0)
        tlp1.Controls.Add(tb_APARTAMENTO, 4, 1)

        tlp1.Controls.Add(bt_guardar_tipos_habitaciones, 6, 0)
        gb_tipos_habitacion.Controls.Add(tlp1)

        ' Row 0 has only these three buttons, at the right end, leaving columns 0 to 16 empty.
        tlp.Controls.Add(bt_limpiar, 17, 0)
        tlp.Controls.Add(bt_guardar_nuevo_hotel, 18, 0)
        tlp.Controls.Add(bt_cerrar_gb, 19, 0)
        ''FILAS
        tlp.Controls.Add(lb_nombre_hotel, 0, 1)
        tlp.SetColumnSpan(lb_nombre_hotel, 2)
        tlp.Controls.Add(lb_Direccion, 0, 2)
        tlp.SetColumnSpan(lb_Direccion, 2)
        tlp.Controls.Add(lb_provincia, 0, 3)
        tlp.SetColumnSpan(lb_provincia, 2)
        tlp.Controls.Add(lb_poblacion, 0, 4)
        tlp.SetColumnSpan(lb_poblacion, 2)
        tlp.Controls.Add(lb_codigo_postal, 0, 5)
        tlp.SetColumnSpan(lb_codigo_postal, 2)
        tlp.Controls.Add(lb_com_autonoma, 0, 6)
        tlp.SetColumnSpan(lb_com_autonoma, 2)
        tlp.Controls.Add(lb_pais, 0, 7)
        tlp.SetColumnSpan(lb_pais, 2)
        tlp.Controls.Add(lb_destino, 0, 8)
        tlp.SetColumnSpan(lb_destino, 2)

        tlp.Controls.Add(lb_telefono, 9, 1)
        tlp.SetColumnSpan(lb_telefono, 2)
        tlp.Controls.Add(lb_email, 9, 2)
        tlp.SetColumnSpan(lb_email, 2)

        tlp.Controls.Add(lb_contacto, 14, 1)
        tlp.SetColumnSpan(lb_contacto, 2)
        tlp.Controls.Add(lb_coordenadas, 14, 2)
        tlp.SetColumnSpan(lb_coordenadas, 2)
        ''TEXTBOX
        tlp.Controls.Add(tb_nombre_hotel, 2, 1)
        tlp.SetColumnSpan(tb_nombre_hotel, 5)
        tlp.Controls.Add(tb_id_hotel, 7, 1)
        tlp.SetColumnSpan(tb_id_hotel, 2)
        tlp.Controls.Add(tb_direccion, 2, 2)
        tlp.SetColumnSpan(tb_direccion, 7)
        tlp.Controls.Add(cb_provincia, 2, 3)
        tlp.SetColumnSpan(cb_provincia, 4)
        tlp.Controls.Add(tb_poblacion, 2, 4)
        tlp.SetColumnSpan(tb_poblacion, 4)
        tlp.Controls.Add(tb_codigo_postal, 2, 5)
        tlp.SetColumnSpan(tb_codigo_postal, 3)
        tlp.Controls.Add(tb_com_autonoma, 2, 6)
        tlp.SetColumnSpan(tb_com_autonoma, 3)
        tlp.Controls.Add(tb_pais, 2, 7)
        tlp.SetColumnSpan(tb_pais, 3)
        tlp.Controls.Add(tb_destino, 2, 8)
        tlp.SetColumnSpan(tb_destino, 5)

        tlp.Controls.Add(tb_telefono, 11, 1)
        tlp.SetColumnSpan(tb_telefono, 3)
        tlp.Controls.Add(tb_email, 11, 2)
        tlp.SetColumnSpan(tb_email, 3)

        tlp.Controls.Add(tb_contacto, 16, 1)
        tlp.SetColumnSpan(tb_contacto, 4)
        tlp.Controls.Add(tb_coordenadas, 16, 2)
        tlp.SetColumnSpan(tb_coordenadas, 4)

        ' Observaciones fills columns 7 to 19 of rows 3 to 5, and the room-type box fills columns
        ' 7 to 15 of rows 6 to 8, right of the shorter fields on the left.
        tlp.Controls.Add(gb_observaciones, 7, 3)
        tlp.SetColumnSpan(gb_observaciones, 13)
        tlp.SetRowSpan(gb_observaciones, 3)

        tlp.Controls.Add(gb_tipos_habitacion, 7, 6)
        tlp.SetColumnSpan(gb_tipos_habitacion, 9)
        tlp.SetRowSpan(gb_tipos_habitacion, 3)
        gb.Controls.Add(tlp)
        ' gb holds only tlp at this point, so the loop sets Arial 10 on tlp; Font is ambient, so
        ' controls inside inherit it unless they carry their own font, as the two inner group
        ' boxes from crear_gb do.
        For Each ctl As Control In gb.Controls
            ctl.Font = New Font("arial", 10, FontStyle.Regular)
        Next

        ' The panel spans 6 columns and 4 rows from the same cell cleared at the start.
        tlp_nuevo_alojamiento.Controls.Add(gb, 0, 6)
        tlp_nuevo_alojamiento.SetRowSpan(gb, 4)
        tlp_nuevo_alojamiento.SetColumnSpan(gb, 6)

        Dim tt As New ToolTip
        ' Each button that ObtenerControles returns for gb gets its Tag as tooltip text, with one
        ' ToolTip instance serving all of them.
        For Each bt_tt As Button In consultas_captador.ObtenerControles(Of Button)(gb)
            Dim bt As New Button
            bt = bt_tt
            tt.SetToolTip(bt, bt.Tag)
        Next
    End Sub

End Class
