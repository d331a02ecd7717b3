' Handlers that toggle an enlarged cell inside nested TableLayoutPanels, rebind the secondary
' grids of the active process to fresh query results, and open tabs that hold paged grids. Tabs
' follow a "label#tag" convention: the part of a tab's Name before '#' is a numeric id and the
' part of its Text before '#' is a label, and both are split on '#' to recover them. The refresh
' and submenu handlers first get the current TabControl through seleccionar_tcinicio and the
' active SplitContainer through seleccinar_splitcontainer_activo, then walk their child controls.
' Grid data comes from ConsultasCaptador queries, and each secondary grid's Tag chooses its query
' through actualizar_consultas_secundarios.
Imports System.Security.Permissions
Imports System.Drawing.Drawing2D
Imports MySqlConnector
Imports System.Net.Security

Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

#Region "MAESTROS"

    ''' <summary>
    ''' Toggles the button's cell between an enlarged layout and an even layout. The button sits in
    ''' a TableLayoutPanel that is itself a cell of an outer TableLayoutPanel, and only the outer
    ''' panel's styles change. The button's Text ("Ampliar" or "Restaurar") records the current
    ''' state, so a button with any other text does nothing.
    ''' </summary>
    Sub ampliar_elemento_secundario(sender As Button, e As MouseEventArgs)
        Dim tb_primario As New TableLayoutPanel
        Dim tb_secundario As New TableLayoutPanel

        tb_primario = sender.Parent
        tb_secundario = tb_primario.Parent

        ' This is the cell that holds the button's panel inside the outer panel, and its column
        ' and row are the ones to enlarge.
        Dim columna As Integer = tb_secundario.GetPositionFromControl(tb_primario).Column
        Dim fila As Integer = tb_secundario.GetPositionFromControl(tb_primario).Row


        If sender.Text = "Ampliar" Then
            'COLUMNAS
            For i = 0 To tb_secundario.ColumnCount - 1
                ' The first pass clears the styles and later passes find nothing to clear, so the
                ' list is empty before one style per column is added in index order. Style j then
                ' applies to column j.
                tb_secundario.ColumnStyles.Clear()
            Next

            For j = 0 To tb_secundario.ColumnCount - 1
                If j = columna Then
                    ' The target column has the only Percent style, so it takes all the space left
                    ' after the other columns' 3-pixel Absolute widths. For example, a 600 px
                    ' panel with 3 columns gives the target about 594 px.
                    tb_secundario.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1))
                Else
                    tb_secundario.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 3))
                End If
            Next

            'FILAS
            For i = 0 To tb_secundario.RowCount - 1
                tb_secundario.RowStyles.Clear()
            Next

            For j = 0 To tb_secundario.RowCount - 1
                If j = fila Then
                    ' Rows follow the same rule: the target row gets all remaining height and
                    ' every other row shrinks to 3 px.
                    tb_secundario.RowStyles.Add(New RowStyle(SizeType.Percent, 1))
                Else
                    tb_secundario.RowStyles.Add(New RowStyle(SizeType.Absolute, 3))
                End If
            Next
            sender.Text = "Restaurar"
        ElseIf sender.Text = "Restaurar" Then
            'COLUMNAS
            For i = 0 To tb_secundario.ColumnCount - 1
                tb_secundario.ColumnStyles.Clear()
            Next
            For j = 0 To tb_secundario.ColumnCount - 1
                ' Every column gets the same Percent weight (Width / ColumnCount). Percent styles
                ' share space in proportion to their weights, so the columns come out equal
                ' whatever the width. For example, 900 / 3 = 300 for each column, which gives
                ' thirds.
                tb_secundario.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, CType(tb_secundario.Width / tb_secundario.ColumnCount, Single)))
            Next

            'FILAS
            For i = 0 To tb_secundario.RowCount - 1
                tb_secundario.RowStyles.Clear()
            Next

            For j = 0 To tb_secundario.RowCount - 1
                tb_secundario.RowStyles.Add(New RowStyle(SizeType.Percent, CType(tb_secundario.Height / tb_secundario.RowCount, Single)))
            Next
            sender.Text = "Ampliar"
        End If

    End Sub

    ''' <summary>
    ''' Restores an even layout in every secondary panel of the active process and re-queries each
    ''' of its grids. The process id comes from the Name of the tab whose TabIndex equals the
    ''' TabControl's SelectedIndex. It stays 0 if no tab matches, and the conversion throws if the
    ''' part of the Name before '#' is not numeric.
    ''' </summary>
    Sub refresh_proceso_Seleccion(sender As Button, e As EventArgs)
        Dim tcinicio1 As New TabControl
        tcinicio1 = seleccionar_tcinicio(spc_gestion_principal)


        Dim id_proceso_seleccion As Integer
        For Each tb In tcinicio1.TabPages
            Dim t As TabPage = tb
            If t.TabIndex = tcinicio1.SelectedIndex Then
                id_proceso_seleccion = CType(t.Name.Split("#")(0), Integer)
            End If
        Next

        Dim sc_proceso_seleccion As New SplitContainer
        sc_proceso_seleccion = seleccinar_splitcontainer_activo()

        Dim new_sc_secundario As New SplitContainer
        ' Each SplitContainer found under the active container's Panel2 holds TableLayoutPanels in
        ' both halves, and both halves are handled the same way below.
        For Each sc In ObtenerControles(Of SplitContainer)(sc_proceso_seleccion.Panel2)
            If TypeOf sc Is SplitContainer Then
                new_sc_secundario = CType(sc, SplitContainer)

                Dim new_tb_secundario As New TableLayoutPanel
                For Each tb In new_sc_secundario.Panel1.Controls
                    If TypeOf tb Is TableLayoutPanel Then
                        new_tb_secundario = CType(tb, TableLayoutPanel)

                        For i = 0 To new_tb_secundario.ColumnCount - 1
                            new_tb_secundario.ColumnStyles.Clear()
                        Next
                        For j = 0 To new_tb_secundario.ColumnCount - 1
                            ' Panel1's width and height are also used for the Panel2 tables.
                            ' Because every column or row gets the same weight, the split stays
                            ' even.
                            new_tb_secundario.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, CType(new_sc_secundario.Panel1.Width / new_tb_secundario.ColumnCount, Single)))
                        Next
                        For i = 0 To new_tb_secundario.RowCount - 1
                            new_tb_secundario.RowStyles.Clear()
                        Next
                        For j = 0 To new_tb_secundario.RowCount - 1
                            new_tb_secundario.RowStyles.Add(New RowStyle(SizeType.Percent, CType(new_sc_secundario.Panel1.Height / new_tb_secundario.RowCount, Single)))
                        Next

                        For Each dgv In ObtenerControles(Of DataGridView)(new_tb_secundario)
                            If TypeOf dgv Is DataGridView Then
                                Dim dgv_objetivo As DataGridView = CType(dgv, DataGridView)
                                Dim dt As New DataTable
                                ' The grid's Tag is taken as the secondary element id, and that id
                                ' chooses which query fills the grid.
                                dt = actualizar_consultas_secundarios(dgv.Tag, id_proceso_seleccion)

                                ' A new BindingSource per grid replaces whatever the grid was
                                ' bound to before, so earlier sorting or position on that grid is
                                ' dropped.
                                Dim bs As New BindingSource
                                bs.DataSource = dt
                                dgv_objetivo.DataSource = bs
                            End If
                        Next
                    End If
                Next

                For Each tb In new_sc_secundario.Panel2.Controls
                    If TypeOf tb Is TableLayoutPanel Then
                        new_tb_secundario = CType(tb, TableLayoutPanel)

                        For i = 0 To new_tb_secundario.ColumnCount - 1
                            new_tb_secundario.ColumnStyles.Clear()
                        Next
                        For j = 0 To new_tb_secundario.ColumnCount - 1
                            new_tb_secundario.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, CType(new_sc_secundario.Panel1.Width / new_tb_secundario.ColumnCount, Single)))
                        Next
                        For i = 0 To new_tb_secundario.RowCount - 1
                            new_tb_secundario.RowStyles.Clear()
                        Next
                        For j = 0 To new_tb_secundario.RowCount - 1
                            new_tb_secundario.RowStyles.Add(New RowStyle(SizeType.Percent, CType(new_sc_secundario.Panel1.Height / new_tb_secundario.RowCount, Single)))
                        Next

                        For Each dgv In ObtenerControles(Of DataGridView)(new_tb_secundario)
                            If TypeOf dgv Is DataGridView Then
                                Dim dgv_objetivo As DataGridView = CType(dgv, DataGridView)
                                Dim dt As New DataTable
                                dt = actualizar_consultas_secundarios(dgv.Tag, id_proceso_seleccion)

                                Dim bs As New BindingSource
                                bs.DataSource = dt
                                dgv_objetivo.DataSource = bs
                            End If
                        Next
                    End If
                Next
            End If
        Next
    End Sub

    Sub reset_botones_secundarios()
        Dim sc_proceso_seleccion As New SplitContainer
        sc_proceso_seleccion = seleccinar_splitcontainer_activo()

        Dim new_sc_secundario As New SplitContainer
        ' Every Button that ObtenerControles returns for the active container gets the default
        ' system background, which clears any custom BackColor set on it.
        For Each sc In ObtenerControles(Of Button)(sc_proceso_seleccion)
            If TypeOf sc Is Button Then
                Dim btn As Button = CType(sc, Button)
                btn.BackColor = SystemColors.Control
            End If
        Next
    End Sub

    ''' <summary>
    ''' Chooses the query for a secondary grid by element id. Id 1 loads all process characteristics
    ''' and filters them in memory. Ids 2 and 5 use the per-process query with 0 as its last
    ''' argument. Any other id returns that element's own row from cptcn_elementos_secundarios.
    ''' </summary>
    Function actualizar_consultas_secundarios(id_elemento_secundario As Integer, id_proceso_seleccion As Integer) As DataTable
        Dim dt As New DataTable
        Dim consultas_secundarios As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Select Case id_elemento_secundario
            Case 1
                Dim dt_caracteristicas_proceso_seleccion As New DataTable
                dt_caracteristicas_proceso_seleccion = consultas_secundarios.consulta_datatable(consultas_secundarios.wm_caracteristicas_de_proceso_seleccion(1))
                Dim dv As New DataView(dt_caracteristicas_proceso_seleccion)
                ' RowFilter keeps only the rows of this process; for example, id 7 gives
                ' "id_proceso_seleccion = 7". ToTable copies those rows into a new DataTable, so
                ' the result does not depend on the view.
                dv.RowFilter = "id_proceso_seleccion = " & id_proceso_seleccion
                dt = dv.ToTable
            Case 2, 5
                dt = consultas_secundarios.consulta_datatable(consultas_secundarios.datos_proceso_seleccion_secundarios_sin_caracteristicas(id_elemento_secundario, id_proceso_seleccion, 0))
            Case Else
                dt = consultas_secundarios.consulta_datatable("SELECT * FROM cptcn_elementos_secundarios WHERE id_elemento_secundario = " & id_elemento_secundario)
        End Select

        Return dt
    End Function

    ''' <summary>
    ''' Opens the candidate tab, or brings it forward if it already exists. Without the "Procesos"
    ''' permission the handler shows a message and stops before running any query.
    ''' </summary>
    Public Sub submenu_candidato(sender As Button, e As EventArgs)
        Dim permiso As String = "Procesos"
        If _permisos_cptcn.Contains(permiso) = False Then
            MsgBox("No tiene acceso a " & permiso)
            Exit Sub
        End If
        Dim tcinicio As New TabControl
        tcinicio = seleccionar_tcinicio(spc_gestion_principal)
        Dim texto_pestaña As String = "CAPTACION GRAL RECURSOS"
        Dim tag_objetivo As Integer = 12

        Dim id_elemento_general = 2

        Dim cc As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dt_elemento_general As DataTable = cc.consulta_datatable("SELECT * FROM cptcn_elementos_generales WHERE id_elemento_general = " & id_elemento_general)
        Dim dt_datos As New DataTable
        Dim metodo As Integer

        ' The loop keeps the value from the last row. If there are no rows, metodo stays 0 and is
        ' passed to the grid as is.
        For Each row In dt_elemento_general.Rows
            metodo = row("formato_dtg_metodo")
        Next


        Dim tag_pestaña As String = cc.Gettag_texto(id_elemento_general)

        ' The tab's Text is the fixed label plus '#' plus the element's tag text, and its Name is
        ' "12#2" (target tag, then element 2). The existence check matches on the Text, while the
        ' reselection branch matches on the Name.
        Dim texto_nueva_pestaña As String = texto_pestaña & "#" & tag_pestaña
        Dim tag_nueva_pestaña As String = tag_objetivo & "#" & id_elemento_general

        Dim existe As Integer = existe_pestaña(texto_nueva_pestaña)

        If existe = 0 Then
            Dim sc_gestion_general As New SplitContainer
            Dim arreglo_filtros_id As New ArrayList
            Dim arreglo_filtros_nombre As New ArrayList

            ' Both filter lists are still empty here, so the first load runs the candidate query
            ' with no filter entries.
            dt_datos = cc.consulta_datatable(cc.consulta_filtro_candidatos(arreglo_filtros_nombre, arreglo_filtros_id))

            ' añadir_pestaña_tabcontrol creates the tab and returns its SplitContainer. The
            ' candidate filters are built into that container, and the paged grid goes into its
            ' Panel2.
            sc_gestion_general = añadir_pestaña_tabcontrol(texto_nueva_pestaña, tag_nueva_pestaña, id_elemento_general)

            filtros_candidatos(sc_gestion_general)

            Dim dgv As New dgv_paginado(dt_datos, metodo, 1)
            ' This leaves a 1-pixel margin on every side: the width and height shrink by 2 and the
            ' grid starts at (1,1).
            dgv.Width = sc_gestion_general.Panel2.Width - 2
            dgv.Height = sc_gestion_general.Panel2.Height - 2
            dgv.Location = New Point(1, 1)

            ' The DataGridView inside dgv_paginado sits in a TableLayoutPanel among the control's
            ' direct children. Each grid found there gets format 4.
            For Each tb In dgv.Controls
                If TypeOf tb Is TableLayoutPanel Then
                    Dim new_tlp As TableLayoutPanel = CType(tb, TableLayoutPanel)
                    For Each dg In new_tlp.Controls
                        If TypeOf dg Is DataGridView Then
                            Dim new_dgv As DataGridView = CType(dg, DataGridView)
                            formato_dtg(4, new_dgv)
                        End If
                    Next
                End If
            Next
            sc_gestion_general.Panel2.Controls.Add(dgv)

        Else 'ELSE SI EXISTE PESTAÑA
            For Each tb In tcinicio.TabPages
                Dim t As TabPage = tb
                If t.Name = tag_nueva_pestaña Then
                    ' The matching tab's TabIndex becomes the SelectedIndex, which is the same
                    ' TabIndex/SelectedIndex pairing the other handlers use to find the current
                    ' tab.
                    Dim tabindex As String = t.TabIndex
                    Dim new_selected_index As Integer = CType(tabindex, Integer)
                    tcinicio.SelectedIndex = new_selected_index
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens or reselects a listing tab for the item shown in the current tab. Only a current tab
    ''' whose Text contains '#' qualifies; for any other tab the handler returns without doing
    ''' anything.
    ''' </summary>
    Public Sub submenu_listado(sender As Button, e As EventArgs)
        Dim tcinicio As New TabControl
        tcinicio = seleccionar_tcinicio(spc_gestion_principal)

        Dim text_p_asunto As String = ""
        Dim tag_p_asunto As Integer
        For Each tb In tcinicio.TabPages
            Dim t As TabPage = tb
            If t.TabIndex = tcinicio.SelectedIndex Then
                If t.Text.Contains("#") = False Then
                    Exit Sub
                End If
                ' The label before '#' in the Text and the numeric id before '#' in the Name carry
                ' into the new tab. For example, Text "X#Y" with Name "15#2" gives a tab with Text
                ' "X#" plus the tag text and Name "15#3".
                text_p_asunto = t.Text.Split("#")(0)
                tag_p_asunto = CType(t.Name.Split("#")(0), Integer)
            End If
        Next
        Dim id_elemento_general = 3
        Dim cc As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dt_elemento_general As DataTable = cc.consulta_datatable("SELECT * FROM cptcn_elementos_generales WHERE id_elemento_general = " & id_elemento_general)
        Dim dt_datos As New DataTable
        Dim metodo As Integer

        ' As in the candidate handler, the last row's formato_dtg_metodo wins, and metodo stays 0
        ' when the element has no row.
        For Each row In dt_elemento_general.Rows
            metodo = row("formato_dtg_metodo")
        Next
        Dim tag_pestaña As String = cc.Gettag_texto(id_elemento_general)

        Dim texto_nueva_pestaña As String = text_p_asunto & "#" & tag_pestaña
        Dim tag_nueva_pestaña As String = tag_p_asunto & "#" & id_elemento_general

        Dim existe As Integer = existe_pestaña(texto_nueva_pestaña)

        If existe = 0 Then
            Dim sc_gestion_general As New SplitContainer
            Dim arreglo_filtros_id As New ArrayList
            Dim arreglo_filtros_nombre As New ArrayList

            ' The rows come from the employee listing for the current tab's id rather than from
            ' the candidate filter query, so the two empty filter lists are not used.
            dt_datos = cc.GetEmpleados_Listado(tag_p_asunto)

            sc_gestion_general = añadir_pestaña_tabcontrol(texto_nueva_pestaña, tag_nueva_pestaña, id_elemento_general)

            Dim dgv As New dgv_paginado(dt_datos, metodo, 1)
            dgv.Width = sc_gestion_general.Panel2.Width - 2
            dgv.Height = sc_gestion_general.Panel2.Height - 2
            dgv.Location = New Point(1, 1)

            For Each tb In dgv.Controls
                If TypeOf tb Is TableLayoutPanel Then
                    Dim new_tlp As TableLayoutPanel = CType(tb, TableLayoutPanel)
                    For Each dg In new_tlp.Controls
                        If TypeOf dg Is DataGridView Then
                            Dim new_dgv As DataGridView = CType(dg, DataGridView)
                            ' This listing grid gets format 3, while the candidate tab uses 4; the
                            ' sizing and 1-pixel margin are the same.
                            formato_dtg(3, new_dgv)
                        End If
                    Next
                End If
            Next
            sc_gestion_general.Panel2.Controls.Add(dgv)

        Else 'ELSE SI EXISTE PESTAÑA
            For Each tb In tcinicio.TabPages
                Dim t As TabPage = tb
                If t.Name = tag_nueva_pestaña Then
                    Dim tabindex As String = t.TabIndex
                    Dim new_selected_index As Integer = CType(tabindex, Integer)
                    tcinicio.SelectedIndex = new_selected_index
                End If
            Next
        End If
    End Sub

#End Region
End Class
