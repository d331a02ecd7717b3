' Builds the candidate filter panel and the result grids inside the form's SplitContainers.
' filtros_candidatos clears Panel1, reads the active filters through ConsultasCaptador and gives
' each one a row; botones_filtros_candidatos then fills each row with buttons read per filter.
' llenar_datagridview replaces Panel2's content with a grid bound to a DataTable, and formato_dtg
' attaches that grid's event handlers according to a numeric format code. A button's selection is
' kept in its BackColor and Tag: seleccionar_boton toggles PaleGreen with Tag 1, and
' reset_parametros clears those buttons and the other inputs it finds recursively through
' ObtenerControles.
Imports System.Net.Mail
Imports MySqlConnector

Imports Renci.SshNet

Partial Public Class SeleccionPersonal
    Inherits Form

    ''' <summary>
    ''' Replaces whatever Panel2 holds with a one-column layout whose first row holds a new grid for
    ''' dt and whose second row is a fixed 40-pixel strip left empty here.
    ''' </summary>
    Private Sub llenar_datagridview(dt As DataTable, spc As SplitContainer, nombre As String, formato As Integer)
        Dim spc_panel_count As Integer

        spc_panel_count = spc.Panel2.Controls.Count - 1
        ' Iterating from the last index down keeps the remaining indices valid while each control
        ' is removed.
        For i = spc_panel_count To 0 Step -1
            Dim uc = spc.Panel2.Controls(i)
            spc.Panel2.Controls.Remove(uc)
            ' Disposed after the current event, since Modificar_proceso still reads the old grid's rows.
            BeginInvoke(New MethodInvoker(AddressOf uc.Dispose))
        Next

        Dim tlp_ficha_personal As New TableLayoutPanel
        tlp_ficha_personal.Location = New Point(1, 1)
        tlp_ficha_personal.Name = "tlp_" & spc.Name
        tlp_ficha_personal.ColumnCount = 1
        tlp_ficha_personal.RowCount = 2
        tlp_ficha_personal.AutoSizeMode = AutoSizeMode.GrowAndShrink
        tlp_ficha_personal.AutoSize = AutoSize
        tlp_ficha_personal.Tag = spc.Tag

        For i2 = 0 To tlp_ficha_personal.RowCount - 1
            If i2 = 0 Then
                ' This is the only percent row, so it takes all height left after the 40-pixel
                ' row; with a 500-pixel panel the grid row gets 460.
                tlp_ficha_personal.RowStyles.Add(New RowStyle(SizeType.Percent, 1))
            Else
                tlp_ficha_personal.RowStyles.Add(New RowStyle(SizeType.Absolute, 40))
            End If
        Next

        tlp_ficha_personal.Dock = DockStyle.Fill

        spc.Panel2.Controls.Add(tlp_ficha_personal)

        Dim bs_data As New BindingSource With {
                .DataSource = dt
            }
        Dim dtg_datagridview_resultados As New DataGridView With {
                .Name = nombre,
                .Tag = spc.Tag
            }
        dtg_datagridview_resultados.BorderStyle = BorderStyle.Fixed3D
        dtg_datagridview_resultados.CellBorderStyle = DataGridViewCellBorderStyle.Raised

        For Each column As DataColumn In dt.Columns
            ' One auto-filter text column is created per DataTable column, with DataPropertyName
            ' set so the binding fills it by column name.
            Dim tb_column_resultados As New DataGridViewAutoFilter.DataGridViewAutoFilterTextBoxColumn With {
                    .DataPropertyName = column.ColumnName,
                    .Name = column.ColumnName,
                    .HeaderText = column.ColumnName
                }
            dtg_datagridview_resultados.Columns.AddRange(New DataGridViewColumn() {tb_column_resultados})
        Next
        ' Handlers are attached before DataSource is assigned, so the DataBindingComplete handler
        ' also runs for this first binding.
        formato_dtg(formato, dtg_datagridview_resultados)

        dtg_datagridview_resultados.DataSource = bs_data
        tlp_ficha_personal.Controls.Add(dtg_datagridview_resultados, 0, 0)
        dtg_datagridview_resultados.Dock = DockStyle.Fill

        dtg_datagridview_resultados.AllowUserToResizeColumns = True
        dtg_datagridview_resultados.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        ' Hides the blank new-row line at the bottom of the grid.
        dtg_datagridview_resultados.AllowUserToAddRows = False
    End Sub

    ''' <summary>
    ''' Opens Panel1 at a 375-pixel splitter, empties it, and lays out one row per filter that has
    ''' no f_eliminar, ordered by tipo_filtro_candidato.
    ''' </summary>
    Public Function filtros_candidatos(spc As SplitContainer) As SplitContainer
        Dim Splitcontainer_ As SplitContainer

        spc.Panel1Collapsed = False
        spc.SplitterDistance = 375

        Dim panel1_count As Integer

        panel1_count = spc.Panel1.Controls.Count - 1
        For i = panel1_count To 0 Step -1
            Dim uc = spc.Panel1.Controls(i)
            spc.Panel1.Controls.Remove(uc)
        Next

        Dim filtros As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dt As DataTable = filtros.consulta_datatable("SELECT * FROM cptcn_filtros_candidatos WHERE f_eliminar IS NULL ORDER BY tipo_filtro_candidato ASC")

        ' The filter row count sets both the layout's RowCount and its Tag.
        Dim columnas As Integer = dt.Rows.Count

        Dim tlp_ficha_personal As New TableLayoutPanel
        tlp_ficha_personal.Location = New Point(1, 1)
        tlp_ficha_personal.Name = "tlp_" & spc.Name
        tlp_ficha_personal.ColumnCount = 1
        tlp_ficha_personal.RowCount = columnas
        tlp_ficha_personal.AutoSizeMode = AutoSizeMode.GrowAndShrink
        tlp_ficha_personal.AutoSize = AutoSize
        tlp_ficha_personal.Tag = columnas

        For i2 = 0 To tlp_ficha_personal.RowCount - 1
            ' Each row gets an equal share of Panel1's height, rounded to an Integer; a 600-pixel
            ' panel with 4 filters gives rows of 150. With no filters the loop body never runs, so
            ' no division by zero occurs.
            Dim alto As Integer = spc.Panel1.Height / tlp_ficha_personal.RowCount
            tlp_ficha_personal.RowStyles.Add(New RowStyle(SizeType.Absolute, alto))
        Next

        tlp_ficha_personal.Dock = DockStyle.Fill

        spc.Panel1.Controls.Add(tlp_ficha_personal)

        ' Rows are filled only after the layout is added to Panel1.
        botones_filtros_candidatos(dt, tlp_ficha_personal)

        Return Splitcontainer_
    End Function

    ''' <summary>
    ''' For each filter row, runs one query for that filter's non-deleted buttons and builds a
    ''' one-row panel named after cod_filtro_candidato, with one column per button, placed in the
    ''' next row of tlp.
    ''' </summary>
    Public Function botones_filtros_candidatos(filtro As DataTable, tlp As TableLayoutPanel)

        Dim counter = 0
        Dim tipo_filtro As Object

        Dim filtros As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        For Each tipo_filtro In filtro.Rows
            Dim dt_botones As DataTable
            dt_botones = filtros.consulta_datatable("SELECT * FROM cptcn_filtros_candidatos_botones WHERE f_eliminar IS NULL AND id_filtro_candidato = " & tipo_filtro("id_filtro_candidato"))

            Dim tlp_filtro As New TableLayoutPanel
            tlp_filtro.Location = New Point(1, 1)
            tlp_filtro.Name = tipo_filtro("cod_filtro_candidato")
            tlp_filtro.ColumnCount = dt_botones.Rows.Count
            tlp_filtro.RowCount = 1
            tlp_filtro.AutoSizeMode = AutoSizeMode.GrowAndShrink
            tlp_filtro.AutoSize = AutoSize
            tlp_filtro.Tag = dt_botones.Rows.Count

            For i2 = 0 To tlp_filtro.ColumnCount - 1
                ' Column width is tlp's width split evenly; a 360-pixel tlp with 3 buttons gives
                ' 120-pixel columns. A filter with no buttons has ColumnCount 0, so this loop does
                ' not run.
                Dim ancho_ As Integer = tlp.Width / tlp_filtro.ColumnCount
                tlp_filtro.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, ancho_))
            Next

            tlp_filtro.Dock = DockStyle.Fill

            ' counter tracks the target row, so filter panels appear in the query's order.
            tlp.Controls.Add(tlp_filtro, 0, counter)
            counter = counter + 1

            ' The three types currently build their buttons the same way; a type outside 1 to 3
            ' leaves its panel empty.
            Select Case CInt(tipo_filtro("tipo_filtro_candidato"))
                Case 1
                    Dim a_editar = 0
                    For Each Boton In dt_botones.Rows
                        Dim boton_ As New Button
                        ' Each button is produced by crear_cuadro_herramienta from the row's
                        ' addhandler_editar, texto and tag_defecto fields, with the codes 5 and 1.
                        boton_ = crear_cuadro_herramienta(5, Boton("addhandler_editar"), Boton("texto"), Boton("tag_defecto"), 1)

                        AddHandler boton_.Click, AddressOf asignar_evento_dinamico_button_name
                        ' a_editar is the column index, so buttons are placed left to right in row
                        ' order.
                        tlp_filtro.Controls.Add(boton_, a_editar, 0)
                        a_editar = a_editar + 1
                    Next
                Case 2
                    Dim a_editar = 0
                    For Each Boton In dt_botones.Rows
                        Dim boton_ As New Button
                        boton_ = crear_cuadro_herramienta(5, Boton("addhandler_editar"), Boton("texto"), Boton("tag_defecto"), 1)

                        AddHandler boton_.Click, AddressOf asignar_evento_dinamico_button_name
                        tlp_filtro.Controls.Add(boton_, a_editar, 0)
                        a_editar = a_editar + 1
                    Next
                Case 3
                    Dim a_editar = 0
                    For Each Boton In dt_botones.Rows
                        Dim boton_ As New Button
                        boton_ = crear_cuadro_herramienta(5, Boton("addhandler_editar"), Boton("texto"), Boton("tag_defecto"), 1)

                        AddHandler boton_.Click, AddressOf asignar_evento_dinamico_button_name
                        tlp_filtro.Controls.Add(boton_, a_editar, 0)
                        a_editar = a_editar + 1
                    Next
            End Select
        Next
    End Function

    Private Sub evento_gotfocus_tabpage()

    End Sub

    ''' <summary>
    ''' Maps a format code to the grid's event handlers; codes 1 to 8 are handled and any other code
    ''' attaches nothing.
    ''' </summary>
    Public Sub formato_dtg(id_ As Integer, dtg As DataGridView)
        Select Case id_
            Case 1
                AddHandler dtg.CellDoubleClick, AddressOf configurar_proyecto
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_solo_alternar_color_filas
            Case 2
                AddHandler dtg.CellDoubleClick, AddressOf configurar_proyecto
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_procesos_individuales
            Case 3
                AddHandler dtg.CellDoubleClick, AddressOf ficha_individual
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_procesos_individuales

            Case 4
                AddHandler dtg.CellDoubleClick, AddressOf ficha_individual
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_candidatos

            Case 5
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_solo_alternar_color_filas
            Case 6
                AddHandler dtg.CellDoubleClick, AddressOf dobleclick_historico_conversaciones
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_solo_alternar_color_filas
            Case 7
                AddHandler dtg.CellDoubleClick, AddressOf ficha_individual
                AddHandler dtg.CellMouseClick, AddressOf rightbutton_menu_candidatos
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_candidatos
            Case 8
                ' The handler delegate keeps this Formatos_dtg instance alive for as long as the
                ' grid raises the event.
                Dim formato_cliente As New Formatos_dtg(_permisos, _auth_id)
                AddHandler dtg.DataBindingComplete, AddressOf formato_cliente.dgv_proyecto_captacion_DataBindingComplete

        End Select
    End Sub

    ''' <summary>
    ''' Depth-first search that adds a matching control before the matches among its own children,
    ''' so all nested descendants of type T are returned.
    ''' </summary>
    Public Function ObtenerControles(Of T As Control)(ByVal contenedor As Control) As List(Of T)
        Dim controlesT As New List(Of T)

        For Each control As Control In contenedor.Controls

            If TypeOf control Is T Then
                controlesT.Add(DirectCast(control, T))
            End If

            'Buscar de manera recursiva en los controles secundarios
            controlesT.AddRange(ObtenerControles(Of T)(control))
        Next

        Return controlesT
    End Function

    ''' <summary>
    ''' Builds an "Añadir a proceso" context menu for a right click on a data row, after checking
    ''' the "Generar estructura" permission.
    ''' </summary>
    Public Sub rightbutton_menu_candidatos(sender As DataGridView, e As DataGridViewCellMouseEventArgs)
        Dim leeringcode = "Generar estructura"
        ' RowIndex is -1 on the column header, so header clicks and non-right buttons return
        ' before any permission lookup.
        If e.Button <> MouseButtons.Right OrElse e.RowIndex < 0 Then Exit Sub
        Dim panelconfig As New Panel_Inicio
        ' Permissions are reloaded on each right click on a row, before the menu is built.
        _permisos_cptcn = panelconfig.recuperar_permisos_cptcn(_auth_id)

        If Not _permisos_cptcn.Contains(leeringcode) Then
            MsgBox("No tiene acceso a " & leeringcode)
            Exit Sub
        End If


        If e.Button = MouseButtons.Right AndAlso e.RowIndex >= 0 Then
            ' The clicked row's nombre and codigo cells are stored in form fields, so the grid
            ' must have columns with those names.
            nombre_empleado_estructura = sender.Rows(e.RowIndex).Cells("nombre").Value
            cod_empleado_estructura = sender.Rows(e.RowIndex).Cells("codigo").Value

            Dim aceptar_menus As New ContextMenuStrip
            ' Disposal is queued with BeginInvoke so the menu is not disposed while its own Closed
            ' event is still running.
            AddHandler aceptar_menus.Closed, Sub() BeginInvoke(New MethodInvoker(AddressOf aceptar_menus.Dispose))
            Dim tipo_documento_item As New ToolStripMenuItem
            tipo_documento_item.Text = "Añadir a proceso"

            AddHandler tipo_documento_item.Click, AddressOf añadir_nodo_empleado

            aceptar_menus.Items.Add(tipo_documento_item)
            Dim cellRectangle As Rectangle = sender.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)

            Dim cellLocation = cellRectangle.Location
            Dim x1 = cellLocation.X
            Dim y1 = cellLocation.Y
            ' The menu's x is fixed at 240 and its y follows the cell; a grid at Y 10 and a cell
            ' top of 100 give y 55.
            aceptar_menus.Show(sender, New Point(240, sender.Location.Y + y1 - 55))
            cellRectangle = Nothing
            y1 = 0
            x1 = 0


        End If
    End Sub

#Region "Plantilla para Reset de parametros"

    Public Sub limpiar_parametros_editar(sender As Button, e As EventArgs)
        reset_parametros("editar")

    End Sub
    Public Sub limpiar_parametros_crear_panel(sender As Button, e As EventArgs)
        reset_parametros("crear_panel")

    End Sub

    ''' <summary>
    ''' Works on Panel1 of the split container returned by seleccinar_splitcontainer_activo.
    ''' </summary>
    Private Sub reset_parametros(panel As String)

        Dim spc As New SplitContainer
        spc = seleccinar_splitcontainer_activo()

        For Each boton In ObtenerControles(Of Button)(spc.Panel1)
            ' A DBNull Tag is skipped before the "1" comparison.
            If IsDBNull(boton.Tag) Then
                Continue For
            End If
            ' Only buttons marked selected by seleccionar_boton (Tag 1) lose their green back
            ' color and get Tag 0.
            If boton.Tag = "1" Then
                boton.BackColor = SystemColors.Control
                boton.Tag = 0
            End If
        Next

        For Each ComboBox In ObtenerControles(Of ComboBox)(spc.Panel1)
            ComboBox.SelectedIndex = -1
        Next

        For Each TextBox In ObtenerControles(Of TextBox)(spc.Panel1)
            TextBox.Text = ""
        Next

        For Each DateTimePicker In ObtenerControles(Of DateTimePicker)(spc.Panel1)
            ' Pickers go back to the current date and time rather than to a fixed date.
            DateTimePicker.Value = Now
        Next

        For Each CheckBox In ObtenerControles(Of CheckBox)(spc.Panel1)
            CheckBox.Checked = False
        Next


    End Sub

#End Region

    ''' <summary>
    ''' Clears the old binding and members before binding dt, which must have nombre and codigo
    ''' columns for display and value.
    ''' </summary>
    Public Function cargar_combobox(cb As ComboBox, dt As DataTable)


        cb.DataSource = Nothing
        cb.ValueMember = Nothing
        cb.DisplayMember = Nothing
        cb.SelectedValue = Nothing
        cb.Text = Nothing

        cb.DataSource = dt

        cb.DisplayMember = "nombre"
        cb.ValueMember = "codigo"


    End Function

    ''' <summary>
    ''' A left click toggles selection, read from the back color: PaleGreen with Tag 1 means
    ''' selected, and reset_parametros clears it. Any other mouse button only shows a message.
    ''' </summary>
    Public Sub seleccionar_boton(sender As Button, e As MouseEventArgs)

        If e.Button = MouseButtons.Left Then
            If sender.BackColor = Color.PaleGreen Then
                sender.BackColor = SystemColors.Control
                sender.Tag = 0
            Else
                sender.BackColor = Color.PaleGreen
                sender.Tag = 1
            End If

        Else
            MsgBox("añadir caracteristica")
        End If

    End Sub


End Class
