Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks the child entries of a structure in `orden` order and appends one hashtable per node
    ''' to the shared `lista_hsh_listado_excel`. Grouping nodes add a header entry and recurse into
    ''' their own child structure, so the list fills depth-first with each header before its
    ''' children. Person nodes add a row built from a listing query. The return value is only the
    ''' hashtable of the last node handled at this level, and it is empty when the structure has no
    ''' children.
    ''' </summary>
    Public Function configurar_estructura_listado(id_estructura As Integer, id_proceso_seleccion As Integer) As Hashtable

        Dim hst_listado_excel As New Hashtable '--> Hashtable únicamente contiene los datos del último nodo asignado a la estructura

        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim dt_nodos_estructura As New DataTable
        ' Only entries not marked deleted (`f_eliminar` null) whose `id_padre` is the given
        ' structure are read, in ascending `orden`, so the list order follows the tree order.
        dt_nodos_estructura = consultas.consulta_datatable("SELECT * FROM cptcn_nodo_estructura WHERE f_eliminar IS NULL AND id_padre = " & id_estructura & " ORDER BY orden asc")

        Dim dt_listado_excel As New DataTable
        For Each nodo_estructura In dt_nodos_estructura.Rows
            Dim dt_asignación_nodos As New DataTable
            ' Each structure entry points to one node by `id_nodo`. The node row carries `tag`,
            ' `sql`, `tabla` and `id_tabla`, which are used below.
            dt_asignación_nodos = consultas.consulta_datatable("SELECT * FROM cptcn_nodos WHERE f_eliminar IS NULL AND id_nodo = " & nodo_estructura("id_nodo"))
            ' This entry's own structure id is the parent for the recursive call and is also
            ' passed to the employee listing query.
            Dim id_estructura_hijo As Integer = nodo_estructura("id_estructura")

            For Each nodo In dt_asignación_nodos.Rows ' --> Recorrer las filas en lugar de las columnas

                Dim tipo_nodo As String = nodo("tag")
                ' The name comes from running the node's stored SQL and reading the column named
                ' between the first comma and the first uppercase F. For example, "SELECT id,
                ' nombre FROM t" splits to " nombre FROM t", then to " nombre ", and trims to
                ' "nombre".
                Dim nombre_nodo As String = consultas.consulta_string(nodo("sql"), nodo("sql").ToString.Split(",")(1).Split("F")(0).Trim)
                Dim hsh As New Hashtable
                If tipo_nodo.Length < 4 Then '--> No es nodo persona
                    ' Header entries hold only "Nº" (the node name) and "tag", unlike person rows,
                    ' which hold the listing columns.
                    hsh.Add("Nº", nombre_nodo)
                    hsh.Add("tag", tipo_nodo)
                    lista_hsh_listado_excel.Add(hsh)
                    ' The recursive result is discarded because its entries already land in
                    ' `lista_hsh_listado_excel`. Recursion stops at a structure with no children.
                    configurar_estructura_listado(id_estructura_hijo, id_proceso_seleccion)
                Else
                    ' Tag "1001" builds a row with no employee. The shift, task and subchapter
                    ' codes for it are found by climbing the structure tree from the current
                    ' level.
                    If tipo_nodo = "1001" Then

                        Dim txt_cod_turno As String = ""
                        Dim txt_cod_tarea As String = ""
                        Dim txt_cod_subcapitulo As String = ""
                        ' These are the nodes attached to the current structure, the parent of
                        ' this node. A shift node supplies `cod_turno` and a category node
                        ' supplies `descripcion` as the task. The last such node found sets
                        ' `padre_nodo` as the start of the climb.
                        Dim dt_tareas As DataTable = consultas.consulta_datatable("SELECT n.* FROM cptcn_nodos as n LEFT JOIN cptcn_nodo_estructura as e on e.id_nodo=n.id_nodo 
WHERE n.f_eliminar IS NULL AND e.id_estructura = " & id_estructura)
                        Dim padre_nodo As Integer
                        Dim padre_nodo_turno As Integer
                        For Each tarea In dt_tareas.Rows
                            If tarea("tabla") = "cptcn_turnos" Then
                                txt_cod_turno = consultas.consulta_string(tarea("sql"), "cod_turno")
                                padre_nodo = tarea("id_nodo")
                            ElseIf tarea("tabla") = "cptcn_categorias" Then
                                txt_cod_tarea = consultas.consulta_string(tarea("sql"), "descripcion")
                                padre_nodo = tarea("id_nodo")
                            End If
                        Next
                        ' One level up: find the parent structure of `padre_nodo`'s entry, then
                        ' the node attached to that structure. Codes found here overwrite those
                        ' from the level below, and `padre_nodo_turno` records where to climb
                        ' next.
                        Dim dt_nivel_turnos As DataTable = consultas.consulta_datatable("SELECT n.* FROM cptcn_nodos AS n WHERE n.f_eliminar IS NULL AND n.id_nodo = (SELECT id_nodo FROM cptcn_nodo_estructura 
WHERE f_eliminar IS NULL AND id_estructura = (SELECT id_padre FROM cptcn_nodo_estructura WHERE id_nodo = " & padre_nodo & " AND f_eliminar IS NULL))")
                        For Each turno In dt_nivel_turnos.Rows
                            If turno("tabla") = "cptcn_turnos" Then
                                txt_cod_turno = consultas.consulta_string(turno("sql"), "cod_turno")
                                padre_nodo_turno = turno("id_nodo")
                            ElseIf turno("tabla") = "cptcn_categorias" Then
                                txt_cod_tarea = consultas.consulta_string(turno("sql"), "descripcion")
                                padre_nodo_turno = turno("id_nodo")
                            End If
                        Next
                        ' A third level up gives the subchapter code. It comes from either a
                        ' listing structure element or a subchapter row, and the last match wins.
                        Dim dt_nivelcapitulos As DataTable = consultas.consulta_datatable("SELECT n.* FROM cptcn_nodos AS n WHERE n.f_eliminar IS NULL AND n.id_nodo = (SELECT id_nodo FROM cptcn_nodo_estructura 
WHERE f_eliminar IS NULL AND id_estructura = (SELECT id_padre FROM cptcn_nodo_estructura WHERE f_eliminar IS NULL AND id_nodo = " & padre_nodo_turno & " AND f_eliminar IS NULL))")
                        For Each elemento In dt_nivelcapitulos.Rows
                            If elemento("tabla") = "cptcn_2_elementos_estructura_listado" Then
                                txt_cod_subcapitulo = consultas.consulta_string(elemento("sql"), "cod_elemento_estructura_listado")
                            ElseIf elemento("tabla") = "cptcn_subcapitulos" Then
                                txt_cod_subcapitulo = consultas.consulta_string(elemento("sql"), "cod_subcapitulo")
                            End If
                        Next
                        ' The three collected codes plus the node name go to the query builder for
                        ' an employee-less row. The resulting query is then run.
                        dt_listado_excel = consultas.consulta_datatable(consultas.consulta_listado_excel_fila_empleado_vacio(txt_cod_turno, txt_cod_tarea, txt_cod_subcapitulo, nombre_nodo))
                    Else
                        ' Other person nodes build their row from the node's `id_tabla`, the
                        ' selection process and the child structure id.
                        dt_listado_excel = consultas.consulta_datatable(consultas.consulta_listado_excel_fila_empleado(nodo("id_tabla"), id_proceso_seleccion, id_estructura_hijo))
                    End If
                    ' The listing result is flattened to column/value pairs and appended to the
                    ' shared list.
                    hsh = crear_hashtable_desde_dt(dt_listado_excel)
                    lista_hsh_listado_excel.Add(hsh)
                End If
                ' `hsh` is reassigned on every node, so after both loops the return value is the
                ' last node's hashtable.
                hst_listado_excel = hsh
            Next
        Next

        Return hst_listado_excel

    End Function
    ''' <summary>
    ''' Builds a map from column name to the value in the table's row. A table with no rows gives an
    ''' empty hashtable; one row gives every column of that row.
    ''' </summary>
    Public Function crear_hashtable_desde_dt(dt As DataTable) As Hashtable
        Dim hsh As New Hashtable
        For Each col As DataColumn In dt.Columns
            For Each fila In dt.Rows
                hsh.Add(col.ColumnName, fila(col.ColumnName))
            Next
        Next
        Return hsh
    End Function
    ''' <summary>
    ''' Handles a cell event on a grid. After the permission check it opens a record tab named after
    ''' the row's "nombre" column and coded by its "codigo" column, or selects that tab if it
    ''' already exists. A new tab is split horizontally, with the conversation panel on top and one
    ''' page per element of type 1 below.
    ''' </summary>
    Public Sub ficha_individual(sender As DataGridView, e As DataGridViewCellEventArgs)
        Dim PantallaAsociada As String = "Ficha Individual"
        Dim inicio As New Panel_Inicio
        ' Permissions are reloaded on every call and kept in the shared `_permisos_cptcn` field.
        _permisos_cptcn = inicio.recuperar_permisos_cptcn(_auth_id)
        If Not _permisos_cptcn.Contains(PantallaAsociada) Then
            MsgBox("No tiene acceso a " & PantallaAsociada)
        Else
            Dim tbc_gestion As New TabControl
            tbc_gestion = seleccionar_tcinicio(spc_gestion_principal)

            ' A negative row index (for example a header click) leaves before any cell is read.
            ' This check runs only after the permission check.
            If e.RowIndex < 0 Then
                Exit Sub
            End If

            Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
            Dim nombre_nodo As String = sender.Rows(e.RowIndex).Cells.Item("nombre").Value
            Dim codigo_nodo As Integer = sender.Rows(e.RowIndex).Cells.Item("codigo").Value
            Dim tipo_datos As Integer = 4
            ' The process id is the text before "#" in the name of the control four levels above
            ' the grid. For example, "25#abc" gives 25.
            Dim id_proceso_seleccion As Integer = sender.Parent.Parent.Parent.Parent.Name.Split("#")(0)

            ' Each element row of type 1 becomes one page of the inner tab control.
            Dim dt_elementos_ficha_individual = consultas.consulta_datatable("SELECT * FROM cptcn_elementos_ficha_individual WHERE tipo_ficha_individual = 1")
            Dim num_elementos_fichaInd As Integer = dt_elementos_ficha_individual.Rows.Count

            Dim nombre_pestaña As String = nombre_nodo
            Dim codigo_pestaña As String = codigo_nodo
            ' A result of 0 leads to building a new tab; any other value selects the open one.
            Dim existe_tabcontrol As Integer = existe_pestaña(nombre_pestaña)
            Dim nueva_tab As New SplitContainer
            If existe_tabcontrol = 0 Then
                nueva_tab = añadir_pestaña_tabcontrol(nombre_pestaña, codigo_pestaña, tipo_datos)
                nueva_tab.Panel1Collapsed = False
                nueva_tab.Orientation = Orientation.Horizontal
                ' The top panel gets 40% of the parent's height, so a 500 px parent gives 200.
                ' This line needs the container to already have a parent, which
                ' `añadir_pestaña_tabcontrol` provides.
                nueva_tab.SplitterDistance = nueva_tab.Parent.Height * 0.4

                Dim tlp_conversacion As New TableLayoutPanel
                tlp_conversacion = pintar_conversacion(nueva_tab)
                ' The process id follows "#" in the name, for example
                ' "proceso_seleccion_conversacion#25".
                tlp_conversacion.Name = "proceso_seleccion_conversacion" & "#" & id_proceso_seleccion
                nueva_tab.Panel1.Controls.Add(tlp_conversacion)
                Dim tbc_fichaIndividual As New TabControl
                tbc_fichaIndividual.Name = "tbc_fichaIndividual"
                tbc_fichaIndividual.Dock = DockStyle.Fill
                ' With owner drawing, tab headers are painted by `TabControl1_DrawItem`. The
                ' horizontal padding of 50 widens each header.
                tbc_fichaIndividual.DrawMode = TabDrawMode.OwnerDrawFixed
                tbc_fichaIndividual.Padding = New Point(50, 6)
                AddHandler tbc_fichaIndividual.DrawItem, AddressOf TabControl1_DrawItem


                For Each fila In dt_elementos_ficha_individual.Rows
                    Dim nueva_tabControl As New TabPage

                    nueva_tabControl.Name = fila("cod_elemento_ficha_individual")
                    nueva_tabControl.Text = fila("tag_texto")
                    nueva_tabControl.Tag = fila("id_elemento_ficha_individual") '--> Añdido al tag el id_elemento_ficha_individual

                    Dim tlp_elemento As New TableLayoutPanel
                    ' Every "replace" in the element's stored query becomes the tab code. For
                    ' example, "... WHERE id = replace" with code 12 becomes "... WHERE id = 12".
                    ' Button and grid handler names and formats come from the same row.
                    tlp_elemento = tlp_elemento_ficha_individual(fila("cod_elemento_ficha_individual"), fila("id_elemento_ficha_individual"), fila("tag_texto"), fila("consulta").ToString.Replace("replace", codigo_pestaña), fila("addhandler_button"), fila("formato_button"), fila("addhandler_dtg"), fila("formato_dtg"))

                    nueva_tabControl.Controls.Add(tlp_elemento)
                    tbc_fichaIndividual.Controls.Add(nueva_tabControl)
                Next
                nueva_tab.Panel2.Controls.Add(tbc_fichaIndividual)
            Else
                ' For an existing tab, the page whose caption equals the node name is selected
                ' through its `TabIndex`.
                For Each tampage As TabPage In tbc_gestion.TabPages
                    If tampage.Text = nombre_nodo Then
                        Dim indice As String = tampage.TabIndex
                        tbc_gestion.SelectedIndex = indice
                        If nueva_tab.Panel1Collapsed Then
                            Exit Sub
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Does the same work as `ficha_individual`, but starts from the node selected in the tree of
    ''' the active split container. The tab code is the `id_tabla` of the node attached to that
    ''' node's structure. Changes to the tab layout should be kept in step between the two methods.
    ''' </summary>
    Public Sub ficha_individual_nodo()
        Dim PantallaAsociada As String = "Ficha Individual"
        Dim inicio As New Panel_Inicio
        _permisos_cptcn = inicio.recuperar_permisos_cptcn(_auth_id)
        If Not _permisos_cptcn.Contains(PantallaAsociada) Then
            MsgBox("No tiene acceso a " & PantallaAsociada)
        Else
            Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

            Dim tbc_gestion As New TabControl
            tbc_gestion = seleccionar_tcinicio(spc_gestion_principal)

            Dim scn_activo As New SplitContainer
            scn_activo = seleccinar_splitcontainer_activo()

            Dim arbol_nodos As New TreeView
            ' If several tree views are found, the last one is used. If none is found, the new
            ' empty tree has no selection and the next check exits.
            For Each ctrl As Control In ObtenerControles(Of TreeView)(scn_activo.Panel1)
                arbol_nodos = ctrl
            Next

            If IsNothing(arbol_nodos.SelectedNode) Then Exit Sub
            Dim nodo_elemento As String = arbol_nodos.SelectedNode.Text
            ' The selected tree node's Name holds its structure id. That id is used to fetch the
            ' attached node's `id_tabla` as the tab code.
            Dim nodo_id As Integer = consultas.consulta_string("SELECT n.id_tabla FROM cptcn_nodos as n LEFT JOIN cptcn_nodo_estructura as e on e.id_nodo=n.id_nodo WHERE e.f_eliminar IS NULL AND e.id_estructura = " & arbol_nodos.SelectedNode.Name, "id_tabla")
            Dim tipo_datos As Integer = 4
            ' The process id is the part of the active container's name before "#", for example 25
            ' from "25#x".
            Dim id_proceso_seleccion As Integer = scn_activo.Name.Split("#")(0)

            Dim dt_elementos_ficha_individual = consultas.consulta_datatable("SELECT * FROM cptcn_elementos_ficha_individual WHERE tipo_ficha_individual = 1")
            Dim num_elementos_fichaInd As Integer = dt_elementos_ficha_individual.Rows.Count

            Dim nombre_pestaña As String = nodo_elemento
            Dim codigo_pestaña As String = nodo_id
            Dim existe_tabcontrol As Integer = existe_pestaña(nombre_pestaña)
            Dim nueva_tab As New SplitContainer
            If existe_tabcontrol = 0 Then
                nueva_tab = añadir_pestaña_tabcontrol(nombre_pestaña, codigo_pestaña, tipo_datos)
                nueva_tab.Panel1Collapsed = False
                nueva_tab.Orientation = Orientation.Horizontal
                ' Same 40% top panel as the grid path; this needs the new container already placed
                ' in its parent.
                nueva_tab.SplitterDistance = nueva_tab.Parent.Height * 0.4

                Dim tlp_conversacion As New TableLayoutPanel
                tlp_conversacion = pintar_conversacion(nueva_tab)
                tlp_conversacion.Name = "proceso_seleccion_conversacion" & "#" & id_proceso_seleccion
                nueva_tab.Panel1.Controls.Add(tlp_conversacion)
                Dim tbc_fichaIndividual As New TabControl
                tbc_fichaIndividual.Name = "tbc_fichaIndividual"
                tbc_fichaIndividual.Dock = DockStyle.Fill
                tbc_fichaIndividual.DrawMode = TabDrawMode.OwnerDrawFixed
                tbc_fichaIndividual.Padding = New Point(50, 6)
                AddHandler tbc_fichaIndividual.DrawItem, AddressOf TabControl1_DrawItem


                For Each fila In dt_elementos_ficha_individual.Rows
                    Dim nueva_tabControl As New TabPage
                    nueva_tabControl.Name = fila("cod_elemento_ficha_individual")
                    nueva_tabControl.Text = fila("tag_texto")
                    nueva_tabControl.Tag = fila("id_elemento_ficha_individual") '--> Añdido al tag el id_elemento_ficha_individual

                    Dim tlp_elemento As New TableLayoutPanel
                    ' Here "replace" is substituted with the `id_tabla` found from the tree
                    ' instead of a grid code.
                    tlp_elemento = tlp_elemento_ficha_individual(fila("cod_elemento_ficha_individual"), fila("id_elemento_ficha_individual"), fila("tag_texto"), fila("consulta").ToString.Replace("replace", codigo_pestaña), fila("addhandler_button"), fila("formato_button"), fila("addhandler_dtg"), fila("formato_dtg"))

                    nueva_tabControl.Controls.Add(tlp_elemento)
                    tbc_fichaIndividual.Controls.Add(nueva_tabControl)
                Next
                nueva_tab.Panel2.Controls.Add(tbc_fichaIndividual)
            Else
                ' Existing tabs are matched on the tree node's text rather than on a grid cell.
                For Each tampage As TabPage In tbc_gestion.TabPages
                    If tampage.Text = nodo_elemento Then
                        Dim indice As String = tampage.TabIndex
                        tbc_gestion.SelectedIndex = indice
                        If nueva_tab.Panel1Collapsed Then
                            Exit Sub
                        End If
                    End If
                Next
            End If
        End If
    End Sub

End Class
