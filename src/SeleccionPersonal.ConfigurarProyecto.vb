' Builds the "Procesos" tab for a selection process chosen in a grid, plus the panels and grids
' that tabs of this form show. configurar_proyecto first checks the user's permission. On a new
' tab it fills the left side with one group of buttons per configured structure row and a checkbox
' tree that accepts drags. The right side gets a paged candidate grid above an embedded candidate
' panel. tlp_elemento_secundario and tlp_elemento_ficha_individual build titled panels around
' grids from crear_datagridview. actualizar_elemento_ficha_individual later finds a "tlpfi_" panel
' by name on the active tab and rebinds its grids.
Imports Renci.SshNet
Imports DataGridViewAutoFilter
Imports MySqlConnector
Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens or focuses the tab for the process in the clicked row of sender. Column 0 of that row
    ''' must hold the numeric process id and column 1 its name. Nothing is built if the user lacks
    ''' the "Procesos" permission.
    ''' </summary>
    Public Sub configurar_proyecto(sender As DataGridView, e As DataGridViewCellEventArgs)
        Dim texto_boton As String = "Procesos"
        Dim pnl_inicio As New Panel_Inicio
        ' Permissions are reloaded on every call and also stored in _permisos_cptcn, which is
        ' later handed to the candidate panel.
        _permisos_cptcn = pnl_inicio.recuperar_permisos_cptcn(_auth_id)
        If Not _permisos_cptcn.Contains(texto_boton) Then
            MsgBox("No tiene acceso a " + texto_boton)
            Exit Sub
        End If
        Dim formatos As New Formatos_dtg(_permisos, _auth_id)
        Dim tc_gestion_seleccionado As New TabControl
        tc_gestion_seleccionado = seleccionar_tcinicio(spc_gestion_principal)
        Dim dtg_principal As DataGridView = sender
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' Each row of this table, taken in orden, becomes one group box row of the left layout, so
        ' the row count also sets the layout's RowCount.
        Dim dt_tabla_configurar_seleccion As DataTable = consulta.consulta_datatable("SELECT * FROM cptcn_2_configurar_estructura ORDER BY orden")
        Dim filas_consulta As Integer = dt_tabla_configurar_seleccion.Rows.Count
        Dim order As Integer = 1
        Dim proceso_seleccion As String = dtg_principal.Rows(e.RowIndex).Cells(1).Value
        Dim id_proceso_seleccion As Integer = dtg_principal.Rows(e.RowIndex).Cells(0).Value
        Dim texto_tag As String = consulta.Gettag_texto(order)
        ' For a process named "P" with id 42, the caption is "P#" + the tag text + " (42)" and the
        ' tag is "42#1". This caption is also how an already open tab is found again.
        Dim text_tabpage As String = proceso_seleccion + "#" + texto_tag + " (" + id_proceso_seleccion.ToString + ")"
        Dim tag_tabpage = id_proceso_seleccion.ToString + "#" + order.ToString
        Dim existencia_tp = existe_pestaña(text_tabpage)
        Dim sc_tabpage As New SplitContainer
        ' A result of 0 means no tab with this caption exists yet, so the whole layout is built.
        ' Otherwise the existing tab is only selected.
        If existencia_tp = 0 Then
            sc_tabpage = añadir_pestaña_tabcontrol(text_tabpage, tag_tabpage, order)
            sc_tabpage.Panel1Collapsed = False
            ' Splits the tab in half, with structure and tree on the left and candidates on the
            ' right.
            sc_tabpage.SplitterDistance = sc_tabpage.Parent.Width / 2
            Dim tlp_gestion_1 As New TableLayoutPanel
            tlp_gestion_1.Name = "tlp1_" + sc_tabpage.Name
            tlp_gestion_1.ColumnCount = 2
            tlp_gestion_1.RowCount = filas_consulta
            tlp_gestion_1.AutoSizeMode = AutoSizeMode.GrowAndShrink
            tlp_gestion_1.AutoSize = AutoSize
            ' Percent column styles are relative weights, so 0.6 and 0.4 give a 60/40 split
            ' between the groups and the tree.
            For i As Integer = 0 To tlp_gestion_1.ColumnCount - 1
                If i = 0 Then
                    tlp_gestion_1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.6))
                Else
                    tlp_gestion_1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.4))
                End If
            Next
            tlp_gestion_1.Dock = DockStyle.Fill
            sc_tabpage.Panel1.Controls.Add(tlp_gestion_1)
            ' Kept so that restaurar_estructura can put the structure back after a secondary panel replaced it.
            sc_tabpage.Panel1.Tag = tlp_gestion_1
            Dim contador_grupobox As Integer = 0
            For Each row_conf In dt_tabla_configurar_seleccion.Rows
                Dim gbx_grupo As New GroupBox
                gbx_grupo.Name = row_conf("cod_configurar_estructura")
                gbx_grupo.Text = row_conf("tag_texto")
                ' The tag "table@field" records the source table and id column of the group, e.g.
                ' "tbl@id_x", in one string for later handlers.
                gbx_grupo.Tag = row_conf("tabla_configurar_estructura") & "@" & row_conf("campo_id")
                gbx_grupo.Dock = DockStyle.Fill
                gbx_grupo.Font = New Font(gbx_grupo.Font, FontStyle.Bold)
                tlp_gestion_1.Controls.Add(gbx_grupo, 0, contador_grupobox)
                ' Adds exactly one RowStyle per group, at the group's own index. An ancho_groupbox
                ' of 30 gives a weight of 0.3.
                For i As Integer = 0 To tlp_gestion_1.RowCount - 1
                    If i = contador_grupobox Then
                        tlp_gestion_1.RowStyles.Add(New RowStyle(SizeType.Percent, row_conf("ancho_groupbox") / 100))
                    End If
                Next
                contador_grupobox += 1
                Dim dt_datatable As New DataTable
                ' For type 2 the process filter text is followed directly by the numeric process
                ' id, so that text must end where the id completes the condition. Other types list
                ' every undeleted value, grouped by code.
                If row_conf("tipo_secundario") = 2 Then
                    dt_datatable = consulta.consulta_datatable("SELECT " & row_conf("campo_id") & ", " & row_conf("campo_cod") & " FROM " & row_conf("tabla_configurar_estructura") & " WHERE f_eliminar IS NULL " & row_conf("texto_filtro_proceso") & "" & id_proceso_seleccion)
                Else
                    dt_datatable = consulta.consulta_datatable("SELECT " & row_conf("campo_id") & ", " & row_conf("campo_cod") & " FROM " & row_conf("tabla_configurar_estructura") & " WHERE f_eliminar IS NULL GROUP BY " & row_conf("campo_cod"))
                End If

                Dim tlp_gestion_select As New TableLayoutPanel
                tlp_gestion_select.AutoScroll = True
                tlp_gestion_select.Name = row_conf("tag_texto")
                tlp_gestion_select.ColumnCount = 4
                ' Rounds up to whole rows of four buttons. With 10 values, 10 Mod 4 = 2, so 10 \ 4
                ' + 1 = 3 rows, and an empty list gives 0 rows.
                tlp_gestion_select.RowCount = IIf(dt_datatable.Rows.Count Mod 4 <> 0, dt_datatable.Rows.Count \ 4 + 1, dt_datatable.Rows.Count \ 4)

                For i As Integer = 0 To tlp_gestion_select.ColumnCount - 1
                    ' Every column gets the same weight of 4, so the four columns each take a
                    ' quarter of the width.
                    tlp_gestion_select.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, tlp_gestion_select.ColumnCount))
                Next
                For i As Integer = 0 To tlp_gestion_select.RowCount - 1
                    tlp_gestion_select.RowStyles.Add(New RowStyle(SizeType.Absolute, 25))
                Next
                tlp_gestion_select.Dock = DockStyle.Fill
                tlp_gestion_select.AutoScroll = True
                Dim contador_filas_groupobox As Integer = 0
                Dim contador_columnas_groupbox As Integer = 0
                For Each row_datatable In dt_datatable.Rows
                    Dim bt_herramienta As New Button
                    ' Each value becomes a button carrying its id and code, and the structure
                    ' row's id_configurar_estructura is passed along with them. Its MouseDown is
                    ' handled by seleccionar_boton_estructura.
                    bt_herramienta = crear_cuadro_herramienta(5, row_datatable(row_conf("campo_id")), row_datatable(row_conf("campo_cod")), row_conf("id_configurar_estructura"), 1)
                    bt_herramienta.Dock = DockStyle.Fill
                    AddHandler bt_herramienta.MouseDown, AddressOf seleccionar_boton_estructura
                    Dim toolTipEstructura As New System.Windows.Forms.ToolTip()
                    toolTipEstructura.SetToolTip(bt_herramienta, row_datatable(row_conf("campo_cod")))
                    tlp_gestion_select.Controls.Add(bt_herramienta, contador_columnas_groupbox, contador_filas_groupobox)
                    ' Buttons fill left to right. After the fourth column (index 3), the next
                    ' button starts column 0 of the next row.
                    If contador_columnas_groupbox >= 3 Then
                        contador_columnas_groupbox = 0
                        contador_filas_groupobox += 1
                    Else
                        contador_columnas_groupbox += 1
                    End If
                Next
                gbx_grupo.Controls.Add(tlp_gestion_select)
                ' The group caption stays bold while its contents go back to the regular weight of
                ' the parent font.
                For Each gbx As Control In gbx_grupo.Controls
                    gbx.Font = New Font(gbx_grupo.Parent.Font, FontStyle.Regular)
                Next
            Next
            Dim tvw_asignacion As New TreeView
            ' The tree is named after the process id.
            tvw_asignacion.Name = id_proceso_seleccion
            tvw_asignacion.Dock = DockStyle.Fill
            tvw_asignacion.AllowDrop = True
            AddHandler tvw_asignacion.ItemDrag, AddressOf trw_ItemDrag
            AddHandler tvw_asignacion.DragEnter, AddressOf trw_DragEnter
            AddHandler tvw_asignacion.DragOver, AddressOf trw_DragOver
            AddHandler tvw_asignacion.DragDrop, AddressOf trw_DragDrop
            AddHandler tvw_asignacion.NodeMouseClick, AddressOf rightbutton_treeview
            ' A click on an employee node fills the search box of the candidate panel below.
            AddHandler tvw_asignacion.NodeMouseClick, AddressOf ver_datos_empleado
            ' Ticked nodes are the ones the listing, leave and delete actions work on.
            tvw_asignacion.CheckBoxes = True
            ' The tree spans every group row in the right column, so it runs the full height
            ' beside the groups.
            tlp_gestion_1.SetRowSpan(tvw_asignacion, tlp_gestion_1.RowCount)
            tlp_gestion_1.Controls.Add(tvw_asignacion, 1, 0)
            ' Called only after the tree has been added to the layout.
            CrearNodoPadre()
            Dim dt_seleccion_candidato As New DataTable
            dt_seleccion_candidato = consulta.consulta_datatable(consulta.consulta_candidatos)
            Dim columna_filtro As Integer = 3
            ' Column 3 of the candidate table is passed as the paging control's filter column.
            Dim dtg_principal_paginado As New dgv_paginado(dt_seleccion_candidato, columna_filtro, 1)
            dtg_principal_paginado.Width = sc_tabpage.Panel2.Width - 2
            dtg_principal_paginado.Height = sc_tabpage.Panel2.Height - 2
            dtg_principal_paginado.Location = New System.Drawing.Point(1, 1)
            dtg_principal_paginado.Dock = DockStyle.Fill
            ' The grid inside the paging control sits in a TableLayoutPanel, so it is searched for
            ' there to apply format 7.
            For Each control_dtg As Control In dtg_principal_paginado.Controls
                If TypeOf control_dtg Is TableLayoutPanel Then
                    Dim tlp_dtg As TableLayoutPanel = control_dtg
                    For Each control_dtg_principal As Control In tlp_dtg.Controls
                        If TypeOf control_dtg_principal Is DataGridView Then
                            Dim dgv_principal As DataGridView = control_dtg_principal
                            formato_dtg(7, dgv_principal)
                        End If
                    Next
                End If
            Next


            sc_tabpage.Panel2.Controls.Add(dtg_principal_paginado)

            ' The candidate panel of the process sits under the candidate grid; ver_datos_empleado
            ' looks for it in Panel2 and its Load reads the process from the active tab.
            Dim frm_candidato As New empleados_para_proceso
            frm_candidato.TopLevel = False
            frm_candidato.FormBorderStyle = FormBorderStyle.None
            frm_candidato._auth_id = _auth_id
            frm_candidato._permisos = _permisos
            frm_candidato._permisos_cptcn = _permisos_cptcn
            frm_candidato.id_asunto_ = id_asunto_
            frm_candidato.id_cliente_ = id_cliente_
            frm_candidato.formllamador = Me
            frm_candidato.Dock = DockStyle.Bottom
            frm_candidato.Height = sc_tabpage.Panel2.Height / 2
            sc_tabpage.Panel2.Controls.Add(frm_candidato)
            frm_candidato.Show()
            ' Docked controls are laid out from the back of the z-order. Bringing the Fill grid to
            ' the front makes it take only the space left above the bottom-docked candidate panel.
            dtg_principal_paginado.BringToFront()
        Else
            ' An open tab whose caption matches is selected instead of building a second one.
            For Each tp_tabcontrol As TabPage In tc_gestion_seleccionado.TabPages
                If tp_tabcontrol.Text = text_tabpage Then
                    tc_gestion_seleccionado.SelectedTab = tp_tabcontrol
                    If sc_tabpage.Panel1Collapsed = True Then
                        Exit Sub
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the rows for one secondary element of a process, running the SQL chosen by the
    ''' element id in the Select Case.
    ''' </summary>
    Public Function dt_elemento_secundario(id_elemento_secundario As Integer, id_proceso_seleccion As Integer) As DataTable
        Dim dt_resultado_secundario As New DataTable
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim filtro_bajas As String = consulta.bajas_definitivas
        Dim tabla_elemento_secundario As DataTable = consulta.consulta_datatable("SELECT * FROM cptcn_elementos_secundarios WHERE id_elemento_secundario = " & id_elemento_secundario)
        Dim tabla_elemento_secundario_a_ejecutar As String
        ' If several rows match, the last one read sets the table name.
        For Each el In tabla_elemento_secundario.Rows
            tabla_elemento_secundario_a_ejecutar = el("tabla_caracteristicas")
        Next
        Dim consulta_sql_elemento_secundario As String = ""
        Select Case id_elemento_secundario
            Case 1 'Candidatos
                consulta_sql_elemento_secundario = ""
            Case 2 'Estudios Cursados
            Case 3 'Duracion de la Consultoria
            Case 4 'Actividades clave
            Case 5 'Lugar de desempeño de funcion
            Case 6 'NIF
            Case 7 'Funciones de Departamento
            Case 8 'Funciones Basicas
            Case 9 'Personal a su cargo
            Case 10 'Gestión por proyectos
            Case 11 'Gestion de presupuesto
            Case 12 'Otro Personal relevante en la parte orgánica
            Case 13 'Actividades dentro de la organización
        End Select

        dt_resultado_secundario = consulta.consulta_datatable(consulta_sql_elemento_secundario)
        Return dt_resultado_secundario
    End Function

    ''' <summary>
    ''' Builds a 2x2 panel for one secondary element. Row 0 holds a title button and an "Ampliar"
    ''' button, and row 1 holds a grid of the element's data across both columns. The panel is named
    ''' "tlpsec_" plus nombre.
    ''' </summary>
    Public Function tlp_elemento_secundario(nombre As String, id_elemento_secundario As Integer, id_proceso_seleccion As Integer, texto As String) As TableLayoutPanel
        Dim tlp_elemento_nuevo As New TableLayoutPanel
        tlp_elemento_nuevo.Name = "tlpsec_" & nombre
        tlp_elemento_nuevo.ColumnCount = 2
        tlp_elemento_nuevo.RowCount = 2
        tlp_elemento_nuevo.AutoSizeMode = AutoSizeMode.GrowAndShrink
        tlp_elemento_nuevo.AutoSize = AutoSize
        For i As Integer = 0 To tlp_elemento_nuevo.ColumnCount - 1
            If i = 0 Then
                ' Weights 0.75 and 0.25 give the title button three quarters of the width.
                tlp_elemento_nuevo.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.75))
            Else
                tlp_elemento_nuevo.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.25))
            End If
        Next
        For i As Integer = 0 To tlp_elemento_nuevo.RowCount - 1
            If i = 0 Then
                ' The header row is fixed at 25 pixels and the second row takes the remaining
                ' height.
                tlp_elemento_nuevo.RowStyles.Add(New RowStyle(SizeType.Absolute, 25))
            Else
                tlp_elemento_nuevo.RowStyles.Add(New RowStyle(SizeType.Percent, 1))
            End If

        Next
        tlp_elemento_nuevo.Dock = DockStyle.Fill
        Dim bt_titulo As New Button
        ' Clicking the title is handled by asignar_evento_dinamico_button_name. The Ampliar button
        ' gets the fixed name "bt_ampliar_" plus nombre, so each element's button can be told
        ' apart.
        bt_titulo = crear_cuadro_herramienta(5, nombre, texto, id_elemento_secundario, 1)
        tlp_elemento_nuevo.Controls.Add(bt_titulo, 0, 0)
        AddHandler bt_titulo.Click, AddressOf asignar_evento_dinamico_button_name
        Dim bt_ampliar As New Button
        bt_ampliar = crear_cuadro_herramienta(5, "bt_ampliar_" & nombre, "Ampliar", 1, 1)
        tlp_elemento_nuevo.Controls.Add(bt_ampliar, 1, 0)
        AddHandler bt_ampliar.Click, AddressOf ampliar_elemento_secundario

        Dim dtg_elemento_secundario As New DataGridView
        Dim dt_elemento_secundario As New DataTable
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Select Case id_elemento_secundario
            Case 1
                Dim dt_caracteristicas_de_proceso_seleccion As New DataTable
                ' Element 1 loads all process characteristics with argument 1. The DataView then
                ' keeps only the rows of this process, and ToTable turns them into a new table for
                ' the grid.
                dt_caracteristicas_de_proceso_seleccion = consulta.consulta_datatable(consulta.wm_caracteristicas_de_proceso_seleccion(1))
                Dim dv_caracteristicas_de_proceso_seleccion = New DataView(dt_caracteristicas_de_proceso_seleccion)
                dv_caracteristicas_de_proceso_seleccion.RowFilter = "id_proceso_seleccion = " & id_proceso_seleccion
                dt_elemento_secundario = dv_caracteristicas_de_proceso_seleccion.ToTable
            Case 2 'Estudios Cursados
                ' Elements 2 and 5 are fetched directly for this process with a trailing 0
                ' argument.
                dt_elemento_secundario = consulta.consulta_datatable(consulta.datos_proceso_seleccion_secundarios_sin_caracteristicas(id_elemento_secundario, id_proceso_seleccion, 0))
            Case 5 'Lugar Desempeño Funcion
                dt_elemento_secundario = consulta.consulta_datatable(consulta.datos_proceso_seleccion_secundarios_sin_caracteristicas(id_elemento_secundario, id_proceso_seleccion, 0))
            Case Else
                ' Any other element id shows its own definition row from
                ' cptcn_elementos_secundarios instead of process data.
                dt_elemento_secundario = consulta.consulta_datatable("SELECT * FROM cptcn_elementos_secundarios WHERE id_elemento_secundario = " & id_elemento_secundario)
        End Select
        ' The grid uses format 5 and carries the element id as its Tag.
        dtg_elemento_secundario = crear_datagridview(dt_elemento_secundario, "dtg_" & texto, 5, id_elemento_secundario)
        tlp_elemento_nuevo.Controls.Add(dtg_elemento_secundario, 0, 1)
        tlp_elemento_nuevo.SetColumnSpan(dtg_elemento_secundario, 2)
        Return tlp_elemento_nuevo
    End Function

    ''' <summary>
    ''' Builds a panel for one individual-record element whose grid fills both rows and columns. Its
    ''' data comes from the SQL text in consulta, shaped by format formato_dtg. The name "tlpfi_"
    ''' plus nombre is what actualizar_elemento_ficha_individual matches against, so nombre must be
    ''' the element's cod_elemento_ficha_individual for a later refresh to find it.
    ''' </summary>
    Public Function tlp_elemento_ficha_individual(nombre As String, id_elemento_ficha_individual As Integer, texto As String, consulta As String, addhandler_button As String, formato_button As Integer, addhandler_dtg As String, formato_dtg As Integer) As TableLayoutPanel
        Dim tlp_elemento_nuevo As New TableLayoutPanel
        tlp_elemento_nuevo.Name = "tlpfi_" & nombre
        tlp_elemento_nuevo.ColumnCount = 2
        tlp_elemento_nuevo.RowCount = 2
        tlp_elemento_nuevo.AutoSizeMode = AutoSizeMode.GrowAndShrink
        tlp_elemento_nuevo.AutoSize = AutoSize
        For i As Integer = 0 To tlp_elemento_nuevo.ColumnCount - 1
            If i = 0 Then
                tlp_elemento_nuevo.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.75))
            Else
                tlp_elemento_nuevo.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.25))
            End If
        Next
        For i As Integer = 0 To tlp_elemento_nuevo.RowCount - 1
            If i = 0 Then
                tlp_elemento_nuevo.RowStyles.Add(New RowStyle(SizeType.Absolute, 25))
            Else
                tlp_elemento_nuevo.RowStyles.Add(New RowStyle(SizeType.Percent, 1))
            End If
        Next
        tlp_elemento_nuevo.Dock = DockStyle.Fill
        Dim dtg_elemento_secundario As New DataGridView
        Dim dt_elemento As New DataTable
        Dim consulta_captador As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        dt_elemento = consulta_captador.consulta_datatable(consulta)
        ' The grid's Tag holds the element id, and its name is "dtg_" plus texto.
        dtg_elemento_secundario = crear_datagridview(dt_elemento, "dtg_" & texto, formato_dtg, id_elemento_ficha_individual)
        tlp_elemento_nuevo.Controls.Add(dtg_elemento_secundario, 0, 0)
        tlp_elemento_nuevo.SetColumnSpan(dtg_elemento_secundario, 2)
        tlp_elemento_nuevo.SetRowSpan(dtg_elemento_secundario, 2)
        Return tlp_elemento_nuevo
    End Function

    ''' <summary>
    ''' Reruns the stored query of one individual-record element and rebinds the grids in that
    ''' element's panel on the active tab.
    ''' </summary>
    Public Sub actualizar_elemento_ficha_individual(id_elemento_ficha_individual As Integer)
        Dim consulta_captador As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dt_elemento_tabpage As New DataTable
        Dim cod_elemento_tabpage As String = ""
        Dim consulta_tabpage As String = ""
        dt_elemento_tabpage = consulta_captador.consulta_datatable("SELECT * FROM cptcn_elementos_ficha_individual WHERE id_elemento_ficha_individual = " & id_elemento_ficha_individual)
        ' The code and the query text come from the element's row. If several rows match, the last
        ' one wins, and if none match both stay empty.
        For Each row_elemento In dt_elemento_tabpage.Rows
            cod_elemento_tabpage = row_elemento("cod_elemento_ficha_individual")
            consulta_tabpage = row_elemento("consulta")
        Next
        Dim tc_gestion_seleccionado As New TabControl
        tc_gestion_seleccionado = seleccionar_tcinicio(spc_gestion_principal)
        Dim tp_activo_tabcontrol As New TabPage
        tp_activo_tabcontrol = seleccionar_tabpage_activo(tc_gestion_seleccionado)
        Dim tlp_tabpage_selected As New TableLayoutPanel
        For Each control In ObtenerControles(Of TableLayoutPanel)(tp_activo_tabcontrol)
            ' The panel is matched by name. If no panel matches, tlp_tabpage_selected stays the
            ' fresh empty panel created above, which holds no grid to rebind.
            If control.Name = "tlpfi_" & cod_elemento_tabpage Then
                tlp_tabpage_selected = control
            End If
        Next
        Dim dtg_elemento_tabpage As New DataTable
        ' Every occurrence of the literal word "replace" in the stored query is swapped for the
        ' Name of the active tab page before it runs.
        dtg_elemento_tabpage = consulta_captador.consulta_datatable(consulta_tabpage.ToString.Replace("replace", tp_activo_tabcontrol.Name))
        Dim bs_elemento_tabpage As New BindingSource
        ' Every grid found in the panel gets the same BindingSource over the new rows, replacing
        ' its previous data source.
        bs_elemento_tabpage.DataSource = dtg_elemento_tabpage
        For Each ctl As Control In ObtenerControles(Of DataGridView)(tlp_tabpage_selected)
            Dim dtg As New DataGridView
            dtg = ctl
            dtg.DataSource = bs_elemento_tabpage
        Next
    End Sub
    ''' <summary>
    ''' Creates a filled, read-only-row-count grid bound to a copy of dt. Each column is an
    ''' auto-filter text column named after its data column, and the grid has the given name, format
    ''' code and Tag.
    ''' </summary>
    Public Function crear_datagridview(dt As DataTable, nombre As String, formato As Integer, tag As Integer) As DataGridView
        Dim bs As New BindingSource
        Dim dt_databasesource As New DataTable
        ' Binding a copy keeps sorting and filtering in the grid from touching the caller's table.
        dt_databasesource = dt.Copy
        bs.DataSource = dt_databasesource
        Dim dgv As New DataGridView
        dgv.Name = nombre
        dgv.Tag = tag
        dgv.BorderStyle = BorderStyle.Fixed3D
        dgv.CellBorderStyle = DataGridViewCellBorderStyle.Raised
        For Each columns As DataColumn In dt_databasesource.Columns
            ' Each column is an auto-filter text column whose DataPropertyName matches the data
            ' column, so its header offers filtering and the binding fills it by name.
            Dim col As New DataGridViewAutoFilter.DataGridViewAutoFilterTextBoxColumn
            col.DataPropertyName = columns.ColumnName
            col.Name = columns.ColumnName
            col.HeaderText = columns.ColumnName
            dgv.Columns.AddRange(col)
        Next
        ' Formatting is applied while the grid has its columns but before it gets data.
        formato_dtg(formato, dgv)
        dgv.DataSource = bs
        dgv.Dock = DockStyle.Fill
        dgv.AllowUserToResizeColumns = True
        dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        ' Hides the blank new-row line, so users cannot add rows from the grid.
        dgv.AllowUserToAddRows = False
        Return dgv
    End Function

End Class
