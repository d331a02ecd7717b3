Imports System.Data.SqlClient
Imports System.Diagnostics.Eventing.Reader
Partial Public Class Listado
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies "Baja Listado" to the selected employees. It first finds the tree on the calling
    ''' form, then takes the selected nodes. Each node tagged "1000" is placed under a category
    ''' entry inside a BAJAS section of the process structure. That section and category are created
    ''' when missing. The employee's cptcn_listados row is then upserted with baja 1 and reserva 0.
    ''' Nodes with any other tag are skipped and not counted.
    ''' </summary>
    Private Sub bt_baja_Click(sender As Object, e As EventArgs) Handles bt_baja.Click
        Dim ConsultasCaptador As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim NuevoCandidatos As SeleccionPersonal = New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        ' Stays an empty new TreeView when no control on the calling form matches, so the later
        ' tree lookups then find nothing.
        Dim treeview_selections As TreeView = New TreeView

        ' ObtenerControles searches nested containers too. The control's Name is compared with the
        ' process id, and the first match wins.
        For Each c As TreeView In Me.ObtenerControles(Of TreeView)(formllamador)
            If c.Name = id_proceso_seleccion Then
                treeview_selections = c
                Exit For
            End If
        Next

        Dim resultado = 0

        Dim nodos_seleccionados As New List(Of TreeNode)
        ' The selection comes from nodos_seleccionados on the calling form, not from the checked
        ' nodes under the root as in the other buttons.
        nodos_seleccionados = Me.nodos_seleccionados(formllamador)

        Dim hay_nodos As Boolean = False
        If nodos_seleccionados.Count > 0 Then hay_nodos = True

        If Not hay_nodos Then
            MsgBox("Selecciona un empleado al menos")
            Exit Sub
        End If

        For Each node As TreeNode In nodos_seleccionados

            ' Tag "1000" marks an employee entry. Section, category and root nodes never reach the
            ' database writes below.
            If node.Tag = "1000" Then
                Dim baja = 1
                Dim reserva = 0
                ' The tree node's Name holds the structure id. A non-numeric Name makes this
                ' conversion throw.
                Dim id_estructura As Integer = node.Name
                ' The id chain runs from structure entry to node row (id_nodo), then to that
                ' node's table id and its stored SQL.
                Dim id_nodo As Integer = ConsultasCaptador.consulta_string("SELECT e.id_nodo FROM cptcn_nodo_estructura as e WHERE e.id_estructura = " & id_estructura, "id_nodo")

                Dim id_tabla As Integer = ConsultasCaptador.consulta_string("SELECT n.id_tabla FROM cptcn_nodos as n WHERE n.id_nodo = " & id_nodo, "id_tabla")
                Dim sql_nodo = ConsultasCaptador.consulta_string("SELECT n.sql FROM cptcn_nodos as n WHERE n.id_nodo = " & id_nodo, "sql")


                ' The employee's name comes from running the node's own stored query and reading
                ' its nombre_completo column.
                Dim empleado As String = ConsultasCaptador.consulta_string(sql_nodo, "nombre_completo")

                ' The employee's node is looked up again by structure id in the process tree, and
                ' its category and subchapter ancestors are resolved from it.
                Dim node_selection As TreeNode = NuevoCandidatos.Buscador_nodo_por_name(id_estructura, treeview_selections)
                Dim padre_categoria = NuevoCandidatos.nodo_padre_categoria(node_selection, treeview_selections)
                Dim padre_subcapitulo = NuevoCandidatos.nodo_padre_subacpitulo(node_selection, treeview_selections)
                ' Doubles backslashes and single quotes so the description fits in a quoted SQL
                ' literal. For example, O'Brien becomes O''Brien.
                Dim padre_categoria_text = padre_categoria.Text.Replace("\", "\\").Replace("'", "''")

                ' Comprobamos si existe el apartado de bajas
                ' **********************************************************************************************
                Dim bajas_nodo As String = ConsultasCaptador.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.f_eliminar IS NULL AND e.id_proceso_seleccion = " & id_proceso_seleccion & " 
    AND e.id_nodo IN (SELECT n.id_nodo FROM cptcn_nodos as n WHERE n.tabla = 'cptcn_2_elementos_estructura_listado' AND n.id_tabla = 7 AND n.f_eliminar IS NULL) LIMIT 1", "id_estructura")

                ' Si no existe hay que crear el nodo bajas
                If bajas_nodo = "" Then
                    ' Creates the node row for section element 7 of
                    ' cptcn_2_elementos_estructura_listado with type "1". The returned id is the
                    ' node that the new structure entry points to.
                    Dim nodo_padre_estructura As Integer = NuevoCandidatos.insert_nodo("cptcn_2_elementos_estructura_listado", "id_elemento_estructura_listado", 7, "1")
                    ' The process root is the only live entry with no parent. The new BAJAS entry
                    ' is attached under it.
                    Dim id_estructura_padre As Integer = ConsultasCaptador.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.id_padre IS NULL AND e.f_eliminar IS NULL AND 
    e.id_proceso_seleccion = " & id_proceso_seleccion, "id_estructura")

                    Dim id_estructura_nodo As Integer = NuevoCandidatos.insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, nodo_padre_estructura, id_estructura_padre)
                    ' bajas_nodo now holds the new section's structure id, just as if the lookup
                    ' had found it.
                    bajas_nodo = id_estructura_nodo.ToString
                    Dim node_bajas As New TreeNode
                    node_bajas.Text = "BAJAS"
                    ' Tag "7" mirrors the element id used for the section, and Name holds its
                    ' structure id, the same convention used for the database entries.
                    node_bajas.Tag = "7"
                    node_bajas.Name = id_estructura_nodo

                    Dim node_busqueda_padre As String = ConsultasCaptador.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.id_padre IS NULL AND e.id_proceso_seleccion = " & id_proceso_seleccion &
                    " AND e.f_eliminar IS NULL", "id_estructura")
                    ' Sets the top-level node whose Name equals the root structure id as
                    ' SelectedNode. If none matches, SelectedNode keeps whatever it held before.
                    For Each root_node As TreeNode In treeview_selections.Nodes
                        If root_node.Name = node_busqueda_padre Then treeview_selections.SelectedNode = root_node
                    Next
                    treeview_selections.SelectedNode.Nodes.Add(node_bajas)

                    ' Finds the live category whose description matches the employee's parent
                    ' category text, using the escaped text built above.
                    Dim id_padre_categoria = ConsultasCaptador.consulta_string("SELECT id_categoria FROM cptcn_categorias WHERE f_eliminar IS NULL AND descripcion = '" & padre_categoria_text &
                                                                               "'", "id_categoria")
                    Dim categoria_nodo As Integer = NuevoCandidatos.insert_nodo("cptcn_categorias", "id_categoria", id_padre_categoria, "3")
                    Dim id_estructura_categoria As Integer = NuevoCandidatos.insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, categoria_nodo, Integer.Parse(id_estructura_nodo))

                    ' Expands and sorts the root's children so the added BAJAS node appears in
                    ' order.
                    treeview_selections.SelectedNode.Expand()
                    NuevoCandidatos.ordenar_nodos(treeview_selections.SelectedNode)

                    ' Passes the employee's node and structure ids with the new category entry as
                    ' the last argument. This ties the employee to the category under BAJAS.
                    Dim id_nodo_insert As Integer = NuevoCandidatos.update_insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, id_nodo, id_estructura, id_estructura_categoria)

                Else

                    ' Looks for a category matching the parent category text inside the existing
                    ' section. A result of -1 means none was found.
                    Dim categoria_exist_id As Integer = NuevoCandidatos.Buscador_nodo_en_bbdd(padre_categoria.Text, bajas_nodo)

                    If categoria_exist_id <> -1 Then
                        Dim id_nodo_insert As Integer = NuevoCandidatos.update_insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, id_nodo, id_estructura, categoria_exist_id)
                    Else

                        ' Same creation steps as the new-section branch, but the category goes
                        ' under the existing section id, parsed from text.
                        Dim id_padre_categoria = ConsultasCaptador.consulta_string("SELECT id_categoria FROM cptcn_categorias WHERE f_eliminar IS NULL AND descripcion = '" & padre_categoria_text &
                                                                               "'", "id_categoria")
                        Dim categoria_nodo As Integer = NuevoCandidatos.insert_nodo("cptcn_categorias", "id_categoria", id_padre_categoria, "3")
                        Dim id_estructura_categoria = NuevoCandidatos.insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, categoria_nodo, Integer.Parse(bajas_nodo))

                        Dim id_nodo_insert As Integer = NuevoCandidatos.update_insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, id_nodo, id_estructura, id_estructura_categoria)

                    End If
                End If

                ' The column names match cptcn_listados fields. The single row sets the flags, the
                ' confirmado text, the structure id, the creator and the current time.
                Dim data_listado As DataTable = New DataTable
                data_listado.Columns.Add("baja")
                data_listado.Columns.Add("reserva")
                data_listado.Columns.Add("confirmado")
                data_listado.Columns.Add("id_estructura")
                data_listado.Columns.Add("e_crear")
                data_listado.Columns.Add("f_crear")
                data_listado.Rows.Add(baja, reserva, "Baja Listado", id_estructura, _auth_id, Now)

                ' Finds the employee's live listing row for this process. The id, possibly empty,
                ' is handed to update_insert_select_tabla along with the row, and its return
                ' replaces it.
                Dim id_listado_nodo As String = ConsultasCaptador.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_proceso_seleccion = " & id_proceso_seleccion & " 
AND id_estructura = " & id_estructura, "id_listado")

                id_listado_nodo = ConsultasCaptador.update_insert_select_tabla(data_listado, "cptcn_listados", "id_listado", id_listado_nodo)

                ' Counts only employees that reached the listing write.
                resultado = resultado + 1
            End If

        Next

        MsgBox("Se han pasado a baja en el listado " & resultado & " empleados")
    End Sub

    ''' <summary>
    ''' Works like the Baja button, but with section element 9 ("NO DISPONIBLE"), baja 0 and
    ''' confirmado "No disponible". The selection here is the set of checked nodes found under the
    ''' root tagged 0.
    ''' </summary>
    Private Sub bt_no_disponible_Click(sender As Object, e As EventArgs) Handles bt_no_disponible.Click
        Dim ConsultasCaptador As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim NuevoCandidatos As SeleccionPersonal = New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        Dim treeview_selections As TreeView = New TreeView

        For Each c As TreeView In Me.ObtenerControles(Of TreeView)(formllamador)
            If c.Name = id_proceso_seleccion Then
                treeview_selections = c
                Exit For
            End If
        Next

        Dim resultado = 0

        Dim selected_root As TreeNode = Nothing

        ' Root is the top-level node tagged 0. If several carry that tag, the last one in order is
        ' kept.
        For Each root_node As TreeNode In treeview_selections.Nodes
            If root_node.Tag = 0 Then
                selected_root = root_node
            End If
        Next

        ' FlattenBreadth returns the nodes under the root as a list. Only checked ones are kept
        ' below.
        Dim nodes_data As List(Of TreeNode) = NuevoCandidatos.FlattenBreadth(selected_root)
        Dim nodos_seleccionados As New List(Of TreeNode)
        Dim hay_nodos As Boolean = False

        For Each nodo As TreeNode In nodes_data
            If nodo.Checked = True Then
                hay_nodos = True
                nodos_seleccionados.Add(nodo)
            End If

        Next

        If Not hay_nodos Then
            MsgBox("Selecciona un empleado al menos")
            Exit Sub
        End If

        For Each node As TreeNode In nodos_seleccionados

            If node.Tag = "1000" Then
                Dim baja = 0
                Dim reserva = 0
                Dim id_estructura As Integer = node.Name
                Dim id_nodo As Integer = ConsultasCaptador.consulta_string("SELECT e.id_nodo FROM cptcn_nodo_estructura as e WHERE e.id_estructura = " & id_estructura, "id_nodo")

                Dim id_tabla As Integer = ConsultasCaptador.consulta_string("SELECT n.id_tabla FROM cptcn_nodos as n WHERE n.id_nodo = " & id_nodo, "id_tabla")
                Dim sql_nodo = ConsultasCaptador.consulta_string("SELECT n.sql FROM cptcn_nodos as n WHERE n.id_nodo = " & id_nodo, "sql")

                Dim empleado As String = ConsultasCaptador.consulta_string(sql_nodo, "nombre_completo")

                Dim node_selection As TreeNode = NuevoCandidatos.Buscador_nodo_por_name(id_estructura, treeview_selections)
                Dim padre_categoria = NuevoCandidatos.nodo_padre_categoria(node_selection, treeview_selections)
                Dim padre_subcapitulo = NuevoCandidatos.nodo_padre_subacpitulo(node_selection, treeview_selections)
                Dim padre_categoria_text = padre_categoria.Text.Replace("\", "\\").Replace("'", "''")

                ' Comprobamos si existe el apartado de no disponible
                ' **********************************************************************************************
                Dim no_disponible As String = ConsultasCaptador.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo = e.id_nodo AND n.f_eliminar IS NULL WHERE n.tabla = 
    'cptcn_2_elementos_estructura_listado' AND n.id_tabla = 9 AND e.id_proceso_seleccion = " & id_proceso_seleccion & " AND e.f_eliminar IS NULL", "id_estructura")

                ' The section lookup joins nodes to structure entries and has no LIMIT. When
                ' several entries match, consulta_string decides which one is returned.
                Dim nodo_padre_estructura As Integer = 0
                ' Si no existe hay que crear el nodo no disponible
                If no_disponible = "" Then
                    ' Element 9 identifies the "no disponible" section, with node type "1" as for
                    ' BAJAS.
                    nodo_padre_estructura = NuevoCandidatos.insert_nodo("cptcn_2_elementos_estructura_listado", "id_elemento_estructura_listado", 9, "1")
                    Dim id_estructura_padre As Integer = ConsultasCaptador.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.id_padre IS NULL AND e.f_eliminar IS NULL AND 
    e.id_proceso_seleccion = " & id_proceso_seleccion, "id_estructura")

                    Dim id_estructura_nodo As Integer = NuevoCandidatos.insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, nodo_padre_estructura, id_estructura_padre)
                    no_disponible = id_estructura_nodo.ToString
                    Dim node_no_disponible As New TreeNode
                    node_no_disponible.Text = "NO DISPONIBLE"
                    node_no_disponible.Tag = "9"
                    node_no_disponible.Name = id_estructura_nodo

                    ' Unlike the Baja branch, the root is matched directly against
                    ' id_estructura_padre rather than queried a second time.
                    For Each root_node As TreeNode In treeview_selections.Nodes
                        If root_node.Name = id_estructura_padre.ToString Then treeview_selections.SelectedNode = root_node
                    Next
                    treeview_selections.SelectedNode.Nodes.Add(node_no_disponible)

                    Dim id_padre_categoria = ConsultasCaptador.consulta_string("SELECT id_categoria FROM cptcn_categorias WHERE f_eliminar IS NULL AND descripcion = '" & padre_categoria_text &
                                                                               "'", "id_categoria")
                    Dim categoria_nodo As Integer = NuevoCandidatos.insert_nodo("cptcn_categorias", "id_categoria", id_padre_categoria, "3")
                    ' The first category of the new section is attached to the section's structure
                    ' id.
                    Dim id_estructura_categoria As Integer = NuevoCandidatos.insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, categoria_nodo, Integer.Parse(no_disponible))

                    treeview_selections.SelectedNode.Expand()
                    NuevoCandidatos.ordenar_nodos(treeview_selections.SelectedNode)

                    Dim id_nodo_insert As Integer = NuevoCandidatos.update_insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, id_nodo, id_estructura, id_estructura_categoria)

                Else

                    ' Searches the existing section for the employee's parent category. A result
                    ' of -1 leads to creating it.
                    Dim categoria_exist_id As Integer = NuevoCandidatos.Buscador_nodo_en_bbdd(padre_categoria.Text, no_disponible)

                    If categoria_exist_id <> -1 Then
                        Dim id_nodo_insert As Integer = NuevoCandidatos.update_insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, id_nodo, id_estructura, categoria_exist_id)
                    Else

                        Dim id_padre_categoria = ConsultasCaptador.consulta_string("SELECT id_categoria FROM cptcn_categorias WHERE f_eliminar IS NULL AND descripcion = '" & padre_categoria_text &
                                                                               "'", "id_categoria")
                        Dim categoria_nodo As Integer = NuevoCandidatos.insert_nodo("cptcn_categorias", "id_categoria", id_padre_categoria, "3")
                        Dim id_estructura_categoria = NuevoCandidatos.insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, categoria_nodo, Integer.Parse(no_disponible))

                        Dim id_nodo_insert As Integer = NuevoCandidatos.update_insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, id_nodo, id_estructura, id_estructura_categoria)

                    End If
                End If

                Dim data_listado As DataTable = New DataTable
                data_listado.Columns.Add("baja")
                data_listado.Columns.Add("reserva")
                data_listado.Columns.Add("confirmado")
                data_listado.Columns.Add("id_estructura")
                data_listado.Columns.Add("e_crear")
                data_listado.Columns.Add("f_crear")
                ' baja stays 0 here, so this row marks the employee as unavailable without a baja.
                data_listado.Rows.Add(baja, reserva, "No disponible", id_estructura, _auth_id, Now)

                Dim id_listado_nodo As String = ConsultasCaptador.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_proceso_seleccion = " & id_proceso_seleccion & " 
AND id_estructura = " & id_estructura, "id_listado")

                id_listado_nodo = ConsultasCaptador.update_insert_select_tabla(data_listado, "cptcn_listados", "id_listado", id_listado_nodo)

                resultado = resultado + 1
            End If

        Next

        MsgBox("Se han pasado a No disponible en el listado " & resultado & " empleados")
    End Sub

    ''' <summary>
    ''' Returns this form's listing entry to the process root. The entry is read from id_listado and
    ''' its structure entry is moved under the root with no parent. Then baja and reserva are reset
    ''' to 0 and id_listado is replaced by the id the write returns. The tree view on the calling
    ''' form is not touched.
    ''' </summary>
    Private Sub bt_listado_Click(sender As Object, e As EventArgs) Handles bt_listado.Click
        Dim ConsultasCaptador As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim NuevoCandidatos As SeleccionPersonal = New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        Dim estado_baja_listado = 0
        Dim estado_reserva_listado = 0
        ' The process root is the live entry with a null id_padre.
        Dim id_estructura_listado As Integer = ConsultasCaptador.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.id_padre IS NULL AND e.f_eliminar IS NULL AND e.id_proceso_seleccion = " & Me.id_proceso_seleccion & "", "id_estructura")

        Dim id_estructura_actual As Integer = ConsultasCaptador.consulta_string("SELECT id_estructura FROM cptcn_listados WHERE id_listado = " & id_listado, "id_estructura")
        Dim id_nodo_estructura As Integer = ConsultasCaptador.consulta_string("SELECT e.id_nodo FROM cptcn_nodo_estructura as e WHERE e.id_estructura = " & id_estructura_actual, "id_nodo")
        Dim success As Integer = NuevoCandidatos.update_insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, id_nodo_estructura, id_estructura_actual, id_estructura_listado)

        Dim data_listado As DataTable = New DataTable
        data_listado.Columns.Add("baja")
        data_listado.Columns.Add("reserva")
        data_listado.Columns.Add("id_estructura")
        data_listado.Columns.Add("e_crear")
        data_listado.Columns.Add("f_crear")
        data_listado.Rows.Add(estado_baja_listado, estado_reserva_listado, id_estructura_actual, _auth_id, Now)

        id_listado = ConsultasCaptador.update_insert_select_tabla(data_listado, "cptcn_listados", "id_listado", id_listado)

    End Sub

    ''' <summary>
    ''' Collects every control of type T below the container, depth first. Each control comes before
    ''' its own descendants, and the container itself is never included.
    ''' </summary>
    Public Function ObtenerControles(Of T As Control)(ByVal contenedor As Control) As List(Of T)
        Dim lista As New List(Of T)

        For Each control As Control In contenedor.Controls
            If TypeOf control Is T Then
                lista.Add(DirectCast(control, T))
            End If

            ' Recursion runs for every child, including ones already added, so a T nested inside
            ' another T is found as well.
            lista.AddRange(ObtenerControles(Of T)(control))
        Next

        Return lista
    End Function

    ''' <summary>
    ''' Writes the observations text, with the creator and timestamp, into the listing row of every
    ''' checked employee node under the process root.
    ''' </summary>
    Private Sub bt_observaciones_listado_Click(sender As Object, e As EventArgs) Handles bt_observaciones_listado.Click
        Dim ConsultasCaptador As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim observaciones As String = IIf(Me.tb_observaciones_listado.Text = "", "", Me.tb_observaciones_listado.Text)
        Dim data_listado As DataTable = New DataTable
        data_listado.Columns.Add("observaciones_listado")
        data_listado.Columns.Add("e_crear")
        data_listado.Columns.Add("f_crear")
        ' One row is reused for each employee, so all of them receive the same text and the same
        ' timestamp.
        data_listado.Rows.Add(observaciones, _auth_id, Now)

        Dim treeview_selections As TreeView = New TreeView

        For Each c As TreeView In Me.ObtenerControles(Of TreeView)(formllamador)
            If c.Name = id_proceso_seleccion Then
                treeview_selections = c
                Exit For
            End If
        Next

        Dim resultado = 0

        Dim selected_root As TreeNode = Nothing

        For Each root_node As TreeNode In treeview_selections.Nodes
            If root_node.Tag = 0 Then
                selected_root = root_node
            End If
        Next

        ' Here FlattenBreadth is called through the class name, while the No disponible button
        ' calls it on an instance.
        Dim nodes_data As List(Of TreeNode) = SeleccionPersonal.FlattenBreadth(selected_root)
        Dim nodos_seleccionados As New List(Of TreeNode)
        Dim hay_nodos As Boolean = False

        For Each nodo As TreeNode In nodes_data
            If nodo.Checked = True Then
                hay_nodos = True
                nodos_seleccionados.Add(nodo)
            End If

        Next

        If Not hay_nodos Then
            MsgBox("Selecciona un empleado al menos")
            Exit Sub
        End If

        For Each node As TreeNode In nodos_seleccionados

            If node.Tag = "1000" Then

                ' An empty Name means the tree no longer matches the stored structure. A message
                ' is shown for each such node and it is not counted.
                If node.Name <> "" Then
                    ' Only live listing rows for this process and structure are matched. With no
                    ' match, update_insert_select_tabla receives the empty id.
                    Dim id_listado_nodo As String = ConsultasCaptador.consulta_string("SELECT id_listado FROM cptcn_listados WHERE id_proceso_seleccion = " & id_proceso_seleccion & " AND id_estructura = " & node.Name & " AND f_eliminar IS NULL;", "id_listado")
                    id_listado_nodo = ConsultasCaptador.update_insert_select_tabla(data_listado, "cptcn_listados", "id_listado", id_listado_nodo)
                    resultado = resultado + 1
                Else
                    MsgBox("El empleado ha cambiado la estructura y no está actualizada, cierre el formulario y vuelve a entrar. Puedes copiar las observaciones y pegarlas una vez abierto de nuevo el formulario")
                End If

            End If

        Next

        ' The count includes only nodes that had a Name and reached the write.
        MsgBox("Observaciones añadidas a " & resultado & " empleados")

    End Sub
End Class
