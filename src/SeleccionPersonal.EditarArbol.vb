' Edits a selection-process tree shown in a TreeView and keeps its rows in cptcn_nodos,
' cptcn_nodo_estructura and cptcn_listados in step with it. A right click builds a context menu
' that depends on the node's Tag. Deleting soft-deletes the selected node's subtree by stamping
' e_eliminar and f_eliminar. Drag-and-drop re-parents a node by rewriting its structure row and
' then repointing the rows whose id_padre still holds the old id. A node's Name carries its
' id_estructura. Each database helper builds its own ConsultasCaptador from id_asunto_, _auth_id
' and id_cliente_.
Imports MySqlConnector
Imports Renci.SshNet
Imports System.ComponentModel.Design
Imports System.Data.SqlClient
Imports System.DirectoryServices

Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only when the user holds the "Eliminar nodo" permission and confirms. It finds the tree
    ''' and its root, and requires at least one checked node below the root. For each checked node
    ''' it collects the ids of the currently selected node and all its descendants, soft-deletes
    ''' each one's structure row, node row and any live listing, and then detaches the selected node
    ''' from the TreeView.
    ''' </summary>
    Private Sub eliminar_nodo()
        Dim nombre_funcion As String = "Eliminar nodo"
        Dim panel_inicio = New Panel_Inicio
        ' Reloads the permission list into _permisos_cptcn on every call instead of reusing the
        ' value already in the field.
        _permisos_cptcn = panel_inicio.recuperar_permisos_cptcn(_auth_id)
        If _permisos_cptcn.Contains(nombre_funcion) = False Then
            MsgBox("No tiene acceso a " & nombre_funcion)
            Exit Sub
        End If


        ' Only Yes falls through; any other answer leaves without touching the tree or the
        ' database.
        If MsgBox("Si acepta elimina el nodo seleccionado y todos sus hijos. Continuar", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

        Else
            Exit Sub
        End If

        Dim consultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim splc = New SplitContainer
        splc = seleccinar_splitcontainer_activo()
        Dim trw = New TreeView
        ' If Panel1 holds several TreeViews, the last one found is used. If it holds none, trw
        ' stays an empty TreeView with no SelectedNode, and the next check exits.
        For Each ctl As Control In ObtenerControles(Of TreeView)(splc.Panel1)
            trw = ctl
        Next

        If IsNothing(trw.SelectedNode) Then
            Exit Sub
        End If
        Dim cnt_nodos As Integer = 0
        Dim fn = New TreeNode

        ' The root is the top-level node whose Tag equals 0; if there are several, the last one
        ' wins. With no match, fn is a childless TreeNode, the flattened list is empty, and the
        ' user gets the "select a node" message.
        For Each n As TreeNode In trw.Nodes
            If n.Tag = 0 Then
                fn = n
            End If
        Next

        ' FlattenBreadth leaves out fn itself, so checking the root alone does not count as a
        ' selection.
        Dim lista_nodos = FlattenBreadth(fn)

        Dim chk_boolean As Boolean = False
        For Each n As TreeNode In lista_nodos
            If n.Checked = True Then
                chk_boolean = True
            End If
        Next

        If chk_boolean = False Then
            MsgBox("Selecciona un nodo al menos")
            Exit Sub
        End If

        For Each n As TreeNode In lista_nodos
            If n.Checked = True Then
                '***eliminar nodo
                lista_nodos_hijo.Clear()
                ' recorrer_nodo appends to lista_nodos_hijo and returns that same list. The Clear
                ' just above keeps ids from an earlier checked node from being processed twice.
                lista_nodos_hijo = recorrer_nodo(trw.SelectedNode)
                For Each l As String In lista_nodos_hijo
                    ' Node names hold id_estructura values; a non-numeric Name makes CInt throw.
                    Dim id_estructura As Integer = CInt(l)


                    '***consulto id_nodo

                    Dim id_nodo = CInt(consultasCaptador.consulta_string("SELECT id_nodo FROM cptcn_nodo_estructura WHERE id_estructura = " & id_estructura, "id_nodo"))


                    '***elimino estructura
                    delete_estructura(id_estructura)
                    '***elimino nodo
                    delete_nodo(id_nodo)

                    Dim r As Boolean = False

                    ' Passing -1 as cod_empleado selects the lookup by id_estructura, so the
                    ' process id argument is not used here.
                    r = existe_en_listado(id_estructura, -1, -1)

                    If r = True Then
                        ' Listings are soft-deleted only when a live row exists for this structure
                        ' id.
                        delete_listado(id_estructura)
                    End If
                Next

                ' The node removes itself from its parent (Nodes.Remove only finds top-level nodes on Mono).
                trw.SelectedNode.Remove()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Depth-first preorder walk that adds each Name once. Each child is added before the
    ''' recursion, so the recursive call's own add is skipped. Example: A with children B (which has
    ''' child C) and D yields A, B, C, D.
    ''' </summary>
    Private Function recorrer_nodo(nodo As TreeNode) As ArrayList

        If Not lista_nodos_hijo.Contains(nodo.Name) Then
            lista_nodos_hijo.Add(nodo.Name)
        End If

        For Each child As TreeNode In nodo.Nodes
            If Not lista_nodos_hijo.Contains(child.Name) Then
                lista_nodos_hijo.Add(child.Name)
                Call recorrer_nodo(child)
            End If
        Next
        Return lista_nodos_hijo
    End Function
    ''' <summary>
    ''' Works in two modes. With cod_empleado = -1 it looks for a live listing by id_estructura;
    ''' otherwise it looks by employee and process. It returns True when the query gives back a
    ''' non-empty id_listado and treats an empty result as no row.
    ''' </summary>
    Public Function existe_en_listado(id_estructura As Integer, cod_empleado As Integer, id_proceso_seleccion As Integer) As Boolean

        Dim consultasCaptador_buscar = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim bExisteEmpleado As Boolean = False

        Dim id_carga_empleado As String = ""
        If cod_empleado = -1 Then
            id_carga_empleado = consultasCaptador_buscar.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_estructura = " & id_estructura, "id_listado")
        Else
            id_carga_empleado = consultasCaptador_buscar.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND cod_empleado = " & cod_empleado & " AND id_proceso_seleccion = " & id_proceso_seleccion, "id_listado")
        End If


        If id_carga_empleado.Length > 0 Then
            bExisteEmpleado = True
        End If

        Return bExisteEmpleado
    End Function
    ''' <summary>
    ''' Returns the descendants of tree in breadth-first order, without tree itself, or Nothing when
    ''' tree is Nothing. Example: root R with children A (which has child A1) and B gives A, B, A1.
    ''' </summary>
    Function FlattenBreadth(ByVal tree As TreeNode) As List(Of TreeNode)
        If IsNothing(tree) Then Return Nothing
        Dim nodes As New List(Of TreeNode)
        Dim queue As New Queue(Of TreeNode)

        For Each node As TreeNode In tree.Nodes
            queue.Enqueue(node)
        Next

        Dim node_ As TreeNode
        While queue.Count > 0
            node_ = queue.Dequeue()
            nodes.Add(node_)

            For Each subNode As TreeNode In node_.Nodes
                queue.Enqueue(subNode)
            Next
        End While

        Return nodes
    End Function

    Sub trw_ItemDrag(sender As Object, e As ItemDragEventArgs)
        ' Starts a move drag that carries the dragged TreeNode as its data.
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    Sub trw_DragEnter(sender As Object, e As DragEventArgs)
        ' Accepts only TreeNode payloads; any other data shows the no-drop cursor.
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            e.Effect = DragDropEffects.Move
        Else : e.Effect = DragDropEffects.None
        End If
    End Sub

    Sub trw_DragOver(sender As Object, e As DragEventArgs)
        If (e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True)) Then
            Dim tree As TreeView = CType(sender, TreeView)
            ' e.X and e.Y are screen coordinates, so they are converted before hit-testing the
            ' node under the cursor.
            Dim pt As Point = CType(sender, TreeView).PointToClient(New Point(e.X, e.Y))
            Dim dnode As TreeNode = tree.GetNodeAt(pt)

            ' The hovered node becomes the selection, and DragDrop later reads it as the drop
            ' target. The effect is recomputed only when the hovered node changes, so it keeps its
            ' last value while the cursor stays on the same node.
            If Not tree.SelectedNode Is dnode Then
                tree.SelectedNode = dnode

                Dim nodoseleccionado As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)

                ' Walks from the target up to the root. If the dragged node is the target or one
                ' of its ancestors, the drop is refused, because it would make the node its own
                ' descendant. Over empty space dnode is Nothing, the loop is skipped, and Move is
                ' allowed.
                While Not dnode Is Nothing
                    If dnode Is nodoseleccionado Then
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End If
                    dnode = dnode.Parent
                End While
                e.Effect = DragDropEffects.Move
            End If
        End If
    End Sub
    Sub trw_DragDrop(sender As Object, e As DragEventArgs)
        If Not (e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True)) Then
            Exit Sub
        End If

        Dim target As TreeView = CType(sender, TreeView)
        Dim source As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
        ' The drop target is whatever DragOver last selected, not a fresh hit test.
        Dim nodo_tgt As TreeNode = target.SelectedNode

        ' bloqueo_nodo decides whether this source and target pair may be combined; when it
        ' returns True, nothing changes.
        Dim Bl As Boolean = bloqueo_nodo(nodo_tgt, source)

        If Bl = True Then
            MsgBox("no se puede insertar la opcion seleccionada")
            Exit Sub
        End If

        Dim consultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)


        Dim tb_padre = New TabControl
        tb_padre = seleccionar_tcinicio(spc_gestion_principal)
        Dim tb_actual = New TabPage
        tb_actual = seleccionar_tabpage_activo(tb_padre)

        ' The process id is the part of the active tab page's Name before "#"; for example, "12#x"
        ' gives 12.
        Dim id_proceso_seleccion_ = CInt(tb_actual.Name.Split("#")(0))
        ' Despite its name, id_nodo_tgt holds the dragged node's id_estructura, which is read from
        ' source.Name.
        Dim id_nodo_tgt As Integer = CInt(source.Name)


        Dim id_nodo = CInt(consultasCaptador.consulta_string("SELECT id_nodo FROM cptcn_nodo_estructura WHERE id_estructura = " & id_nodo_tgt, "id_nodo"))

        Dim id_estructura_padre As Integer = CInt(nodo_tgt.Name)

        ' Writes the structure row for the node under its new parent, nodo_tgt's id_estructura.
        ' The id that comes back becomes the node's new Name and the new parent id for the rows
        ' that pointed at the old one.
        Dim new_id_penultimo_nivel As Integer = update_insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion_, id_nodo, id_nodo_tgt, id_estructura_padre)

        ' Remove detaches the node from its old parent so it can be added under the target.
        ' Dropping onto empty space adds it at the top level.
        source.Remove()
        source.Name = new_id_penultimo_nivel
        If nodo_tgt Is Nothing Then
            target.Nodes.Add(source)
        Else
            nodo_tgt.Nodes.Add(source)
        End If

        If source.Tag >= "1000" Then
            ' Repoints the live rows whose id_padre still holds the old id_estructura to the new
            ' one, so the moved node's subtree stays attached in the database.
            consultasCaptador.ejecutar_update("UPDATE cptcn_nodo_estructura SET id_padre = " & new_id_penultimo_nivel & " WHERE f_eliminar IS NULL AND id_padre = " & id_nodo_tgt)
            accion_empleado_listado(source, 2, id_nodo_tgt, 0, 0)

        Else
            ' For every descendant of the moved node, the same repointing update runs. Descendants
            ' whose Tag is at or above "1000" also get accion_empleado_listado with action 2 and
            ' their own id_estructura.
            For Each nodo As TreeNode In FlattenBreadth(source)
                With nodo
                    If Not .Tag >= "1000" Then
                        consultasCaptador.ejecutar_update("UPDATE cptcn_nodo_estructura SET id_padre = " & new_id_penultimo_nivel & " WHERE f_eliminar IS NULL AND id_padre = " & id_nodo_tgt)
                    Else
                        consultasCaptador.ejecutar_update("UPDATE cptcn_nodo_estructura SET id_padre = " & new_id_penultimo_nivel & " WHERE f_eliminar IS NULL AND id_padre = " & id_nodo_tgt)
                        accion_empleado_listado(nodo, 2, CInt(nodo.Name), 0, 0)
                    End If
                End With
            Next
        End If


        source.EnsureVisible()

        target.SelectedNode = source
        source.Name = new_id_penultimo_nivel

        ' Re-sorts the new siblings. For a top-level drop, source.Parent is Nothing.
        ordenar_nodos(source.Parent)
    End Sub

    ''' <summary>
    ''' Makes sure cptcn_nodos has a column named campo_id. When it is missing, the column is added
    ''' with the type that column has in tabla, together with a foreign key to tabla. The method
    ''' then inserts the node row, fills in its display name, and returns the new id_nodo.
    ''' </summary>
    Function insert_nodo(tabla As String, campo_id As String, id_tabla As Integer, tag As String) As Integer
        Dim consultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim dt_nodos = New DataTable
        dt_nodos = consultasCaptador.consulta_datatable("SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE  TABLE_NAME = 'cptcn_nodos'")

        Dim b As Boolean = True
        For Each fila As DataRow In dt_nodos.Rows
            If fila("COLUMN_NAME") = campo_id Then
                b = False
            End If
        Next

        ' b stays True only when no column of cptcn_nodos matches campo_id.
        If b = True Then
            Dim dt = New DataTable
            dt = consultasCaptador.consulta_datatable("SELECT * FROM information_schema.COLUMNS WHERE TABLE_NAME = '" & tabla & "' AND COLUMN_NAME = '" & campo_id & "'")
            For Each fila As DataRow In dt.Rows
                Dim column_name = CStr(fila("COLUMN_NAME"))
                Dim data_type = CStr(fila("DATA_TYPE"))
                Dim numeric_precision = CStr(fila("NUMERIC_PRECISION"))
                Dim numeric_scale = CStr(fila("NUMERIC_SCALE"))
                Dim column_type = CStr(fila("COLUMN_TYPE"))
                Dim column_key = CStr(fila("COLUMN_KEY"))

                ' The ALTER TABLE goes through consulta_string with an empty result column,
                ' because only its side effect is needed.
                consultasCaptador.consulta_string("ALTER TABLE cptcn_nodos ADD " & campo_id & " " & column_type & " NULL, " &
                                                   " ADD FOREIGN KEY (`" & campo_id & "`) REFERENCES `" & tabla & "` (`" & campo_id & "`) ON DELETE RESTRICT ON UPDATE CASCADE", "")
            Next
        End If


        Dim dt_insert = New DataTable
        dt_insert.Columns.Add("tabla")
        dt_insert.Columns.Add("campo_id")
        dt_insert.Columns.Add(campo_id)
        dt_insert.Columns.Add("tag")
        dt_insert.Columns.Add("e_crear")
        dt_insert.Columns.Add("f_crear")

        dt_insert.Rows.Add(tabla, campo_id, id_tabla, tag, _auth_id, Now)
        Dim id_nodo As Integer = consultasCaptador.insert_tabla(dt_insert, "cptcn_nodos")
        Dim nombre As String

        ' The display name depends on campo_id. cod_empleado uses nombre_completo and id_categoria
        ' uses descripcion. Any other key reads the column named with "id_" replaced by "cod_";
        ' for example, id_x gives cod_x.
        Select Case campo_id
            Case "cod_empleado"
                nombre = consultasCaptador.consulta_string("SELECT " & campo_id & ", nombre_completo FROM " & tabla & " WHERE " & campo_id & " = " & id_tabla & ";", "nombre_completo")
            Case "id_categoria"
                nombre = consultasCaptador.consulta_string("SELECT " & campo_id & ", descripcion FROM " & tabla & " WHERE f_eliminar IS NULL AND " & campo_id & " = " & id_tabla & ";", "descripcion")
            Case Else
                nombre = consultasCaptador.consulta_string("SELECT " & campo_id & ", " & campo_id.Replace("id_", "cod_") & " FROM " & tabla & " WHERE f_eliminar IS NULL AND " & campo_id & " = " & id_tabla & ";", campo_id.Replace("id_", "cod_"))
        End Select

        ' Single quotes in the name are doubled so they survive inside the SQL literal.
        consultasCaptador.ejecutar_update("UPDATE cptcn_nodos SET nombre = '" & Replace(nombre, "'", "''") & "' WHERE id_nodo = " & id_nodo)


        Return id_nodo

    End Function
    ''' <summary>
    ''' Inserts a structure row that links id_nodo under id_padre for the process, stamped with the
    ''' current user and time, and returns what insert_tabla gives back.
    ''' </summary>
    Function insert_estructura(tabla As String, id_proceso_seleccion As Integer, id_nodo As Integer, id_padre As Integer) As Integer

        Dim consultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim dt_estructura = New DataTable
        dt_estructura.Columns.Add("id_proceso_seleccion")
        dt_estructura.Columns.Add("id_nodo")
        dt_estructura.Columns.Add("id_padre")
        dt_estructura.Columns.Add("e_crear")
        dt_estructura.Columns.Add("f_crear")
        dt_estructura.Rows.Add(id_proceso_seleccion, id_nodo, id_padre, _auth_id, Now)

        Return consultasCaptador.insert_tabla(dt_estructura, "cptcn_nodo_estructura")
    End Function
    Function delete_nodo(id_nodo As Integer) As Integer
        Dim consultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' Soft-deletes the node only if it is still live and its tabla does not contain
        ' cptcn_proceso_seleccion, so process-level nodes are kept. The parameter is overwritten
        ' with ejecutar_update's result, and that result is returned.
        id_nodo = consultasCaptador.ejecutar_update("UPDATE cptcn_nodos SET e_eliminar = " & _auth_id & ", f_eliminar = Now() WHERE tabla NOT LIKE '%cptcn_proceso_seleccion%' AND f_eliminar IS NULL 
AND id_nodo = " & id_nodo)
        Return id_nodo
    End Function
    Function delete_estructura(id_nodo As Integer) As Integer
        Dim consultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' The id_padre IS NOT NULL filter keeps parentless structure rows from being deleted.
        Return consultasCaptador.ejecutar_update("UPDATE cptcn_nodo_estructura SET e_eliminar = " & _auth_id & ", f_eliminar = Now() WHERE id_padre IS NOT NULL AND f_eliminar IS NULL AND id_estructura =" & id_nodo)
    End Function
    Function delete_listado(id_estructura As Integer) As Integer
        Dim consultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' Besides the soft-delete stamp, it sets eliminar_registro = 1 on every live listing of
        ' the structure.
        Return consultasCaptador.ejecutar_update("UPDATE cptcn_listados SET e_eliminar = " & _auth_id & ", f_eliminar = Now(), eliminar_registro = 1 WHERE f_eliminar IS NULL AND id_estructura =" & id_estructura)
    End Function
    ''' <summary>
    ''' Passes the existing id_estructura and the new parent to update_insert_select_tabla and
    ''' returns the id it yields. DragDrop uses that id as the node's new Name.
    ''' </summary>
    Function update_insert_estructura(tabla As String, id_proceso_seleccion As Integer, id_nodo As Integer, id_estructura As Integer, nuevo_id_padre As Integer) As Integer

        Dim consultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim dt_estructura = New DataTable
        dt_estructura.Columns.Add("id_proceso_seleccion")
        dt_estructura.Columns.Add("id_nodo")
        dt_estructura.Columns.Add("id_padre")
        dt_estructura.Columns.Add("e_crear")
        dt_estructura.Columns.Add("f_crear")
        dt_estructura.Rows.Add(id_proceso_seleccion, id_nodo, nuevo_id_padre, _auth_id, Now)

        id_estructura = consultasCaptador.update_insert_select_tabla(dt_estructura, "cptcn_nodo_estructura", "id_estructura", id_estructura)

        Return id_estructura
    End Function

    ''' <summary>
    ''' Appends each ancestor's Name to the form-level lista_nodos_padre_empleado, nearest first,
    ''' without clearing it. For example, C under B under A adds B and then A.
    ''' </summary>
    Function nodos_padre(n As TreeNode) As ArrayList

        Dim n_pad As New System.Windows.Forms.TreeNode

        If Not n.Parent Is Nothing Then
            n_pad = n.Parent
            lista_nodos_padre_empleado.Add(n_pad.Name)
            nodos_padre(n_pad)
        End If

        Return lista_nodos_padre_empleado

    End Function

    ''' <summary>
    ''' Needs the "Generar estructura" permission even to open the menu. Any click selects the node
    ''' and stores it in nodo_rightbutton; only a right click builds a menu. Each item carries the
    ''' node's Name in its Tag for its handler.
    ''' </summary>
    Sub rightbutton_treeview(sender As TreeView, e As TreeNodeMouseClickEventArgs)

        Dim nombre_funcion As String = "Generar estructura"
        Dim panel_inicio = New Panel_Inicio
        _permisos_cptcn = panel_inicio.recuperar_permisos_cptcn(_auth_id)
        If _permisos_cptcn.Contains(nombre_funcion) = False Then
            MsgBox("No tiene acceso a " & nombre_funcion)
            Exit Sub
        End If

        Dim consultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim tree = New TreeView
        Dim ncn = New TreeNode
        Dim contextMenuStrip1 As New ContextMenuStrip

        tree = sender
        ncn = e.Node
        tree.SelectedNode = ncn
        nodo_rightbutton = ncn

        ' The root (Tag "0") gets only "Cambiar orden" and "Buscar nodo". Every other node gets
        ' items chosen by its Tag, plus "Eliminar".
        If Not ncn.Tag = "0" Then
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim p As Point

                If ncn.Tag = "1000" Then
                    Dim noNODO_VACIO As New ToolStripMenuItem
                    noNODO_VACIO.Text = "Ficha listado"
                    noNODO_VACIO.Tag = ncn.Name
                    contextMenuStrip1.Items.Add(noNODO_VACIO)
                    AddHandler noNODO_VACIO.Click, AddressOf asignar_evento_dinamico_treeview


                    Dim NODO_VACIO2 As New ToolStripMenuItem
                    NODO_VACIO2.Text = "Ficha Individual"
                    NODO_VACIO2.Tag = ncn.Name
                    contextMenuStrip1.Items.Add(NODO_VACIO2)
                    AddHandler NODO_VACIO2.Click, AddressOf ficha_individual_nodo

                ElseIf ncn.Tag = "1001" Then
                    Dim NODO_VACIO_EMPLEADO As New ToolStripMenuItem
                    NODO_VACIO_EMPLEADO.Text = "Definir Empleado Vacio"
                    NODO_VACIO_EMPLEADO.Tag = ncn.Name
                    contextMenuStrip1.Items.Add(NODO_VACIO_EMPLEADO)
                    AddHandler NODO_VACIO_EMPLEADO.Click, AddressOf llamar_definir_empleado_vacio
                Else
                    Dim cambiar_orden As New ToolStripMenuItem
                    cambiar_orden.Text = "Cambiar orden"
                    cambiar_orden.Tag = ncn.Name
                    contextMenuStrip1.Items.Add(cambiar_orden)
                    AddHandler cambiar_orden.Click, AddressOf ordenar_nodo
                End If
                Dim eliminar As New ToolStripMenuItem
                eliminar.Text = "Eliminar"
                ' The Eliminar item has no Tag; eliminar_nodo acts on the tree's SelectedNode,
                ' which was set above to the clicked node.
                AddHandler eliminar.Click, AddressOf eliminar_nodo
                contextMenuStrip1.Items.Add(eliminar)

                ' TreeNodeMouseClickEventArgs coordinates are already relative to the tree, so p
                ' is passed to Show as it is.
                p = New Point(e.X, e.Y)

                tree.PointToClient(p)

                If Not IsDBNull(ncn) Then
                    contextMenuStrip1.Show(tree, p)
                End If

            End If
        Else
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim cambiar_orden As New ToolStripMenuItem
                cambiar_orden.Text = "Cambiar orden"
                cambiar_orden.Tag = ncn.Name
                contextMenuStrip1.Items.Add(cambiar_orden)
                AddHandler cambiar_orden.Click, AddressOf ordenar_nodo

                Dim buscar_nodo_item As New ToolStripMenuItem
                buscar_nodo_item.Text = "Buscar nodo"
                buscar_nodo_item.Tag = ncn.Name
                contextMenuStrip1.Items.Add(buscar_nodo_item)
                AddHandler buscar_nodo_item.Click, AddressOf Buscar_nodo

                Dim p = New Point
                p = New Point(e.X, e.Y)
                tree.PointToClient(p)
                If Not IsDBNull(ncn) Then
                    contextMenuStrip1.Show(tree, p)
                End If

            End If
        End If
    End Sub

End Class
