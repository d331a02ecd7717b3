' Builds and edits the tree view that shows a selection process's structure, backed by the node
' tables of the database. llenartreeview turns flat query rows of up to five levels into nested
' nodes, and Crear_nodos_del_padre rebuilds the tree recursively from parent links. Both attach
' every node through crear_nodo, which colours employee nodes by their listing state. The two add
' routines first ask bloqueo_nodo whether the parent accepts the child's tag, then insert rows,
' add the node and call ordenar_nodos so that the stored order matches the on-screen order of the
' siblings.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading.Thread

Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each row is a path of up to five levels. A level's node is only created when its name
    ''' differs from the previous row's name at that level, so rows sharing an ancestor must arrive
    ''' together. For example, rows (A,X) then (A,Y) create A once, with X and Y under it.
    ''' </summary>
    Public Sub llenartreeview(trw As TreeView, id_proceso_seleccion As Integer)
        Dim zdb As New ConsultasCaptador(id_asunto_, Me._auth_id, id_cliente_)
        Dim trn_padre As New TreeNode


        ' The last top-level node whose Tag is 0 becomes the anchor that every level-1 node is
        ' attached under.
        For Each trn As TreeNode In trw.Nodes
            If trn.Tag = 0 Then
                trn_padre = trn
            End If
        Next

        Dim dt_datos As New DataTable
        ' cuenta_pg is a form-level counter that drives the progress bar pg, so it is reset before
        ' each fill.
        cuenta_pg = 0

        dt_datos = zdb.consulta_datatable(zdb.consulta_arbol(id_proceso_seleccion))
        Dim lt_nivel_1 As String = ""
        Dim lt_nivel_2 As String = ""
        Dim lt_nivel_3 As String = ""
        Dim lt_nivel_4 As String = ""
        Dim lt_nivel_5 As String = ""
        Dim trn_nvl_1 As New TreeNode
        Dim trn_nvl_2 As New TreeNode
        Dim trn_nvl_3 As New TreeNode
        Dim trn_nvl_4 As New TreeNode
        Dim trn_nvl_5 As New TreeNode
        ' crear_nodo attaches to whatever node is selected, so selection is the cursor that walks
        ' down the levels of each row and is reset to the anchor at the end of the row.
        trw.SelectedNode = trn_padre
        pg.Maximum = dt_datos.Rows.Count
        For Each dat_rw In dt_datos.Rows
            If Not IsDBNull(dat_rw("nivel1")) And dat_rw("nivel1").ToString() <> lt_nivel_1 Then
                Dim trn_temp As New TreeNode
                trn_temp.Name = dat_rw("nivel1")
                trn_temp.Tag = dat_rw("tag1")
                trn_temp.Text = dat_rw("nodo1")
                lt_nivel_1 = trn_temp.Name
                ' After this call the selection is the new node's parent; the next lines then move
                ' the selection to the node just remembered for this level.
                crear_nodo(trw, trw.SelectedNode, trn_temp)
                trn_nvl_1 = trn_temp
            End If
            trw.SelectedNode.Expand()
            ' When level 1 is unchanged, trn_nvl_1 still holds the node from an earlier row, so
            ' the deeper levels attach under that existing node.
            trw.SelectedNode = trn_nvl_1
            If Not IsDBNull(dat_rw("nivel2")) And dat_rw("nivel2").ToString() <> lt_nivel_2 Then
                Dim trn_temp As New TreeNode
                trn_temp.Name = dat_rw("nivel2")
                trn_temp.Tag = dat_rw("tag2")
                trn_temp.Text = dat_rw("nodo2")
                lt_nivel_2 = trn_temp.Name
                crear_nodo(trw, trw.SelectedNode, trn_temp)
                trn_nvl_2 = trn_temp
            End If
            trw.SelectedNode.Expand()
            trw.SelectedNode = trn_nvl_2
            If Not IsDBNull(dat_rw("nivel3")) And dat_rw("nivel3").ToString() <> lt_nivel_3 Then
                Dim trn_temp As New TreeNode
                trn_temp.Name = dat_rw("nivel3")
                trn_temp.Tag = dat_rw("tag3")
                trn_temp.Text = dat_rw("nodo3")
                lt_nivel_3 = trn_temp.Name
                crear_nodo(trw, trw.SelectedNode, trn_temp)
                trn_nvl_3 = trn_temp
            End If
            trw.SelectedNode.Expand()
            trw.SelectedNode = trn_nvl_3
            If Not IsDBNull(dat_rw("nivel4")) And dat_rw("nivel4").ToString() <> lt_nivel_4 Then
                Dim trn_temp As New TreeNode
                trn_temp.Name = dat_rw("nivel4")
                trn_temp.Tag = dat_rw("tag4")
                trn_temp.Text = dat_rw("nodo4")
                lt_nivel_4 = trn_temp.Name
                crear_nodo(trw, trw.SelectedNode, trn_temp)
                trn_nvl_4 = trn_temp
            End If
            trw.SelectedNode.Expand()
            trw.SelectedNode = trn_nvl_4
            If Not IsDBNull(dat_rw("nivel5")) And dat_rw("nivel5").ToString() <> lt_nivel_5 Then
                Dim trn_temp As New TreeNode
                trn_temp.Name = dat_rw("nivel5")
                trn_temp.Tag = dat_rw("tag5")
                trn_temp.Text = dat_rw("nodo5")
                lt_nivel_5 = trn_temp.Name
                ' Level 5 has no deeper level, so its node is not kept for later rows.
                crear_nodo(trw, trw.SelectedNode, trn_temp)
            End If
            trw.SelectedNode.Expand()
            trw.SelectedNode = trn_padre
            cuenta_pg = cuenta_pg + 1
            ' Lets the form repaint and update the progress bar between rows during a long fill.
            Application.DoEvents()
            ' The guard keeps Value from exceeding Maximum, which equals the row count.
            If cuenta_pg <= pg.Maximum Then
                pg.Value = cuenta_pg
            End If

        Next
        lt_nivel_1 = Nothing
        lt_nivel_2 = Nothing
        lt_nivel_3 = Nothing
        lt_nivel_4 = Nothing
        lt_nivel_5 = Nothing
        trn_nvl_1 = Nothing
        trn_nvl_2 = Nothing
        trn_nvl_3 = Nothing
        trn_nvl_4 = Nothing
        trn_nvl_5 = Nothing
        Dim res As New Resumenes(id_asunto_, Me._auth_id, id_cliente_, id_proceso_seleccion, Me)

    End Sub
    ''' <summary>
    ''' Re-runs the full query for the process at every call and filters in memory. Each child found
    ''' gets its id_estructura as its Name and is then used as the parent of the next call. For
    ''' example, parent 7 with children 12 and 15 recurses with 12 and then with 15, descending
    ''' until a filter returns no rows.
    ''' </summary>
    Public Sub Crear_nodos_del_padre(trw As TreeView, indice_padre As Integer, nodo_padre As TreeNode, id_proceso_seleccion As Integer)
        Dim zdp As New ConsultasCaptador(id_asunto_, Me._auth_id, id_cliente_)
        Dim dt_padre_hijo As New DataTable
        dt_padre_hijo.TableName = "arbol"
        ' The query fills puesto only for rows tagged 1000, taking the position from
        ' cptcn_categorias_jr first and then from the spreadsheet table, or an empty string. Other
        ' rows get NULL, which prints as empty inside the parentheses.
        dt_padre_hijo = zdp.consulta_datatable("WITH v AS ( SELECT id_empleado, id_puesto, puesto_solvirel AS puesto FROM excel_empleados_categoria_superior), 
										c AS ( SELECT c.cod_empleado, c.id_puesto, p.puesto FROM cptcn_categorias_jr AS c LEFT JOIN fr_puestos AS p ON p.id_puesto = c.id_puesto WHERE c.f_eliminar IS NULL)
								SELECT b.id_proceso_seleccion, b.id_estructura, b.id_padre, n.tag, b.id_nodo, n.nombre, if(n.tag='1000', IFNULL(c.puesto, IFNULL( v.puesto, '' )), NULL) AS puesto, b.orden 
								FROM cptcn_nodo_estructura AS b 
								LEFT JOIN cptcn_nodos AS n ON n.id_nodo = b.id_nodo 
								LEFT JOIN v ON v.id_empleado = n.id_tabla 
								LEFT JOIN c ON c.cod_empleado = n.id_tabla 
								WHERE b.f_eliminar IS NULL AND b.id_proceso_seleccion = " & id_proceso_seleccion & " ORDER BY b.id_proceso_seleccion")
        Dim ds_padre_hijo As New DataSet
        ds_padre_hijo.Tables.Add(dt_padre_hijo)
        Dim dv_padres_hijos As New DataView(ds_padre_hijo.Tables("Table1"))
        ' The filter keeps only the rows whose id_padre equals the requested parent index.
        dv_padres_hijos.RowFilter = ds_padre_hijo.Tables("Table1").Columns("id_padre").ColumnName() & " = " & indice_padre
        Dim trn_nodos_hijo As TreeNode
        For Each dr As DataRowView In dv_padres_hijos
            trn_nodos_hijo = New TreeNode
            trn_nodos_hijo.Name = dr("id_estructura").ToString.Trim
            trn_nodos_hijo.Text = dr("nombre").ToString.Trim & " (" & dr("puesto").ToString.Trim & ")"
            trn_nodos_hijo.Tag = dr("tag").ToString.Trim
            crear_nodo(trw, nodo_padre, trn_nodos_hijo)
            Crear_nodos_del_padre(trw, trn_nodos_hijo.Name, trn_nodos_hijo, id_proceso_seleccion)
        Next
    End Sub
    ''' <summary>
    ''' Employee nodes (Tag 1000) are styled before they are attached. The node's Name is read as
    ''' its id_estructura, and the tree's Name is read as the process id.
    ''' </summary>
    Public Sub crear_nodo(trw As TreeView, trn_padre As TreeNode, trn_nuevo As TreeNode)
        Dim zdp As New ConsultasCaptador(id_asunto_, Me._auth_id, id_cliente_)
        If trn_nuevo.Tag = "1000" Then 'Si pertenece al empleado
            'coloreamos los empleados según su estado.
            Dim estado As String = ""
            Dim dt_listado As New DataTable
            Dim cod_empleado As Integer = zdp.consulta_string("SELECT n.cod_empleado FROM cptcn_nodos as n LEFT JOIN cptcn_nodo_estructura as e on e.id_nodo=n.id_nodo WHERE e.f_eliminar IS NULL AND e.id_estructura = " & trn_nuevo.Name, "cod_empleado")
            dt_listado = zdp.consulta_datatable("SELECT id_listado, id_estructura, confirmado FROM cptcn_listados WHERE f_eliminar IS NULL AND cod_empleado = " & cod_empleado & " AND id_proceso_seleccion = " & trw.Name)
            ' If several listing rows match this structure node, the last one with a non-empty
            ' confirmado wins.
            For Each dr As Object In dt_listado.Rows
                If dr("id_estructura") = trn_nuevo.Name And dr("confirmado").ToString.Length > 0 Then
                    estado = dr("confirmado")
                End If
            Next
            ' Only these four states change colours; any other value, or no matching row, leaves
            ' the default colours.
            If estado = "Confirmado" Then
                trn_nuevo.BackColor = Color.PaleGreen
                trn_nuevo.ForeColor = Color.DarkGreen
            ElseIf estado = "Pendiente" Then
                trn_nuevo.BackColor = Color.PaleTurquoise
                trn_nuevo.ForeColor = Color.DodgerBlue
            ElseIf estado = "No disponible" Then
                trn_nuevo.BackColor = Color.PaleGoldenrod
                trn_nuevo.ForeColor = Color.DarkGoldenrod
            ElseIf estado = "Baja Listado" Then
                trn_nuevo.BackColor = Color.LightPink
                trn_nuevo.ForeColor = Color.DarkRed
            End If
            ' Counts every listing row of the employee in this process, not only those for this
            ' node, so two placements make both nodes bold.
            If dt_listado.Rows.Count > 1 Then
                trn_nuevo.NodeFont = New Font(trw.Font, FontStyle.Bold)  'Empleado aparece más de una vez en el proceso.
            End If
        End If
        ' Leaves the parent selected, which llenartreeview relies on before it moves the selection
        ' itself.
        trw.SelectedNode = trn_padre
        trw.SelectedNode.Nodes.Add(trn_nuevo)

    End Sub
    ''' <summary>
    ''' Renumbers the orden column of the children of nodo to 1, 2, 3… in their on-screen order. A
    ''' child with no matching active row is skipped without taking a number. For example, children
    ''' 40, 41 and 44 get 1, 2 and 3, so a node just appended at the end gets the last number.
    ''' </summary>
    Public Sub ordenar_nodos(nodo As TreeNode)
        Dim zdp As New ConsultasCaptador(id_asunto_, Me._auth_id, id_cliente_)
        Dim dt_orden_de_nodos As New DataTable
        dt_orden_de_nodos = zdp.consulta_datatable("SELECT * FROM cptcn_nodo_estructura WHERE f_eliminar IS NULL AND id_padre = " & nodo.Name & " ORDER BY orden")
        ' Despite its name, this variable is only the running position counter, starting at 1.
        Dim id_proceso_seleccion As Integer = 1
        For Each hijo As TreeNode In nodo.Nodes
            For Each orden In dt_orden_de_nodos.Rows
                If hijo.Name = orden("id_estructura") Then
                    zdp.ejecutar_update("UPDATE cptcn_nodo_estructura SET orden = " & id_proceso_seleccion & " WHERE f_eliminar IS NULL AND id_estructura = " & hijo.Name)
                    id_proceso_seleccion += 1
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns True only when the child's tag appears in the list of tags blocked under the parent (the callers then refuse it).
    ''' Root (Tag "0") and employee (Tag "1000") parents use fixed lists. Any other parent reads its
    ''' list from its configuration row.
    ''' </summary>
    Public Function bloqueo_nodo(padre As TreeNode, hijo As TreeNode) As Boolean
        Dim zdp As New ConsultasCaptador(id_asunto_, Me._auth_id, id_cliente_)
        Dim bloqueado As Boolean = True
        Dim arrbloqueados As New ArrayList
        Dim bloqueados As String
        If padre.Tag = "0" Then
            bloqueados = "1000,1001,3,4"
        ElseIf padre.Tag = "1000" Then
            bloqueados = "1000,1001,0,1,2,3,4,5"
        Else
            ' Any other parent's Tag is used as the id of its configuration row, whose
            ' limitar_nodo holds the comma-separated blocked tags.
            bloqueados = zdp.consulta_string("SELECT c.limitar_nodo FROM cptcn_2_configurar_estructura as c WHERE c.id_configurar_estructura = " & padre.Tag, "limitar_nodo")
        End If
        ' The list is split on commas and duplicates are dropped. Entries are not trimmed, so they
        ' must match the child's tag text exactly; for example, under a root parent a child tagged
        ' "1001" is refused and one tagged "2" is allowed.
        Dim tamaño As Integer = bloqueados.Split(",").Count
        Dim tag_evaluar As String
        For i = 0 To tamaño - 1
            If Not arrbloqueados.Contains(bloqueados.Split(",")(i)) Then
                arrbloqueados.Add(bloqueados.Split(",")(i))
            End If
        Next
        tag_evaluar = hijo.Tag
        If Not arrbloqueados.Contains(tag_evaluar) Then
            bloqueado = False
        End If


        Return bloqueado
    End Function
    ''' <summary>
    ''' Adds a node described by a clicked button: its Name is read as the node id, its Text as a
    ''' provisional caption, and its Tag as the node type. Nothing is written to the database when
    ''' nothing is selected or bloqueo_nodo refuses the tag.
    ''' </summary>
    Public Sub añadir_nodo(bt As Button, tabla As String, campo_id As String)
        Dim zdp As New ConsultasCaptador(id_asunto_, Me._auth_id, id_cliente_)
        'Comprobamos que hay un splitcontainer activo:
        Dim spc_activo As New SplitContainer
        spc_activo = seleccinar_splitcontainer_activo()
        'Comprobamos que hay un treeView activo.
        Dim trw_activo As New TreeView
        ' The loop keeps the last TreeView found in the panel.
        For Each trw As Control In ObtenerControles(Of TreeView)(spc_activo.Panel1)
            trw_activo = trw
        Next
        If IsNothing(trw_activo.SelectedNode) Then
            Exit Sub
        End If
        'Seleccionamos la TabPage activa.
        Dim tcinicio As New TabControl
        tcinicio = seleccionar_tcinicio(spc_gestion_principal)
        Dim tppadre As New TabPage
        tppadre = seleccionar_tabpage_activo(tcinicio)
        ' The active tab's Name starts with the process id before '#'; for example "25#…" gives
        ' 25.
        Dim id_proceso_seleccion As Integer = tppadre.Name.Split("#")(0)
        'Calculamos el id_estructura que va a tener.
        Dim id_nodo As Integer = bt.Name
        Dim trn_nuevo As New TreeNode
        trn_nuevo.Text = bt.Text
        trn_nuevo.Tag = bt.Tag

        Dim bloqueo_por_categoria As Boolean = bloqueo_nodo(trw_activo.SelectedNode, trn_nuevo)
        If bloqueo_por_categoria Then
            MsgBox("no se puede insertar la opcion seleccionada")
            Exit Sub
        End If
        ' insert_nodo returns the new node's id, which insert_estructura then places under the
        ' selected node, whose Name is its id_estructura.
        Dim id_nodo_maximo As Integer = insert_nodo(tabla, campo_id, id_nodo, trn_nuevo.Tag)
        Dim id_estructura As Integer = insert_estructura(tabla, id_proceso_seleccion, id_nodo_maximo, trw_activo.SelectedNode.Name)
        trn_nuevo.Name = id_estructura
        ' The node shows the name stored for it (a category's descripcion, as after a refresh),
        ' which is what the listing actions look categories up by.
        Dim cnx As New Conexion
        Dim sentencia As New MySqlConnector.MySqlCommand("SELECT nombre FROM cptcn_nodos WHERE id_nodo = @id_nodo", cnx.conexion)
        sentencia.Parameters.AddWithValue("@id_nodo", id_nodo_maximo)
        ' If the lookup returns nothing, the caption becomes an empty string.
        trn_nuevo.Text = If(sentencia.ExecuteScalar(), "").ToString
        cnx.cerrarConexion()
        trw_activo.SelectedNode.Nodes.Add(trn_nuevo)
        trw_activo.SelectedNode.Expand()
        'Ahora lo ordenamos:
        ordenar_nodos(trw_activo.SelectedNode)
        ' Only nodes tagged 1001 trigger this listing action, with the new node's id_estructura as
        ' the third argument.
        If trn_nuevo.Tag = "1001" Then
            accion_empleado_listado(trn_nuevo, 1, trn_nuevo.Name, 0, 1)
        End If
    End Sub

    ''' <summary>
    ''' Adds the employee held in cod_empleado_estructura and nombre_empleado_estructura under the
    ''' selected node. The tab is looked up from spc_unico instead of the main container used by
    ''' añadir_nodo.
    ''' </summary>
    Public Sub añadir_nodo_empleado()
        Dim zdp As New ConsultasCaptador(id_asunto_, Me._auth_id, id_cliente_)
        Dim spc_activo As New SplitContainer
        spc_activo = seleccinar_splitcontainer_activo()
        'Comprobamos que hay un treeView activo.
        Dim trw_activo As New TreeView
        For Each trw As Control In ObtenerControles(Of TreeView)(spc_activo.Panel1)
            trw_activo = trw
        Next
        If IsNothing(trw_activo.SelectedNode) Then
            trw_activo = Nothing
            Exit Sub
        End If
        'Seleccionamos la TabPage activa.
        Dim tcinicio As New TabControl
        tcinicio = seleccionar_tcinicio(spc_unico)
        Dim tppadre As New TabPage
        tppadre = seleccionar_tabpage_activo(tcinicio)
        Dim id_proceso_seleccion As Integer = tppadre.Name.Split("#")(0)
        Dim tabla As String = "empleados"
        Dim campo_id As String = "cod_empleado"
        Dim cod_empleado As Integer = cod_empleado_estructura
        ' Despite its variable name, the query returns the employee's position, using the same
        ' preference as the tree query, and it is shown in parentheses after the name.
        Dim nombre_empleado As String = zdp.consulta_string("WITH v AS ( SELECT id_empleado, id_puesto, puesto_solvirel AS puesto FROM excel_empleados_categoria_superior WHERE id_empleado = " & cod_empleado & " ), c AS ( SELECT c.cod_empleado, c.id_puesto, p.puesto FROM cptcn_categorias_jr AS c LEFT JOIN fr_puestos AS p ON p.id_puesto = c.id_puesto WHERE c.f_eliminar IS NULL AND c.cod_empleado = " & cod_empleado & ") SELECT IFNULL(c.puesto, IFNULL( v.puesto, '' )) AS puesto FROM empleados as e LEFT JOIN c ON c.cod_empleado = e.cod_empleado LEFT JOIN v ON v.id_empleado = e.cod_empleado WHERE e.cod_empleado = " & cod_empleado, "puesto")
        Dim trn_nuevo As New TreeNode
        trn_nuevo.Text = nombre_empleado_estructura & " (" & nombre_empleado & ")"
        trn_nuevo.Tag = "1000"
        Dim bloqueo_por_categoria As Boolean = bloqueo_nodo(trw_activo.SelectedNode, trn_nuevo)
        If bloqueo_por_categoria Then
            MsgBox("no se puede insertar la opcion seleccionada")
            trn_nuevo = Nothing
            Exit Sub
        End If

        ' The user is asked to confirm before inserting an employee who is already in this
        ' process; answering No leaves everything unchanged.
        Dim comprobando As Boolean = existe_en_listado(-1, cod_empleado, id_proceso_seleccion)


        If comprobando Then
            If MsgBox("El empleado " & nombre_empleado_estructura & " ya está incluido en este proceso de selección, deseas volver a incluirlo en otro lugar del proceso", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        ' Employee nodes are stored with the employee code as their id and tag 1000, which
        ' crear_nodo later uses to colour them.
        Dim id_nodo_maximo As Integer = insert_nodo(tabla, campo_id, cod_empleado, "1000")
        Dim id_estructura As Integer = insert_estructura(tabla, id_proceso_seleccion, id_nodo_maximo, trw_activo.SelectedNode.Name)
        trn_nuevo.Name = id_estructura
        trn_nuevo.Checked = True
        trw_activo.SelectedNode.Nodes.Add(trn_nuevo)
        trw_activo.SelectedNode.Expand()
        'Ordenamos los nodos. 
        ordenar_nodos(trw_activo.SelectedNode)
        ' Unlike the 1001 case in añadir_nodo, the last two arguments here are 1 and 0.
        accion_empleado_listado(trn_nuevo, 1, trn_nuevo.Name, 1, 0)
    End Sub
    Public Sub afterselec_nodo(nodo As TreeNode)

    End Sub


End Class
