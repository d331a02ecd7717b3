Imports MySqlConnector

Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Highlights the clicked button and rebuilds the left panel of the active process container.
    ''' The panel gets a horizontal split whose top half holds a two-column grid: a label button and
    ''' an input control for each characteristic of the secondary element, followed by that
    ''' element's child buttons.
    ''' </summary>
    Public Sub Seleccionar_secundario(sender As Button, e As EventArgs)
        ' The reset runs first and the highlight is set after it, so PaleGreen is the last colour
        ' this method gives the sender.
        reset_botones_secundarios()
        sender.BackColor = Color.PaleGreen
        Dim obj As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim pnl As New SplitContainer
        ' The splitter is set to 375 px before the Tag check, so it moves even when the method
        ' stops early.
        pnl = seleccinar_splitcontainer_activo()
        pnl.SplitterDistance = 375
        'recibe el tag de n1 para hacer la consulta de las tablas hijas
        Dim tag_n1 As Integer = sender.Tag
        ' Only a container tagged 1 is rebuilt. For any other tag, only the highlight and splitter
        ' change remain.
        If pnl.Tag <> 1 Then
            Exit Sub
        End If
        pnl.Panel1Collapsed = False
        Dim cont As Integer = pnl.Controls.Count
        ' The loop walks backwards so that each removal leaves the lower indices unchanged. The
        ' removed controls are detached here but not disposed.
        For i = pnl.Panel1.Controls.Count - 1 To 0 Step -1
            Dim ctrl As Control = pnl.Panel1.Controls(i)
            pnl.Panel1.Controls.Remove(ctrl)
        Next
        Dim spc As New SplitContainer
        ' The new container's name combines the parent container's name and the clicked button's
        ' name.
        spc.Name = pnl.Name + "_" + sender.Name
        spc.Dock = DockStyle.Fill
        spc.Width = pnl.Panel1.Width
        spc.Height = pnl.Panel1.Height
        spc.Orientation = Orientation.Horizontal
        ' The top panel gets half of 99% of the height. A height of 600 gives 297.
        spc.SplitterDistance = spc.Height * 0.99 / 2
        pnl.Panel1.Controls.Add(spc)
        spc.Panel2Collapsed = False
        'tabla secundario
        Dim dt_campos As New DataTable
        dt_campos = obj.GetCaracteristicas_secundarios(tag_n1, "1,2,3,4,5,6")
        'tablas hijas del secundario
        Dim dt_hijas As New DataTable
        ' Child buttons are the cptcn_button_secundarios rows linked to the clicked button's Tag.
        dt_hijas = obj.consulta_datatable("SELECT * FROM cptcn_button_secundarios WHERE id_elemento_secundario = " & tag_n1)
        Dim tlp As New TableLayoutPanel
        tlp.Location = New Point(1, 1)
        tlp.Name = "tlp_" + spc.Name
        tlp.ColumnCount = 2
        ' The grid has one row per characteristic, plus half the child-button count rounded down,
        ' plus one. For example, 4 characteristics and 5 child buttons give 4 + 2 + 1 = 7 rows.
        tlp.RowCount = Math.Floor(dt_campos.Rows.Count) + Math.Floor(dt_hijas.Rows.Count / 2) + 1
        tlp.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink
        tlp.AutoSize = AutoSize
        For i = 0 To tlp.ColumnCount - 1
            ' Both columns get an equal absolute share of the panel width. A width of 400 gives
            ' 200 px each.
            tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, spc.Panel1.Width / tlp.ColumnCount))
        Next
        For i = 0 To tlp.RowCount - 1
            ' The height is divided equally and rounded to a whole pixel. For example, 297 px over
            ' 7 rows gives 42.43, stored as 42.
            Dim altura As Integer = spc.Panel1.Height / tlp.RowCount
            tlp.RowStyles.Add(New RowStyle(SizeType.Absolute, CSng(altura)))
        Next
        tlp.Dock = DockStyle.Fill
        spc.Panel1.Controls.Add(tlp)
        Dim fila As Integer = 0
        Dim columnaHorizontal As Integer = 0

        For Each row As Object In dt_campos.Rows
            Dim bt As New Button
            ' This is a text containment test on the string "1,5,6". Types 1, 5 and 6 pass 1, and
            ' types 2, 3 and 4 pass 0.
            bt = crear_cuadro_herramienta(5, "bt" & row.Item("cod_caracteristica"), row.Item("cod_caracteristica"), 0, IIf("1,5,6".Contains(row.Item("id_tipo_caracteristica")), 1, 0))
            AddHandler bt.MouseClick, AddressOf seleccionar_boton
            tlp.Controls.Add(bt, 0, fila)
            Dim cb = New Object
            ' A null addhandler becomes "0" before it is passed on.
            cb = crear_cuadro_herramienta(row.Item("id_cuadro_herramienta"), "cb" & row.Item("cod_caracteristica"), row.Item("cod_caracteristica"), IIf(IsDBNull(row.Item("addhandler")), "0", row.Item("addhandler")), IIf("1,5,6".Contains(row.Item("id_tipo_caracteristica")), 1, 0))
            If TypeOf cb Is ComboBox Then
                Dim dt_origen As New DataTable
                ' A combo with no source table is placed empty and gets no change handler.
                If Not IsDBNull(row.Item("tabla_caracteristica")) Then
                    Dim combo As ComboBox = CType(cb, ComboBox)
                    ' The filter value is the part of the container name before the first "#".
                    dt_origen = datatable_caracteristicas(row.Item("tabla_caracteristica"), row.Item("campoid"), row.Item("campo_nombre"), row.Item("filtro_asunto"), pnl.Name.Split("#")(0))
                    cargar_combobox(combo, dt_origen)
                    ' Here the change handler is attached whatever the combo's Tag holds.
                    AddHandler combo.SelectedIndexChanged, AddressOf asignar_evento_dinamico_combobox
                    cb = combo
                End If
            ElseIf TypeOf cb Is DateTimePicker Then
                Dim selector_fecha As DateTimePicker = CType(cb, DateTimePicker)
                ' Every date picker reloads through cargar_empleados_por_fecha when its value
                ' changes.
                AddHandler selector_fecha.ValueChanged, AddressOf cargar_empleados_por_fecha
                cb = selector_fecha
            End If
            tlp.Controls.Add(cb, 1, fila)
            ' fila counts characteristic rows, so the child buttons start in the row after the
            ' last characteristic.
            fila += 1
        Next
        For Each row As Object In dt_hijas.Rows
            Dim bt As New Button
            ' Every child button goes to column 0 of the current fila.
            bt = crear_cuadro_herramienta(5, row.Item("name_button"), row.Item("cod_button_secundario"), 0, 1)
            ' The Tag carries the row's addhandler value for the Click handler attached next.
            bt.Tag = row.Item("addhandler")
            AddHandler bt.Click, AddressOf asignar_evento_dinamico_button
            tlp.Controls.Add(bt, 0, fila)
            ' The counter runs 0, 1, 2 and then resets, so fila advances after every third child
            ' button. With fila at 4, five buttons are placed in rows 4, 4, 4, 5, 5.
            If columnaHorizontal <= 1 Then
                columnaHorizontal += 1
            Else
                columnaHorizontal = 0
                fila += 1
            End If
        Next
        For i = spc.Panel2.Controls.Count - 1 To 0 Step -1
            Dim ctrl As Control = spc.Panel2.Controls(i)
            spc.Panel2.Controls.Remove(ctrl)
        Next
    End Sub
    Public Sub evento_vacio(sender As ComboBox, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Toggles a selection state. PaleGreen with Tag 1 means selected, and the default colour with
    ''' Tag 0 means not selected.
    ''' </summary>
    Public Sub evento_vacio_button(sender As Button, e As EventArgs)
        If sender.BackColor = Color.PaleGreen Then
            sender.BackColor = SystemColors.Control
            sender.Tag = 0
        Else
            sender.BackColor = Color.PaleGreen
            sender.Tag = 1
        End If
    End Sub
    ''' <summary>
    ''' Loads the record picked in the combo and copies its column values into the same-named
    ''' controls of the active tab's "crear_panel" container.
    ''' </summary>
    Public Sub datos_tabla_sin_tabla_caracteristica(sender As ComboBox, e As EventArgs)
        Dim obj As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tc As New TabControl
        tc = seleccionar_tcinicio(spc_gestion_principal)
        ' The general-element id is taken from the Tag of the combo's parent.
        Dim n1 As Integer = sender.Parent.Tag
        Dim dt_general As DataTable = obj.consulta_datatable("SELECT * FROM cptcn_elementos_generales WHERE id_elemento_general = " & n1)
        Dim tabla As String = ""
        Dim campo_id As String = ""
        ' If several rows match, the last one supplies the table and key column.
        For Each row As Object In dt_general.Rows
            tabla = row.Item("tabla_elemento_general")
            campo_id = row.Item("campo_id")
        Next
        'obtener campos de la tabla sin tabla origen
        Dim dt_campos As DataTable = obj.GetCaracteristicas(n1, "1,2,3,4,5,6")
        Dim campos As String = Nothing
        For Each row As Object In dt_campos.Rows
            ' Each name is prepended, so the list comes out reversed with a trailing ", ". Fields
            ' a and b give "b, a, ".
            campos = row.Item("campo_nombre") & ", " & campos
        Next
        ' The trailing separator is cut and the key column is put first, giving "id, b, a". With
        ' no characteristics, campos stays Nothing and Substring throws.
        campos = campo_id & ", " & campos.Substring(0, campos.Length - 2)
        ' Only rows without f_eliminar that match the combo's selected value are read.
        Dim dt_datos_tabla_sin_origen As DataTable = obj.consulta_datatable("SELECT " & campos & " FROM " & tabla & " WHERE f_eliminar IS NULL AND " & campo_id & " = " & sender.SelectedValue)

        'crear data table para almacena los nombres de los campos( es igual a la cantidad de columnas del datatable anterior), se usa para llenar dinamicamente los botones, combobox y demas controles
        Dim dt_campo_datos As New DataTable
        dt_campo_datos.Columns.Add("nombre")
        dt_campo_datos.Columns.Add("valor")
        For i = 0 To campos.Split(",").Count - 1
            ' Splitting on commas and trimming yields one bare column name per row, with valor
            ' left empty.
            dt_campo_datos.Rows.Add(campos.Split(",")(i).Trim())
        Next

        For Each row As Object In dt_campo_datos.Rows
            ' Rows(0) needs the query to return at least one record. Only the first record is
            ' used.
            row("valor") = dt_datos_tabla_sin_origen.Rows(0).Item(row("nombre"))
        Next
        Dim pnl As New SplitContainer
        ' crear_panel_submenu_con_tabpage gives its panel container this name suffix. If several
        ' containers match, the last one wins.
        For Each p As SplitContainer In ObtenerControles(Of SplitContainer)(tc.TabPages(tc.SelectedIndex))
            If p.Name.Contains("crear_panel") Then
                pnl = p
            End If
        Next
        For Each row In dt_campo_datos.Rows
            Dim nombre As String = row.Item("nombre")
            Dim valor As String = row.Item("valor")

            For Each bt As Button In Me.ObtenerControles(Of Button)(pnl.Panel1)
                ' Matching is by substring, so one column name can fill every control whose name
                ' contains it. A matched button is marked selected with the same colour and Tag as
                ' evento_vacio_button.
                If bt.Name.Contains(nombre) Then
                    Dim boton As Button = CType(bt, Button)
                    boton.BackColor = Color.PaleGreen
                    boton.Tag = 1
                End If
            Next
            For Each cb As ComboBox In Me.ObtenerControles(Of ComboBox)(pnl.Panel1)
                If cb.Name.Contains(nombre) Then
                    Dim combo As ComboBox = CType(cb, ComboBox)
                    combo.SelectedValue = valor
                End If
            Next
            For Each txt As TextBox In Me.ObtenerControles(Of TextBox)(pnl.Panel1)
                If txt.Name.Contains(nombre) Then
                    Dim caja_texto As TextBox = CType(txt, TextBox)
                    caja_texto.Text = valor
                End If
            Next

            For Each txt As DateTimePicker In Me.ObtenerControles(Of DateTimePicker)(pnl.Panel1)
                If txt.Name.Contains(nombre) Then
                    Dim selector_fecha As DateTimePicker = CType(txt, DateTimePicker)
                    selector_fecha.Value = Date.Parse(valor)
                End If
            Next
            For Each chk As Control In Me.ObtenerControles(Of CheckBox)(pnl.Panel1)
                If chk.Name.Contains(nombre) Then
                    Dim casilla As CheckBox = CType(chk, CheckBox)
                    ' The text is converted to Boolean implicitly, so "True" or a nonzero number
                    ' checks the box.
                    casilla.Checked = valor
                End If
            Next

        Next

    End Sub
    ''' <summary>
    ''' Reads the subperiod and its start and end dates from the active panel. It then replaces the
    ''' stored subperiod of the single process selected in the grid.
    ''' </summary>
    Public Sub Añadir_subperiodos(sender As Button, e As EventArgs)

        Dim id_subperiodo As Integer = CInt(ComboBox1.SelectedValue)
        Dim id_subperiodo_act As Integer
        Dim f_ini As String
        Dim f_fin As String
        Dim id_proceso As Integer
        Dim obj As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim pnl As New SplitContainer
        Dim spc As New SplitContainer
        spc = seleccinar_splitcontainer_activo()
        'se busca el datagrid view para recorrerlo y obtener el id de procesoseleccion
        Dim dgv As New DataGridView
        ' If several split containers are found, the last one is kept, and its Panel2 is searched
        ' for the grid.
        For Each cnt_principal As SplitContainer In ObtenerControles(Of SplitContainer)(spc.Panel1)
            If TypeOf cnt_principal Is SplitContainer Then
                pnl = cnt_principal
            End If
        Next
        For Each cnt_dgv As DataGridView In ObtenerControles(Of DataGridView)(pnl.Panel2)
            If TypeOf cnt_dgv Is DataGridView Then
                dgv = cnt_dgv
            End If
        Next

        'se recorre las filas seleccionadas en el datagridview
        If dgv.SelectedRows.Count > 1 Then
            ' With no row selected, the loop below does not run and nothing is saved.
            MsgBox("Solo puede seleccionar un proceso de seleccion para añdir subperiodos")
        Else
            For Each row In dgv.SelectedRows
                ' The process id is read from the first cell of the selected row.
                id_proceso = dgv.Rows(row.Index).Cells(0).Value

                For Each ctrl As Control In spc.Panel1.Controls
                    If TypeOf ctrl Is SplitContainer Then
                        Dim spc_horizontal As New SplitContainer
                        spc_horizontal = CType(ctrl, SplitContainer)
                        For Each cnt As Control In ObtenerControles(Of Control)(spc_horizontal)
                            'obtener el id del subperiodo
                            If TypeOf cnt Is ComboBox Then
                                Dim cb As New ComboBox
                                cb = CType(cnt, ComboBox)
                                If cb.Name.Contains("Subperiodo") Then
                                    ' The combo's displayed text is converted to Integer, so it
                                    ' must be numeric.
                                    id_subperiodo_act = cb.Text
                                End If
                            End If
                            'obtener fechas 
                            If TypeOf cnt Is DateTimePicker Then
                                Dim date_picker As New DateTimePicker
                                date_picker = CType(cnt, DateTimePicker)
                                If date_picker.Name.Contains("Inicio") Then
                                    ' Dates are written as yyyy-MM-dd text for the SQL literal.
                                    f_ini = date_picker.Value.ToString("yyyy-MM-dd")
                                ElseIf date_picker.Name.Contains("Fin") Then
                                    f_fin = date_picker.Value.ToString("yyyy-MM-dd")
                                End If
                            End If
                        Next
                        ' One batch marks every active row for this subperiod and process as
                        ' deleted, then inserts a new active row, so only the row inserted here
                        ' stays active.
                        Dim id_inserted As Integer = obj.ejecutar_insert("UPDATE cptcn_subperiodos SET f_eliminar = Now(), e_eliminar = " & _auth_id & " WHERE id_subperiodo = " & id_subperiodo_act & " AND 
id_proceso_seleccion = " & id_proceso & " AND f_eliminar IS NULL; INSERT INTO cptcn_subperiodos (id_subperiodo, id_proceso_seleccion, f_inicio, f_fin, e_crear, f_crear) 
VALUES (" & id_subperiodo_act & ", " & id_proceso & ", '" & f_ini & "', '" & f_fin & "', " & _auth_id & ", Now())")
                    End If
                Next
            Next
        End If

    End Sub
End Class
