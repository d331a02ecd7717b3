' Builds editable panels on demand inside the split container of the active tab of a central tab
' control, using rows read through ConsultasCaptador. Each characteristic becomes one grid row: a
' label button on the left and an input control on the right. Configured buttons go below those
' rows, and a query picked by method name fills a filtered grid in the lower pane.
' crear_cuadro_herramienta turns a numeric control code into a configured control for every cell.
' añadir_pestaña_tabcontrol creates the tab and container whose Tag gates panel building, and
' evento_click_tabcontrol_menu enables or disables menu buttons for the active tab.
Imports MySqlConnector
Imports System.Net.Mail
Imports Renci.SshNet
Imports Renci.SshNet.Sftp
Imports System.Data.DataTableExtensions


Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

#Region "FUNCIONES Y SUBRUTINAS ESTANDAR"
    'adaptación paneles
    Public Sub crear_panel_submenu_sin_tabpage(sender As Button, e As EventArgs)
        ' The clicked button's Tag is the element id that keys all three lookups below; it is
        ' joined straight into the SQL text.
        Dim id_boton As Integer = sender.Tag
        Dim conectar_webcptcn As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim datatable_opciones As DataTable = conectar_webcptcn.consulta_datatable("SELECT * FROM cptcn_elementos_generales WHERE id_elemento_general = " & id_boton)
        Dim datatable_lista_caracteristicas As DataTable = conectar_webcptcn.GetCaracteristicas(id_boton, "1,2,3,4,5,6")
        Dim datatable_button As DataTable = conectar_webcptcn.consulta_datatable("SELECT * FROM cptcn_button WHERE id_elemento_general = " & id_boton)

        'DEFINIR EL NÚMERO DE FILAS A CREAR COMO EL PRIMER ID_NEXT

        Dim id_primer_siguiente As Integer
        ' With several matching rows the last one wins; with none the id stays 0, so the Tag check
        ' below only passes for a container tagged 0.
        For Each row In datatable_opciones.Rows
            id_primer_siguiente = row("id_elemento_general_del_secundario")
        Next

        'DEFINIR LA FILA MÁXIMA A CREAR A PARTIR DE LOS BOTONES (SON LOS ÚLTIMOS)
        Dim fila_maxima_boton As Integer = 0
        ' Button rows are zero-based offsets placed after the characteristic rows, so the highest
        ' offset plus one is the number of extra grid rows, e.g. buttons at fila 0 and 2 give 3;
        ' with no buttons one row is still reserved.
        For Each row In datatable_button.Rows
            fila_maxima_boton = IIf(row("fila") > fila_maxima_boton, row("fila"), fila_maxima_boton)
        Next
        fila_maxima_boton += 1


        'creación_splitcontainers------------------------------
        Dim spc_superior As New SplitContainer

        'buscar el splitcontainer actual a partir del tabcontrol activo
        spc_superior = seleccinar_splitcontainer_activo()
        spc_superior.SplitterDistance = 375


        ' The panel is only built when the active container's Tag equals the configured next id,
        ' which ties it to a tab created by añadir_pestaña_tabcontrol with that tag; the splitter
        ' distance above has already been changed even when leaving here.
        If Not spc_superior.Tag = id_primer_siguiente Then
            Exit Sub
        End If


        'ELIMINACIÓN DE CONTROLES ANTERIORES----------------------------
        'creación y ajuste del splitcontainer que irá en el panel1 del splitcontainer superior

        spc_superior.Panel1Collapsed = False
        Dim control_count As Integer = spc_superior.Controls.Count

        ' Iterating backwards keeps the indexes valid while removing, and each old control is
        ' disposed rather than only detached.
        For i As Integer = spc_superior.Panel1.Controls.Count - 1 To 0 Step -1
            Dim control = spc_superior.Panel1.Controls(i)
            spc_superior.Panel1.Controls.Remove(control)
            control.Dispose()
        Next


        Dim spc_crear_panel As New SplitContainer
        spc_crear_panel.Name = spc_superior.Name & "crear_panel"
        spc_crear_panel.Dock = DockStyle.Fill
        spc_crear_panel.Width = spc_superior.Panel1.Width
        spc_crear_panel.Height = spc_superior.Panel1.Height
        spc_crear_panel.Orientation = Orientation.Horizontal
        ' The upper pane gets just under half the outer height, e.g. an outer height of 800 gives
        ' 396.
        spc_crear_panel.SplitterDistance = spc_superior.Height * 0.99 / 2
        spc_superior.Panel1.Controls.Add(spc_crear_panel)
        'CREAR TABLE LAYOUT PANEL

        Dim tlp_crear_panel As New TableLayoutPanel
        tlp_crear_panel.Location = New Point(1, 1)
        tlp_crear_panel.Name = "tlp_" & spc_superior.Name
        tlp_crear_panel.ColumnCount = 2
        ' One row per characteristic plus the button rows, e.g. 6 characteristics and
        ' fila_maxima_boton 3 give 9 rows.
        tlp_crear_panel.RowCount = datatable_lista_caracteristicas.Rows.Count + fila_maxima_boton
        tlp_crear_panel.AutoSizeMode = AutoSizeMode.GrowAndShrink
        tlp_crear_panel.AutoSize = AutoSize
        tlp_crear_panel.Tag = id_boton


        'ADAPTACIÓN DE LAS COLUMNAS Y FILAS DEL TABLE LAYOUT PANEL DINÁMICO
        For c As Integer = 0 To tlp_crear_panel.ColumnCount - 1
            ' Columns split Panel1's width equally, measured before the grid is docked.
            tlp_crear_panel.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, CType(spc_crear_panel.Panel1.Width / tlp_crear_panel.ColumnCount, Single)))
        Next
        For r As Integer = 0 To tlp_crear_panel.RowCount - 1
            ' Row height is the pane height divided evenly, e.g. 396 / 9 = 44; with 20 rows 19.8
            ' rounds to 20, is raised to the 25 minimum, and scrolling turns on with right padding
            ' so the scroll bar does not cover the second column.
            Dim alto_fila As Integer = spc_crear_panel.Panel1.Height / tlp_crear_panel.RowCount
            If alto_fila < 25 Then
                alto_fila = 25
                tlp_crear_panel.AutoScroll = True
                tlp_crear_panel.Padding = New Padding(0, 0, SystemInformation.VerticalScrollBarWidth, 0)
            End If
            tlp_crear_panel.RowStyles.Add(New RowStyle(SizeType.Absolute, alto_fila))
        Next
        tlp_crear_panel.Dock = DockStyle.Fill

        spc_crear_panel.Panel1.Controls.Add(tlp_crear_panel)


        'añadir las controles a la columna de botones

        Dim fila_control_primera_columna As Integer = 0
        For Each row In datatable_lista_caracteristicas.Rows
            'primera columna: botones y labels----------------------
            Dim bt_caracteristica As New Button
            ' The label button is enabled only when the characteristic type appears in the text
            ' "1,5,6"; this is a substring test, so 1, 5 and 6 match while 10 or 15 do not.
            bt_caracteristica = crear_cuadro_herramienta(5, "bt" & row("cod_caracteristica"), row("cod_caracteristica"), 0, IIf("1,5,6".Contains(row("id_tipo_caracteristica")), 1, 0))
            AddHandler bt_caracteristica.MouseClick, AddressOf seleccionar_boton
            tlp_crear_panel.Controls.Add(bt_caracteristica, 0, fila_control_primera_columna)

            '----------------------------------------------------------------

            'segunda columna: cuadros de herramientas----------------------
            Dim CK As New Object

            ' The control kind comes from id_cuadro_herramienta, and its Tag takes addhandler or
            ' "0" when that field is null; a Tag of "0" below means no change handler is attached.
            CK = crear_cuadro_herramienta(row("id_cuadro_herramienta"), "cb" & row("cod_caracteristica"), row("cod_caracteristica"), IIf(IsDBNull(row("addhandler")), "0", row("addhandler")), IIf("1,5,6".Contains(row("id_tipo_caracteristica")), 1, 0))

            If TypeOf (CK) Is ComboBox Then

                Dim datatable_cargar_combo As New DataTable

                ' Combos are only filled when a source table is configured, and the part of the
                ' container name before the first '#' is passed to the item query.
                If Not IsDBNull(row("tabla_caracteristica")) Then
                    Dim cb_caracteristica As ComboBox = CK
                    datatable_cargar_combo = datatable_caracteristicas(row("tabla_caracteristica"), row("campoid"), row("campo_nombre"), row("filtro_asunto"), spc_superior.Name.Split("#")(0))
                    cargar_combobox(cb_caracteristica, datatable_cargar_combo)
                    If cb_caracteristica.Tag <> "0" Then AddHandler cb_caracteristica.SelectedIndexChanged, AddressOf asignar_evento_dinamico_combobox
                    CK = cb_caracteristica
                End If
            ElseIf TypeOf (CK) Is DateTimePicker Then

                Dim dtp_caracteristica As DateTimePicker = CK
                If dtp_caracteristica.Tag <> "0" Then AddHandler dtp_caracteristica.ValueChanged, AddressOf asignar_evento_dinamico_datetimepicker
                CK = dtp_caracteristica
            ElseIf TypeOf (CK) Is TextBox Then
                Dim txt_caracteristica As TextBox = CK
                If txt_caracteristica.Tag <> "0" Then AddHandler txt_caracteristica.TextChanged, AddressOf asignar_evento_dinamico_textbox
                CK = txt_caracteristica
            End If

            tlp_crear_panel.Controls.Add(CK, 1, fila_control_primera_columna)

            fila_control_primera_columna += 1
        Next

        reset_parametros("crear_panel")


        For Each row In datatable_button.Rows
            Dim bt_guardar As New Button
            ' Buttons are always enabled. The Tag given to the factory is replaced at once by
            ' addhandler, which asignar_evento_dinamico_button receives through the sender.
            bt_guardar = crear_cuadro_herramienta(5, row("name_button"), row("cod_button"), id_boton, 1)
            bt_guardar.Tag = row("addhandler")
            AddHandler bt_guardar.Click, AddressOf asignar_evento_dinamico_button
            ' Placement is offset by the characteristic count, e.g. 6 characteristics and fila 1
            ' put the button in row 7 of the configured column.
            tlp_crear_panel.Controls.Add(bt_guardar, row("columna"), fila_control_primera_columna + row("fila"))
        Next


        'DESTINO DE LOS RESULTADOS DEL PANEL SUPERIOR: SEGUNDO SPC---------------------------------------------------

        Dim datatable_cargar_dgt As New DataTable

        For Each row In datatable_opciones.Rows

            ' CallByName calls the ConsultasCaptador method named in addhandler_clase with the
            ' single argument "1", and the text it returns is run as the grid's query; with
            ' several option rows only the last result is kept.
            Dim query_destino = CallByName(conectar_webcptcn, row("addhandler_clase"), CallType.Method, New String() {"1"})

            datatable_cargar_dgt = conectar_webcptcn.consulta_datatable(query_destino)
        Next

        'CREACIÓN DE UN SPLITCONTAINER CON UN DATAGRIDVIEW

        For i As Integer = spc_crear_panel.Panel2.Controls.Count - 1 To 0 Step -1
            Dim control = spc_crear_panel.Panel2.Controls(i)
            spc_crear_panel.Panel2.Controls.Remove(control)
        Next
        Dim BS_dtg_spc_crear_panel As New BindingSource
        BS_dtg_spc_crear_panel.DataSource = datatable_cargar_dgt
        Dim dtg_spc_crear_panel As New DataGridView
        dtg_spc_crear_panel.Name = "dtg" & spc_crear_panel.Name
        dtg_spc_crear_panel.Tag = spc_crear_panel.Tag


        ' Stays 0 when there are no option rows; otherwise it comes from the last row, like the
        ' query above.
        Dim formato_dgt As Integer
        For Each row In datatable_opciones.Rows
            formato_dgt = row("formato_dtg_clase")
        Next

        formato_dtg(formato_dgt, dtg_spc_crear_panel)


        ' Each result column gets an auto-filter text column bound by name before the data source
        ' is set, so the bound columns pair with these by DataPropertyName.
        For Each column As DataColumn In datatable_cargar_dgt.Columns
            Dim Autocolumn As New DataGridViewAutoFilter.DataGridViewAutoFilterTextBoxColumn
            Autocolumn.DataPropertyName = column.ColumnName
            Autocolumn.Name = column.ColumnName
            Autocolumn.HeaderText = column.ColumnName

            ' This is a substring test on the literal, so it hides "Nombre" and also any column
            ' whose name is a piece of it, such as "Nom".
            If "Nombre".Contains(column.ColumnName) Then Autocolumn.Visible = False

            dtg_spc_crear_panel.Columns.AddRange(Autocolumn)

        Next

        dtg_spc_crear_panel.DataSource = BS_dtg_spc_crear_panel

        spc_crear_panel.Panel2.Controls.Add(dtg_spc_crear_panel)

        dtg_spc_crear_panel.Dock = DockStyle.Fill
        dtg_spc_crear_panel.BorderStyle = BorderStyle.Fixed3D
        dtg_spc_crear_panel.AllowUserToResizeColumns = True
        dtg_spc_crear_panel.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        dtg_spc_crear_panel.AllowUserToAddRows = False

    End Sub
    ''' <summary>
    ''' Codes 1 to 8 give a ComboBox, TextBox, DateTimePicker, Label, Button, CheckBox, ToolStrip
    ''' and NumericUpDown; any other code leaves the result as Nothing. Only activo = 1 enables the
    ''' control, and tag is stored for later handler checks.
    ''' </summary>
    Public Function crear_cuadro_herramienta(id_cuadro_herramienta As Integer, nombre As String, texto As String, tag As String, activo As Integer) As Object

        Dim Activo_bool As Boolean = IIf(activo = 1, True, False)
        If id_cuadro_herramienta = 1 Then
            Dim cb As New ComboBox
            cb.Name = nombre
            cb.Dock = DockStyle.Fill
            cb.Margin = New Padding(1)
            cb.DropDownStyle = ComboBoxStyle.DropDown
            cb.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb.AutoCompleteSource = AutoCompleteSource.ListItems
            cb.SelectedText = 0
            cb.Tag = tag
            cb.Enabled = Activo_bool
            crear_cuadro_herramienta = cb
        ElseIf id_cuadro_herramienta = 2 Then
            Dim txt As New TextBox
            txt.Name = nombre
            txt.Text = texto
            txt.TextAlign = HorizontalAlignment.Center
            txt.Dock = DockStyle.Fill
            txt.Margin = New Padding(1)
            txt.Multiline = False
            txt.Tag = tag
            txt.Enabled = Activo_bool
            crear_cuadro_herramienta = txt
        ElseIf id_cuadro_herramienta = 3 Then
            Dim dtp As New DateTimePicker
            dtp.Name = nombre
            dtp.Format = DateTimePickerFormat.Short
            dtp.Dock = DockStyle.Fill
            dtp.Tag = tag
            dtp.Enabled = Activo_bool
            crear_cuadro_herramienta = dtp
        ElseIf id_cuadro_herramienta = 4 Then
            Dim lb As New Label
            lb.Name = nombre
            lb.Text = texto
            lb.Dock = DockStyle.Fill
            lb.Margin = New Padding(1)
            lb.TextAlign = ContentAlignment.MiddleCenter
            lb.Tag = tag
            lb.Enabled = Activo_bool
            crear_cuadro_herramienta = lb
        ElseIf id_cuadro_herramienta = 5 Then
            Dim bt As New Button
            bt.Name = nombre
            bt.Text = texto
            bt.Tag = tag
            bt.Dock = DockStyle.Fill
            bt.Margin = New Padding(1)
            bt.FlatStyle = FlatStyle.Flat
            bt.FlatAppearance.MouseOverBackColor = Color.PaleGreen
            bt.FlatAppearance.BorderSize = 1
            bt.FlatAppearance.BorderColor = Color.DarkGray
            bt.BackColor = Color.Transparent
            bt.TextAlign = ContentAlignment.MiddleCenter
            bt.Enabled = Activo_bool
            crear_cuadro_herramienta = bt
        ElseIf id_cuadro_herramienta = 6 Then
            Dim ckb As New CheckBox
            ckb.Name = nombre
            ckb.Text = texto
            ckb.Dock = DockStyle.Fill
            ckb.Margin = New Padding(1)
            ckb.TextAlign = ContentAlignment.MiddleCenter
            ckb.Tag = tag
            ckb.Enabled = Activo_bool
            ckb.Checked = False
            crear_cuadro_herramienta = ckb
        ElseIf id_cuadro_herramienta = 7 Then
            Dim tls As New ToolStrip
            tls.Name = nombre
            tls.Dock = DockStyle.Fill
            tls.Margin = New Padding(1)
            tls.Tag = tag
            tls.Enabled = Activo_bool
            crear_cuadro_herramienta = tls
        ElseIf id_cuadro_herramienta = 8 Then
            Dim numero As New NumericUpDown
            numero.Name = nombre
            numero.Dock = DockStyle.Fill
            numero.Margin = New Padding(1)
            numero.Tag = tag
            numero.Enabled = Activo_bool
            ' Whole numbers from 0 to 100 only.
            numero.Maximum = 100
            numero.Minimum = 0
            numero.DecimalPlaces = 0
            crear_cuadro_herramienta = numero

        End If
    End Function
    ''' <summary>
    ''' Using MaxLength as the length makes the selection cover the whole text whatever its length.
    ''' </summary>
    Private Sub seleccionartexto_textbox(sender As TextBox, e As EventArgs)
        sender.SelectionStart = 0
        sender.SelectionLength = sender.MaxLength
    End Sub
    ''' <summary>
    ''' Reads the selected pages of the menu tab control and the central tab control, copies the
    ''' active tab's id and caption into ComboBox1 and Button2, then enables or disables the buttons
    ''' on the selected menu page.
    ''' </summary>
    Private Sub evento_click_tabcontrol_menu()
        'Identificación del tabcontrol del SC central
        Dim TC_inicio As New TabControl
        TC_inicio = seleccionar_tcinicio(spc_gestion_principal)


        'conexión para activar botones
        Dim conectar_webcptcn As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        'OBTENER LOS BOTONES VISIBLES DE LA PESTAÑA INICIO------------------
        'primero identificas el tag de la pestaña activa y luego iteras el tabcontrol del menú para identificar el tag, name y text del tabpage
        Dim tag_menu_principal As Integer = -1
        Dim tag_tab_inicio As Integer = -1
        Dim tp_activo As TabPage

        ' The tag is read from the selected page directly; the loop only decides whether to read
        ' it. If no page's TabIndex equals SelectedIndex, the tag stays -1.
        For Each tp As TabPage In TCmenus.TabPages
            With tp
                If .TabIndex = TCmenus.SelectedIndex Then
                    tag_menu_principal = TCmenus.TabPages(TCmenus.SelectedIndex).Tag
                End If
            End With
        Next

        For Each tp_activo In TC_inicio.TabPages
            With tp_activo
                If .TabIndex = TC_inicio.SelectedIndex Then
                    tag_tab_inicio = TC_inicio.TabPages(TC_inicio.SelectedIndex).Tag
                End If
            End With
        Next
        tp_activo = TC_inicio.SelectedTab
        ' Nothing is updated when the central tab control has no selected page.
        If tp_activo Is Nothing Then Exit Sub

        ' The page Name before the first '#' must be numeric or the conversion to Integer fails.
        Dim name_tabpage_activo As Integer = tp_activo.Name.Split("#")(0)
        Dim text_tabpage_activo As String = tp_activo.Text.Split("#")(0)


        'ACTUALIZAR DE LOS PARÁMETROS EN EL MODELO DE GESTIÓN ACTUAL
        ComboBox1.SelectedValue = name_tabpage_activo
        Button2.Text = text_tabpage_activo

        ' Wrapping the stored list in commas lets whole ids match, e.g. "3,7" becomes ",3,7," so
        ' tag 7 matches ",7," but tag 1 does not.
        Dim twm_botones_visibles As String = "," & conectar_webcptcn.consulta_string("SELECT tag_visibles FROM cptcn_menu_principal_form WHERE id_menu = " & tag_menu_principal, "tag_visibles") & ","

        ' A 0 in the list means buttons are shown for every tab; otherwise only the listed tab ids
        ' enable them.
        If twm_botones_visibles.Contains(",0,") Or twm_botones_visibles.Contains("," & tag_tab_inicio & ",") Then

            ' Only buttons inside TableLayoutPanels placed directly on the selected menu page are
            ' switched; buttons nested any deeper are left unchanged.
            For Each c As Control In TCmenus.TabPages(TCmenus.SelectedIndex).Controls

                If TypeOf c Is TableLayoutPanel Then
                    Dim ctlp As TableLayoutPanel = c
                    For Each c_b As Control In ctlp.Controls
                        If TypeOf c_b Is Button Then
                            Dim c_bt As Button = c_b
                            c_bt.Enabled = True
                        End If
                    Next
                End If
            Next
        Else
            For Each c As Control In TCmenus.TabPages(TCmenus.SelectedIndex).Controls

                If TypeOf c Is TableLayoutPanel Then
                    Dim ctlp As TableLayoutPanel = c
                    For Each c_b As Control In ctlp.Controls
                        If TypeOf c_b Is Button Then
                            Dim c_bt As Button = c_b
                            c_bt.Enabled = False
                        End If
                    Next
                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' Returns 1 when any page of the central tab control has exactly this caption, otherwise 0.
    ''' </summary>
    Private Function existe_pestaña(pestaña_text) As Integer

        existe_pestaña = 0
        'Identificación del tabcontrol del SC central
        Dim TC_inicio As New TabControl
        TC_inicio = seleccionar_tcinicio(spc_gestion_principal)

        'identificación de la pestaña seleccionada------------------------------

        Dim tab_activo As New TabPage
        tab_activo = seleccionar_tabpage_activo(TC_inicio)

        'VERIFICACIÓN DE LA EXISTENCIA DE LA PESTAÑA

        For Each tp As TabPage In TC_inicio.TabPages
            If tp.Text = pestaña_text Then
                existe_pestaña = 1

            End If
        Next

    End Function
    ''' <summary>
    ''' The new page and its split container both carry tag, and crear_panel_submenu_sin_tabpage
    ''' later compares the container's Tag before building. Panel1 starts collapsed until that panel
    ''' is built, and the container is returned so callers can fill it.
    ''' </summary>
    Public Function añadir_pestaña_tabcontrol(pestaña_text As String, pestaña_num As String, tag As Integer) As SplitContainer


        'Identificación del tabcontrol del SC central
        Dim TC_inicio As New TabControl
        TC_inicio = seleccionar_tcinicio(spc_gestion_principal)

        Dim nh_tab As New TabPage

        'CREAR LAS NUEVAS PESTAÑAS QUE SE REQUIERAN

        nh_tab.Name = pestaña_num
        nh_tab.Text = pestaña_text
        nh_tab.Tag = tag
        nh_tab.Visible = True
        TC_inicio.TabPages.Add(nh_tab)
        TC_inicio.SelectedIndex = nh_tab.TabIndex


        'CREACIÓN DE SPLITCONTAINER PARA CONTENER FILTROS E INFORMACION SOBRE DEMANDA
        Dim spc_TC As New SplitContainer
        ' The container takes the page's name so crear_panel_submenu_sin_tabpage can use the part
        ' before '#' as its filter and build child names from it.
        spc_TC.Name = nh_tab.Name
        spc_TC.Dock = DockStyle.Fill
        spc_TC.Tag = tag
        spc_TC.Panel1Collapsed = True
        nh_tab.Controls.Add(spc_TC)

        'devolvemos este splitcontainer para usarlo como splitcontainer
        Return spc_TC
    End Function
#End Region



End Class
