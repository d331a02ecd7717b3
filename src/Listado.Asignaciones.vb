' Event handlers of the Listado form that write assignment fields to employee listing rows in
' cptcn_listados and to cptcn_categorias_jr, and that refill dependent combo boxes. The zone,
' incorporation and lodging handlers share one path. They find the TreeView on formllamador whose
' Name equals id_proceso_seleccion and take its top-level node tagged 0. They flatten that node
' through SeleccionPersonal.FlattenBreadth and keep the checked nodes. For each checked node
' tagged "1000", they look up its active listing row by process and node.Name and pass a one-row
' DataTable to update_insert_select_tabla. Closing the form unchecks that same tree.
Imports MySql.Data.MySqlClient
Imports ConsultasBD
Imports Renci.SshNet

Partial Public Class Listado
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the zone text from tb_zona onto the listing row of every checked employee node in the
    ''' caller's process tree.
    ''' </summary>
    Private Sub bt_zona_listado_Click(sender As System.Object, e As System.EventArgs) Handles bt_zona.Click
        Dim funciones As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim zona As String
        zona = IIf(tb_zona.Text = "", "", tb_zona.Text)

        ' A one-row DataTable whose column names are the fields to write, with e_crear and f_crear
        ' holding the user and the current time. The same table is passed for every node.
        Dim update As New DataTable
        update.Columns.Add("zona")
        update.Columns.Add("e_crear")
        update.Columns.Add("f_crear")
        update.Rows.Add(zona, _auth_id, Now)

        Dim tvv As New TreeView

        ' The tree is matched by control Name against the process id. If none matches, tvv stays a
        ' new empty TreeView and no root node is found.
        For Each control As Control In ObtenerControles(Of TreeView)(formllamador)
            If control.Name = id_proceso_seleccion Then
                tvv = control
                Exit For
            End If
        Next

        Dim nodo_arbol As TreeNode
        Dim n As Integer = 0
        ' There is no Exit For, so if several top-level nodes have Tag 0, the last one becomes the
        ' root. Tag is compared late-bound against the number 0.
        For Each node As TreeNode In tvv.Nodes
            If node.Tag = 0 Then
                nodo_arbol = node
            End If
        Next

        ' checkok only records whether any checked node exists. arr_nodos_marcados holds the
        ' checked nodes that the write loop walks.
        Dim arr_nodos_total As List(Of TreeNode) = My.Forms.SeleccionPersonal.FlattenBreadth(nodo_arbol)
        Dim arr_nodos_marcados As New List(Of TreeNode)
        Dim checkok As Boolean = False
        For Each node As TreeNode In arr_nodos_total
            If node.Checked Then
                checkok = True
                arr_nodos_marcados.Add(node)
            End If
        Next

        ' Returns before any database write when nothing is checked.
        If Not checkok Then
            MsgBox("Selecciona un empleado al menos")
            Exit Sub
        End If

        For Each node As TreeNode In arr_nodos_marcados
            ' Only checked nodes tagged "1000" are written. Other checked nodes are skipped and
            ' not counted. An empty Name marks a tree out of step with the data: the message
            ' appears for that node, and the loop goes on with the rest.
            If node.Tag = "1000" Then
                If node.Name = "" Then
                    MsgBox("El empleado ha cambiado la estructura y no está actualizada, cierre el formulario y vuelve a entrar. Puedes copiar las observaciones y pegarlas una vez abierto de nuevo el formulario")
                Else
                    ' node.Name is used as id_estructura and concatenated into the SQL. Rows with
                    ' f_eliminar set are ignored, so only the active listing row for this process
                    ' and structure is found.
                    Dim id_listado_nodo As String = funciones.consulta_string("SELECT id_listado FROM cptcn_listados WHERE id_proceso_seleccion = " & id_proceso_seleccion & " AND id_estructura = " & node.Name & " AND f_eliminar IS NULL;", "id_listado")
                    id_listado_nodo = funciones.update_insert_select_tabla(update, "cptcn_listados", "id_listado", id_listado_nodo)
                    n = n + 1
                End If
            End If
        Next
        ' n counts only rows actually written. Take three checked nodes where one has another tag
        ' and one has an empty Name: the message reports 1.
        MsgBox("Comentarios zona añadidas a " & n & " empleados")
    End Sub

    ''' <summary>
    ''' Saves the chosen job position first on the listing row in id_listado, then on the employee's
    ''' active cptcn_categorias_jr row, creating that row if none exists.
    ''' </summary>
    Private Sub bt_guardar_puesto_Click(sender As Object, e As EventArgs) Handles bt_guardar_puesto.Click
        Dim funciones As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim puesto As String

        ' With an empty combo text the value is -1, otherwise the combo's SelectedValue. The
        ' position combo is filled with the id column as codigo by
        ' cb_especialidad_SelectedIndexChanged.
        puesto = IIf(cb_puesto.Text = "", -1, cb_puesto.SelectedValue)

        Dim update As New DataTable
        update.Columns.Add("id_puesto")
        update.Columns.Add("e_crear")
        update.Columns.Add("f_crear")

        update.Rows.Add(puesto, _auth_id, Now)

        ' This writes to whatever listing row id_listado already holds, as set by the caller.
        id_listado = funciones.update_insert_select_tabla(update, "cptcn_listados", "id_listado", id_listado)

        ' cod_empleado is concatenated unquoted. The code treats an empty string from
        ' consulta_string as meaning no active category row.
        Dim id_jr As String = funciones.consulta_string("SELECT id_categoria_jr FROM cptcn_categorias_jr WHERE f_eliminar IS NULL AND cod_empleado = " & cod_empleado, "id_categoria_jr")

        ' For a new row, the old row is cleared before cod_empleado is added as a fourth column.
        ' The values then line up as id_puesto, e_crear, f_crear, cod_empleado. The update branch
        ' keeps three columns, so cod_empleado is not rewritten.
        If id_jr = "" Then
            update.Rows.Clear()
            update.Columns.Add("cod_empleado")
            update.Rows.Add(puesto, _auth_id, Now, cod_empleado)
            id_jr = funciones.insert_tabla(update, "cptcn_categorias_jr")
        Else
            id_jr = funciones.update_insert_select_tabla(update, "cptcn_categorias_jr", "id_categoria_jr", id_jr)
        End If

        MsgBox("Se ha guardado categoria de empleado en seleccion de personal")
    End Sub

    ''' <summary>
    ''' Saves the selected branch as id_delegacion on the employee's active cptcn_categorias_jr row,
    ''' inserting one when none exists. It does not touch cptcn_listados, and cod_empleado is sent
    ''' in both branches. The variable named puesto holds the branch value here.
    ''' </summary>
    Private Sub bt_guardar_delegacion_Click(sender As Object, e As EventArgs) Handles bt_guardar_delegacion.Click
        Dim funciones As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim puesto As String

        puesto = IIf(cb_delegacion.Text = "", -1, cb_delegacion.SelectedValue)

        Dim update As New DataTable
        update.Columns.Add("id_delegacion")
        update.Columns.Add("e_crear")
        update.Columns.Add("f_crear")
        update.Columns.Add("cod_empleado")

        update.Rows.Add(puesto, _auth_id, Now, cod_empleado)

        Dim id_jr As String = funciones.consulta_string("SELECT id_categoria_jr FROM cptcn_categorias_jr WHERE f_eliminar IS NULL AND cod_empleado = " & cod_empleado, "id_categoria_jr")

        If id_jr = "" Then
            id_jr = funciones.insert_tabla(update, "cptcn_categorias_jr")
        Else
            id_jr = funciones.update_insert_select_tabla(update, "cptcn_categorias_jr", "id_categoria_jr", id_jr)
        End If

        MsgBox("Se ha guardado delegación de empleado en seleccion de personal")
    End Sub

    Private Sub cb_rama_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_rama.SelectedIndexChanged
        Dim funciones As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' Both dependent combos are reset before reloading, so a position from the previous branch
        ' cannot stay selected.
        cb_especialidad.ResetText()
        cb_puesto.ResetText()
        ' Backslashes are doubled and single quotes doubled, so the text is a valid MySQL string
        ' literal. For example, O'Neil becomes 'O''Neil'. An empty combo matches rows whose rama
        ' is NULL.
        Dim condrama As String = IIf(cb_rama.Text = "", " v.rama IS NULL;", " v.rama = '" & cb_rama.Text.Replace("\", "\\").Replace("'", "''") & "';")
        Dim sql_consulta As New DataTable
        sql_consulta = funciones.consulta_datatable("SELECT DISTINCT v.especialidad as nombre FROM excel_puestos_solvirel as v WHERE " & condrama)
        cargar_combobox_solonombre(cb_especialidad, sql_consulta)
    End Sub

    ''' <summary>
    ''' Reloads the position list for the current branch and specialty pair.
    ''' </summary>
    Private Sub cb_especialidad_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_especialidad.SelectedIndexChanged
        Dim funciones As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        cb_puesto.ResetText()
        ' This condition has no semicolon because the specialty condition follows it after AND.
        ' Only the last condition ends the statement.
        Dim condrama As String = IIf(cb_rama.Text = "", " v.rama IS NULL ", " v.rama = '" & cb_rama.Text.Replace("\", "\\").Replace("'", "''") & "'")
        Dim condespecialidad As String = IIf(cb_especialidad.Text = "", " v.especialidad IS NULL;", " v.especialidad = '" & cb_especialidad.Text.Replace("\", "\\").Replace("'", "''") & "';")
        Dim sql_consulta As New DataTable
        ' Each entry shows the position with its id, for example "Peon (12)", while the id alone
        ' is the combo value.
        sql_consulta = funciones.consulta_datatable("SELECT DISTINCT concat(v.puesto, ' (', v.id_puesto, ')') as nombre, v.id_puesto as codigo FROM excel_puestos_solvirel as v WHERE " & condrama & " AND " & condespecialidad)
        cargar_combobox(cb_puesto, sql_consulta)
    End Sub

    ''' <summary>
    ''' Toggles the incorporated flag on all checked employees. The button text decides the value:
    ''' "Incorporado" writes 1, and any other text writes an empty string.
    ''' </summary>
    Private Sub bt_incorporado_Click(sender As System.Object, e As System.EventArgs) Handles bt_incorporado.Click

        Dim funciones As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim boton As New Button
        boton = sender
        Dim update As New DataTable
        update.Columns.Add("incorporado")
        update.Columns.Add("e_crear")
        update.Columns.Add("f_crear")
        ' The integer 1 is converted to the string "1" on assignment.
        Dim incorporado As String = 1
        If boton.Text <> "Incorporado" Then
            incorporado = ""
        End If
        update.Rows.Add(incorporado, _auth_id, Now)

        Dim tvv As New TreeView

        For Each control As Control In ObtenerControles(Of TreeView)(formllamador)
            If control.Name = id_proceso_seleccion Then
                tvv = control
                Exit For
            End If
        Next

        Dim nodo_arbol As TreeNode
        Dim n As Integer = 0
        For Each node As TreeNode In tvv.Nodes
            If node.Tag = 0 Then
                nodo_arbol = node
            End If
        Next

        Dim arr_nodos_total As List(Of TreeNode) = My.Forms.SeleccionPersonal.FlattenBreadth(nodo_arbol)
        Dim arr_nodos_marcados As New List(Of TreeNode)
        Dim checkok As Boolean = False
        For Each node As TreeNode In arr_nodos_total
            If node.Checked Then
                checkok = True
                arr_nodos_marcados.Add(node)
            End If
        Next

        If Not checkok Then
            MsgBox("Selecciona un empleado al menos")
            Exit Sub
        End If

        For Each node As TreeNode In arr_nodos_marcados
            If node.Tag = "1000" Then
                If node.Name = "" Then
                    MsgBox("El empleado ha cambiado la estructura y no está actualizada, cierre el formulario y vuelve a entrar. Puedes copiar las observaciones y pegarlas una vez abierto de nuevo el formulario")
                Else
                    Dim id_listado_nodo As String = funciones.consulta_string("SELECT id_listado FROM cptcn_listados WHERE id_proceso_seleccion = " & id_proceso_seleccion & " AND id_estructura = " & node.Name & " AND f_eliminar IS NULL;", "id_listado")
                    id_listado_nodo = funciones.update_insert_select_tabla(update, "cptcn_listados", "id_listado", id_listado_nodo)
                    n = n + 1
                End If
            End If
        Next
        ' The old text is captured before the button flips, so the message names the action just
        ' done. The button then shows the opposite action in green, or returns to the default
        ' color and text.
        Dim accion As String = bt_incorporado.Text
        If bt_incorporado.Text = "Incorporado" Then
            bt_incorporado.BackColor = Color.PaleGreen
            bt_incorporado.Text = "Quitar Incorporado"
        Else
            bt_incorporado.BackColor = SystemColors.Control
            bt_incorporado.Text = "Incorporado"
        End If
        MsgBox("Se ha " & accion & " en obra en el listado a " & n & " empleados")

    End Sub

    ''' <summary>
    ''' When the form closes, every checked node in the caller's process tree is unchecked, leaving
    ''' no selection in that tree.
    ''' </summary>
    Private Sub Listado_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Dim tvv As New TreeView

        For Each control As Control In ObtenerControles(Of TreeView)(formllamador)
            If control.Name = id_proceso_seleccion Then
                tvv = control
                Exit For
            End If
        Next

        ' Here the root starts as a new TreeNode rather than unset, so with no Tag 0 node the
        ' flatten runs on an empty node.
        Dim nodo_arbol As New TreeNode
        For Each node As TreeNode In tvv.Nodes
            If node.Tag = 0 Then
                nodo_arbol = node
            End If
        Next

        Dim arr_nodos_total As List(Of TreeNode) = My.Forms.SeleccionPersonal.FlattenBreadth(nodo_arbol)
        For Each node As TreeNode In arr_nodos_total
            If node.Checked Then
                node.Checked = False
            End If
        Next

    End Sub

    ''' <summary>
    ''' Counts the distinct employees whose casero value starts with the selected host id, then "#",
    ''' the process id and "#". Subtracting one leaves out the host. With 4 matching employees the
    ''' label reads "casero + 3 inquilinos"; with none it shows -1.
    ''' </summary>
    Private Sub cb_casero_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_casero.SelectedIndexChanged
        Dim funciones As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim combo As ComboBox = sender
        Dim fila As Integer
        Dim sql_consulta As New DataTable
        sql_consulta = funciones.consulta_datatable("SELECT DISTINCT cod_empleado FROM cptcn_listados WHERE f_eliminar IS NULL AND casero LIKE ('" & combo.SelectedValue & "#" & id_proceso_seleccion & "#%');")
        fila = sql_consulta.Rows.Count - 1
        lb_casero.Text = "casero + " & fila & " inquilinos"
    End Sub

    ''' <summary>
    ''' Same count as the host combo, applied to the conductor field: the driver is subtracted, and
    ''' the rest are shown as passengers.
    ''' </summary>
    Private Sub cb_conductor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_conductor.SelectedIndexChanged
        Dim funciones As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim combo As ComboBox = sender
        Dim fila As Integer
        Dim sql_consulta As New DataTable
        sql_consulta = funciones.consulta_datatable("SELECT DISTINCT cod_empleado FROM cptcn_listados WHERE f_eliminar IS NULL AND conductor LIKE ('" & combo.SelectedValue & "#" & id_proceso_seleccion & "#%');")
        fila = sql_consulta.Rows.Count - 1
        lb_conductor.Text = "conductor + " & fila & " pasajeros"
    End Sub


    ''' <summary>
    ''' Handles both the assign and the remove lodging buttons, telling them apart by whether the
    ''' sender's Name contains "eliminar". The value written is the housing id, "#", the process id,
    ''' "#", and the lowercased first letter of the checked radio button in gb_casero.
    ''' </summary>
    Private Sub bt_alojamiento_Click(sender As Object, e As EventArgs) Handles bt_alojamiento.Click, bt_eliminar_alojamiento.Click
        Dim boton As New Button
        boton = sender
        Dim funciones As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim update As New DataTable
        update.Columns.Add("casero")
        update.Columns.Add("e_crear")
        update.Columns.Add("f_crear")

        Dim tvv As New TreeView

        For Each control As Control In ObtenerControles(Of TreeView)(formllamador)
            If control.Name = id_proceso_seleccion Then
                tvv = control
                Exit For
            End If
        Next

        Dim nodo_arbol As TreeNode
        Dim n As Integer = 0
        For Each node As TreeNode In tvv.Nodes
            If node.Tag = 0 Then
                nodo_arbol = node
            End If
        Next

        Dim arr_nodos_total As List(Of TreeNode) = My.Forms.SeleccionPersonal.FlattenBreadth(nodo_arbol)
        Dim arr_nodos_marcados As New List(Of TreeNode)
        Dim checkok As Boolean = False
        For Each node As TreeNode In arr_nodos_total
            If node.Checked Then
                checkok = True
                arr_nodos_marcados.Add(node)
            End If
        Next

        If Not checkok Then
            MsgBox("Selecciona un empleado al menos")
            Exit Sub
        End If
        ' Takes the first checked RadioButton inside gb_casero. Its first letter becomes the host
        ' flag, so "Sí" gives "s", which the host query below searches for.
        Dim rd_seleccionado = gb_casero.Controls.OfType(Of RadioButton)().FirstOrDefault(Function(r) r.Checked)
        Dim id_vivienda As String

        For Each node As TreeNode In arr_nodos_marcados
            If node.Tag = "1000" Then
                ' On removal the housing id is a single space, giving values like " #9#n". The
                ' check after the loop relies on that space to skip reselecting a host.
                If boton.Name.Contains("eliminar") Then
                    id_vivienda = " "
                Else
                    ' A host's own housing id is read through the node's structure:
                    ' cptcn_nodo_estructura gives id_nodo, and cptcn_nodos gives id_tabla. With
                    ' id_tabla 57, process 9 and "Sí", the stored value is "57#9#s". A non-host
                    ' takes the host selected in cb_casero.
                    If rd_seleccionado.Text = "Sí" Then
                        Dim id_estructura As Integer = node.Name
                        Dim id_nodo As Integer = funciones.consulta_string("SELECT e.id_nodo FROM cptcn_nodo_estructura as e WHERE e.id_estructura = " & id_estructura, "id_nodo")
                        id_vivienda = funciones.consulta_string("SELECT n.id_tabla FROM cptcn_nodos as n WHERE n.id_nodo = " & id_nodo, "id_tabla")
                    Else
                        id_vivienda = cb_casero.SelectedValue
                    End If
                End If
                update.Rows.Add(id_vivienda & "#" & id_proceso_seleccion & "#" & rd_seleccionado.Text.Substring(0, 1).ToLower, _auth_id, Now)
                Dim id_listado_nodo As String = funciones.consulta_string("SELECT id_listado FROM cptcn_listados WHERE id_proceso_seleccion = " & id_proceso_seleccion & " AND id_estructura = " & node.Name & " AND f_eliminar IS NULL;", "id_listado")
                id_listado_nodo = funciones.update_insert_select_tabla(update, "cptcn_listados", "id_listado", id_listado_nodo)
                n = n + 1
            End If
        Next

        Dim sql_consulta As New DataTable
        ' Hosts are the rows whose casero contains "#<process id>#s". The handler is detached while
        ' the combo reloads so loading does not run the tenant count query.
        sql_consulta = funciones.consulta_datatable("SELECT DISTINCT l.cod_empleado as codigo, e.nombre_completo as nombre FROM cptcn_listados as l LEFT JOIN empleados as e on e.cod_empleado=l.cod_empleado " & vbCrLf & "WHERE l.f_eliminar IS NULL AND l.casero LIKE '%#" & id_proceso_seleccion & "#s%';")
        RemoveHandler cb_casero.SelectedIndexChanged, AddressOf cb_casero_SelectedIndexChanged
        cargar_combobox(cb_casero, sql_consulta)
        AddHandler cb_casero.SelectedIndexChanged, AddressOf cb_casero_SelectedIndexChanged


        'Indicamos que casero estaba asignado
        If Not id_vivienda = " " Then
            ' id_vivienda holds the value from the last written node. Selecting it here fires the
            ' reattached handler, which refreshes the tenant count label.
            cb_casero.SelectedValue = id_vivienda
        End If
        'Marcamos si tiene casero o no tiene
        If boton.Name.Contains("eliminar") Then
            rb_casero_si.BackColor = SystemColors.Control
        Else
            rb_casero_si.BackColor = Color.PaleGreen
        End If
        ' n counts written nodes tagged "1000", for both assignment and removal.
        MsgBox("Se han incorporado caseros/inquilinos a " & n & " empleados")

    End Sub

End Class
