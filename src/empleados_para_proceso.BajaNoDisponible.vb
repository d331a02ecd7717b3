Partial Public Class empleados_para_proceso
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared Enter handler for both observation group boxes. When one box gets focus, it resets
    ''' every Button directly inside the other box to SystemColors.Control, so only the buttons of
    ''' the box in use keep a custom colour. Buttons nested inside other containers in that box are
    ''' not reached.
    ''' </summary>
    Private Sub gb_estructura_observ_Enter(sender As Object, e As EventArgs) Handles gb_estructura_observ.Enter, gb_subcapitulo_observ.Enter
        Dim gb As New GroupBox, gb2 As New GroupBox
        gb = sender
        ' The branch is chosen by the sender's Name, so renaming either group box in the designer
        ' sends every Enter into the Else branch.
        If gb.Name = "gb_estructura_observ" Then
            gb2 = gb_subcapitulo_observ
            For Each c As Control In gb2.Controls
                If TypeOf c Is Button Then
                    c.BackColor = SystemColors.Control
                End If
            Next

        Else
            gb2 = gb_estructura_observ
            For Each c As Control In gb2.Controls
                If TypeOf c Is Button Then
                    c.BackColor = SystemColors.Control
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Moves the employees selected on formllamador to a second-level branch under the root
    ''' structure row of id_proceso_seleccion, then sets baja to 1 on each moved row's
    ''' cptcn_listados entry. The first level uses the fixed tag 1 and id_tabla 7, and the second
    ''' level copies its id_tabla from the group the employee currently sits under. Missing levels
    ''' are created with sp.insert_nodo and sp.insert_estructura. Existing levels are reused, so
    ''' repeated runs do not duplicate the branch.
    ''' </summary>
    Private Sub bt_baja_Click(sender As Object, e As EventArgs) Handles bt_baja.Click
        Dim consultas_captador As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim sp As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim fdtg As New Formatos_dtg(_permisos, _auth_id)

        Dim lista_campos As New List(Of Hashtable)

        Dim lista_empleados As New List(Of String)
        ' The returned strings are id_estructura values, and they are pasted straight into SQL IN
        ' lists below, so they must be plain numeric ids.
        lista_empleados = fdtg.empleados_a_mover(formllamador)

        Dim seleccionados As String = ""

        ' This guard keeps the Substring below from getting a negative length on an empty list.
        If lista_empleados.Count = 0 Then
            MsgBox("No ha seleccionado empleados. Proceso cancelado")
            Exit Sub
        End If

        For Each emp In lista_empleados
            seleccionados = seleccionados & emp & ", "
        Next
        ' Drops the trailing separator. For example, ids 12 and 15 give "12, 15, ", which becomes
        ' "12, 15".
        seleccionados = seleccionados.Substring(0, seleccionados.Length - 2)

        'comprobamos que sea posible realizar esta operación
        Dim es_posible As Boolean = True

        Dim lista_ids_padre As List(Of String)
        lista_ids_padre = New List(Of String)
        ' Any cptcn_nodo_estructura row pointing at a selected id as its parent means that id has
        ' children, and the move is refused. This query does not filter on f_eliminar, so deleted
        ' children also block it.
        lista_ids_padre = consultas_captador.consulta_lista_string_campo_definido("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.id_padre IN (" & seleccionados & ");", "id_estructura")

        If lista_ids_padre.Count > 0 Then
            es_posible = False
            MsgBox("No se puede generar el cambio debido a que alguno de los item seleccionados es un nodo padre. Proceso cancelado")
            Exit Sub
        End If

        If es_posible Then
            'obtenemos los id_estructura both del proceso bajo el cual hemos hecho la selección de empleados.
            Dim lista_ids_estructura_empleados_bajas_grupo As New List(Of String)
            ' The query covers the whole selection, not the current element. The list therefore
            ' holds the distinct non-deleted parents with node tag 3 of all selected rows, and
            ' each of those becomes one pass of the loop below.
            For Each elemento In lista_empleados
                'obtenemos los id-estructura de empleados que están en el grupo bajas que son id_padre de los anteriores
                lista_ids_estructura_empleados_bajas_grupo = consultas_captador.consulta_lista_string_campo_definido("SELECT DISTINCT e.id_estructura FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo 
WHERE e.id_estructura IN (SELECT e.id_padre FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo WHERE n.f_eliminar IS NULL AND e.f_eliminar IS NULL AND e.id_estructura IN (" & seleccionados & ")) 
AND n.tag = 3", "id_estructura")
            Next

            'los borramos
            '---y los metemos en el grupo de bajas pendientes. Para ello comprobamos si existe la estructura bajo bajas o no
            '----Primero tenemos que preparar la lista
            Dim datos_estructura_bajas As SortedList
            datos_estructura_bajas = New SortedList
            Dim dt_campos_estructura As DataTable
            dt_campos_estructura = New DataTable
            ' Configuration row 1 supplies the table, id field and order for the first-level node.
            ' Rows(0) throws if that configuration row is absent.
            dt_campos_estructura = consultas_captador.consulta_datatable("SELECT * FROM cptcn_2_configurar_estructura WHERE id_configurar_estructura = 1 LIMIT 1;")
            Dim hs_bajados As New Hashtable
            ' This first-level description is the same for every group. It is built once, outside
            ' the loop, and added by reference to the SortedList on each pass.
            hs_bajados.Add("tag", 1)
            hs_bajados.Add("id_tabla", 7)
            hs_bajados.Add("tabla", dt_campos_estructura.Rows(0)("tabla_configurar_estructura"))
            hs_bajados.Add("campo_id", dt_campos_estructura.Rows(0)("campo_id"))
            hs_bajados.Add("orden", dt_campos_estructura.Rows(0)("orden"))

            ' cta is the id_estructura of one current parent group. Each pass ensures the matching
            ' branch exists and then moves only the selected employees that sit under cta.
            For Each cta As String In lista_ids_estructura_empleados_bajas_grupo
                ' Clear is needed because SortedList.Add throws on a duplicate key, and the keys
                ' "1" and "2" are added again on every pass.
                datos_estructura_bajas.Clear()
                Dim dt_campos_estructura_empleado As New DataTable
                ' Configuration row 3 describes the second-level node. Its id_tabla is not taken
                ' from the configuration but from the node behind cta, so the new branch mirrors
                ' the group the employee came from.
                dt_campos_estructura_empleado = consultas_captador.consulta_datatable("SELECT * FROM cptcn_2_configurar_estructura WHERE id_configurar_estructura = 3 LIMIT 1;")
                Dim id_tabla_empleados As String = consultas_captador.consulta_string("SELECT n.id_tabla FROM cptcn_nodos as n LEFT JOIN cptcn_nodo_estructura as e on e.id_nodo=n.id_nodo WHERE e.id_estructura = " & cta, "id_tabla")
                Dim hs_empleados As New Hashtable
                hs_empleados.Add("tag", 3)
                hs_empleados.Add("id_tabla", id_tabla_empleados)
                hs_empleados.Add("tabla", dt_campos_estructura_empleado.Rows(0)("tabla_configurar_estructura"))
                hs_empleados.Add("campo_id", dt_campos_estructura_empleado.Rows(0)("campo_id"))
                hs_empleados.Add("orden", dt_campos_estructura_empleado.Rows(0)("orden"))

                ' SortedList orders by key, so "1" is walked before "2". This ordering guarantees
                ' the first level exists before the second level is looked up under it.
                datos_estructura_bajas.Add("1", hs_bajados)
                datos_estructura_bajas.Add("2", hs_empleados)

                'insertamos los empleados bajo el nodo padre de la estructura bajos
                Dim siguiente_id_estructura_padre As String = consultas_captador.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.f_eliminar IS NULL AND e.id_padre IS NULL 
AND e.id_proceso_seleccion = " & id_proceso_seleccion, "id_estructura")
                Dim id_tabla_ As String = ""
                Dim tag_ As String = ""
                Dim tabla_ As String = ""
                Dim campo_id_ As String = ""
                ' Descends one level per entry. The code looks for a non-deleted child of the
                ' current parent that matches tag, tabla and id_tabla, creates it if none is
                ' found, and moves down to it. Example: root 100 has no tag 1/id_tabla 7 child, so
                ' a node is inserted under 100 and becomes, say, 240. The tag 3 lookup then runs
                ' under 240 and also creates its node, say 512, which is where the employees end
                ' up.
                For indice As Integer = 0 To datos_estructura_bajas.Count - 1
                    Dim hs_e As New Hashtable
                    hs_e = datos_estructura_bajas.GetByIndex(indice)
                    ' Hashtable enumeration order is not defined, so values are picked by key name
                    ' rather than by position. The "orden" entry is read by nothing here.
                    Dim enum_ As IDictionaryEnumerator = hs_e.GetEnumerator
                    While enum_.MoveNext
                        Dim hsh As DictionaryEntry = enum_.Current
                        ' Key and Value are Object, so these comparisons and assignments rely on
                        ' late-bound conversion to String.
                        If hsh.Key = "id_tabla" Then
                            id_tabla_ = hsh.Value
                        ElseIf hsh.Key = "tag" Then
                            tag_ = hsh.Value
                        ElseIf hsh.Key = "tabla" Then
                            tabla_ = hsh.Value
                        ElseIf hsh.Key = "campo_id" Then
                            campo_id_ = hsh.Value
                        End If
                    End While

                    Dim hs_dt As New Hashtable
                    hs_dt = fdtg.datos_listado(tag_, id_tabla_)
                    'cargamos en la lista
                    lista_campos.Add(hs_dt)

                    ''insertamos el nodo en cptcn_nodos
                    Dim id_padre_anterior As String = siguiente_id_estructura_padre
                    ' The same variable serves as both the parent in this lookup and its result.
                    ' id_padre_anterior keeps the parent so a missing level can still be inserted
                    ' under it.
                    siguiente_id_estructura_padre = consultas_captador.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo WHERE e.f_eliminar IS NULL AND n.f_eliminar IS NULL 
AND e.id_proceso_seleccion = " & id_proceso_seleccion & " AND n.tag = " & tag_ & " AND n.tabla = '" & tabla_ & "' AND n.id_tabla = " & id_tabla_ & " AND e.id_padre = " & siguiente_id_estructura_padre, "id_estructura")
                    ' An empty result means no existing node at this level. The node row is
                    ' inserted first because the structure row needs its id_nodo.
                    If siguiente_id_estructura_padre = "" Then
                        'insertamos en cptcn_nodos
                        Dim id_nodo_ As Integer = sp.insert_nodo(tabla_, campo_id_, id_tabla_, tag_)
                        'insertamos en cptcn_nodo_estructura
                        Dim id_estructura_ As Integer = sp.insert_estructura(tabla_, id_proceso_seleccion, id_nodo_, id_padre_anterior)
                        ' After this line, the next level, or the employee move below, hangs off
                        ' the row just created.
                        siguiente_id_estructura_padre = id_estructura_
                    End If


                Next

                'tratamos el listado sólo de las id_estructura_que son empleados de la lista_empleados.
                Dim lista_seleccion_de_empleados As New List(Of String)
                ' One query per selected employee per group keeps only those whose current
                ' id_padre equals cta. Employees under other groups are handled in their own pass.
                For Each fila_s In lista_empleados
                    Dim id_padre_ As String = consultas_captador.consulta_string("SELECT e.id_padre FROM cptcn_nodo_estructura as e WHERE e.id_estructura = " & fila_s, "id_padre")
                    If id_padre_ = cta Then
                        lista_seleccion_de_empleados.Add(fila_s)
                    End If
                Next

                Dim id_estructura_elemento_ As String

                ' Each element is an existing id_estructura. Only its id_padre is changed, to the
                ' deepest level reached above, and it is stamped with the current user and time.
                For Each id_estructura_elemento_ In lista_seleccion_de_empleados
                    'insertamos el elemento
                    Dim dt_n_e_ As New DataTable
                    dt_n_e_.Columns.Add("id_padre")
                    dt_n_e_.Columns.Add("e_crear")
                    dt_n_e_.Columns.Add("f_crear")
                    ' Now is the local machine time at the moment each row is built, so rows in
                    ' one run can differ slightly.
                    dt_n_e_.Rows.Add(siguiente_id_estructura_padre, _auth_id, Now)
                    Dim reslt As String
                    reslt = consultas_captador.update_insert_select_tabla(dt_n_e_, "cptcn_nodo_estructura", "id_estructura", id_estructura_elemento_)

                    'insertamos el listado del elemento
                    Dim id_listado_ As String = consultas_captador.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_estructura = " & id_estructura_elemento_, "id_listado")
                    ' The listado row found for the element gets baja set to 1 and is stamped with
                    ' the user and time in the same way as the structure row.
                    Dim dt_l As New DataTable
                    dt_l.Columns.Add("baja")
                    dt_l.Columns.Add("e_crear")
                    dt_l.Columns.Add("f_crear")
                    dt_l.Rows.Add(1, _auth_id, Now)
                    id_listado_ = consultas_captador.update_insert_select_tabla(dt_l, "cptcn_listados", "id_listado", id_listado_)
                Next

            Next

            ' This message is reached even when the parent query returned no groups, in which case
            ' no row has been changed.
            MsgBox("Proceso terminado satisfactoriamente.")

        Else
            MsgBox("El proceso no se ha llevado a cabo.")
        End If

    End Sub

    ''' <summary>
    ''' Same flow as bt_baja_Click, with two differences. The first-level node uses id_tabla 9
    ''' instead of 7. Each moved employee's listado gets confirmado set to the text "No disponible"
    ''' instead of baja set to 1.
    ''' </summary>
    Private Sub bt_no_disponible_Click(sender As Object, e As EventArgs) Handles bt_no_disponible.Click
        Dim consultas_captador As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim sp As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim fdtg As New Formatos_dtg(_permisos, _auth_id)

        Dim lista_campos As New List(Of Hashtable)

        Dim lista_empleados As New List(Of String)
        lista_empleados = fdtg.empleados_a_mover(formllamador)

        Dim seleccionados As String = ""

        If lista_empleados.Count = 0 Then
            MsgBox("No ha seleccionado empleados. Proceso cancelado")
            Exit Sub
        End If

        For Each emp In lista_empleados
            seleccionados = seleccionados & emp & ", "
        Next
        ' Trims the final ", ". The empty-list exit above guarantees the string is at least two
        ' characters long.
        seleccionados = seleccionados.Substring(0, seleccionados.Length - 2)

        'comprobamos que sea posible realizar esta operación
        Dim es_posible As Boolean = True

        Dim lista_ids_padre As List(Of String)
        lista_ids_padre = New List(Of String)
        ' Selected items that are parents of any structure row, deleted or not, cancel the whole
        ' operation before anything is written.
        lista_ids_padre = consultas_captador.consulta_lista_string_campo_definido("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.id_padre IN (" & seleccionados & ");", "id_estructura")

        If lista_ids_padre.Count > 0 Then
            es_posible = False
            MsgBox("No se puede generar el cambio debido a que alguno de los item seleccionados es un nodo padre. Proceso cancelado")
            Exit Sub
        End If

        If es_posible Then
            'obtenemos los id_estructura both del proceso bajo el cual hemos hecho la selección de empleados.
            Dim lista_ids_estructura_empleados_no_disponible_grupo As New List(Of String)
            ' The query ignores elemento and covers every selected id, so the resulting list is
            ' the distinct tag 3 parents of the whole selection.
            For Each elemento In lista_empleados
                'obtenemos los id-estructura de empleados que están en el grupo bajas que son id_padre de los anteriores
                lista_ids_estructura_empleados_no_disponible_grupo = consultas_captador.consulta_lista_string_campo_definido("SELECT DISTINCT e.id_estructura FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo 
WHERE e.id_estructura IN (SELECT e.id_padre FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo WHERE n.f_eliminar IS NULL AND e.f_eliminar IS NULL AND e.id_estructura IN (" & seleccionados & ")) 
AND n.tag = 3", "id_estructura")
            Next

            'los borramos
            '---y los metemos en el grupo de NO DISPONIBLES. Para ello comprobamos si existe la estructura bajo NO DISPONIBLE o no
            '----Primero tenemos que preparar la lista
            Dim datos_estructura_no_disponible As SortedList
            datos_estructura_no_disponible = New SortedList
            Dim dt_campos_estructura As DataTable
            dt_campos_estructura = New DataTable
            ' Configuration row 1 must exist, because Rows(0) is read unconditionally.
            dt_campos_estructura = consultas_captador.consulta_datatable("SELECT * FROM cptcn_2_configurar_estructura WHERE id_configurar_estructura = 1 LIMIT 1;")
            Dim hs_no_disponible As New Hashtable
            hs_no_disponible.Add("tag", 1)
            hs_no_disponible.Add("id_tabla", 9)
            hs_no_disponible.Add("tabla", dt_campos_estructura.Rows(0)("tabla_configurar_estructura"))
            hs_no_disponible.Add("campo_id", dt_campos_estructura.Rows(0)("campo_id"))
            hs_no_disponible.Add("orden", dt_campos_estructura.Rows(0)("orden"))

            ' Each cta is one parent group. Its branch under the process root is found or built,
            ' and then only the selected employees whose parent is cta are moved.
            For Each cta As String In lista_ids_estructura_empleados_no_disponible_grupo
                ' Reusing the SortedList requires emptying it first, because adding key "1" or "2"
                ' twice throws.
                datos_estructura_no_disponible.Clear()
                Dim dt_campos_estructura_empleado As New DataTable
                dt_campos_estructura_empleado = consultas_captador.consulta_datatable("SELECT * FROM cptcn_2_configurar_estructura WHERE id_configurar_estructura = 3 LIMIT 1;")
                ' The second level copies the id_tabla of the node behind cta, so employees from
                ' different groups land in different second-level nodes.
                Dim id_tabla_empleados As String = consultas_captador.consulta_string("SELECT n.id_tabla FROM cptcn_nodos as n LEFT JOIN cptcn_nodo_estructura as e on e.id_nodo=n.id_nodo WHERE e.id_estructura = " & cta, "id_tabla")
                Dim hs_empleados As New Hashtable
                hs_empleados.Add("tag", 3)
                hs_empleados.Add("id_tabla", id_tabla_empleados)
                hs_empleados.Add("tabla", dt_campos_estructura_empleado.Rows(0)("tabla_configurar_estructura"))
                hs_empleados.Add("campo_id", dt_campos_estructura_empleado.Rows(0)("campo_id"))
                hs_empleados.Add("orden", dt_campos_estructura_empleado.Rows(0)("orden"))

                ' String keys "1" and "2" make GetByIndex return the first level before the
                ' second.
                datos_estructura_no_disponible.Add("1", hs_no_disponible)
                datos_estructura_no_disponible.Add("2", hs_empleados)

                'insertamos los empleados bajo el nodo padre de la estructura no-disponible
                Dim siguiente_id_estructura_padre As String = consultas_captador.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.f_eliminar IS NULL AND e.id_padre IS NULL 
AND e.id_proceso_seleccion = " & id_proceso_seleccion, "id_estructura")
                Dim id_tabla_ As String = ""
                Dim tag_ As String = ""
                Dim tabla_ As String = ""
                Dim campo_id_ As String = ""
                ' Each pass searches for a matching non-deleted child of the current parent, or
                ' inserts one. The result becomes the parent for the next pass.
                For indice As Integer = 0 To datos_estructura_no_disponible.Count - 1
                    Dim hs_e As New Hashtable
                    hs_e = datos_estructura_no_disponible.GetByIndex(indice)
                    ' Entries are matched by key name because Hashtable gives no fixed order.
                    Dim enum_ As IDictionaryEnumerator = hs_e.GetEnumerator
                    While enum_.MoveNext
                        Dim hsh As DictionaryEntry = enum_.Current
                        If hsh.Key = "id_tabla" Then
                            id_tabla_ = hsh.Value
                        ElseIf hsh.Key = "tag" Then
                            tag_ = hsh.Value
                        ElseIf hsh.Key = "tabla" Then
                            tabla_ = hsh.Value
                        ElseIf hsh.Key = "campo_id" Then
                            campo_id_ = hsh.Value
                        End If
                    End While

                    Dim hs_dt As New Hashtable
                    hs_dt = fdtg.datos_listado(tag_, id_tabla_)
                    'cargamos en la lista
                    lista_campos.Add(hs_dt)

                    ''insertamos el nodo en cptcn_nodos
                    Dim id_padre_anterior As String = siguiente_id_estructura_padre
                    ' The lookup matches on tag, tabla and id_tabla under the current parent.
                    ' Running this twice for the same group therefore reuses the nodes created the
                    ' first time.
                    siguiente_id_estructura_padre = consultas_captador.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo WHERE e.f_eliminar IS NULL AND n.f_eliminar IS NULL 
AND e.id_proceso_seleccion = " & id_proceso_seleccion & " AND n.tag = " & tag_ & " AND n.tabla = '" & tabla_ & "' AND n.id_tabla = " & id_tabla_ & " AND e.id_padre = " & siguiente_id_estructura_padre, "id_estructura")
                    ' Nothing found at this level: a node is inserted into cptcn_nodos, then a
                    ' structure row linking it to id_padre_anterior.
                    If siguiente_id_estructura_padre = "" Then
                        'insertamos en cptcn_nodos
                        Dim id_nodo_ As Integer = sp.insert_nodo(tabla_, campo_id_, id_tabla_, tag_)
                        'insertamos en cptcn_nodo_estructura
                        Dim id_estructura_ As Integer = sp.insert_estructura(tabla_, id_proceso_seleccion, id_nodo_, id_padre_anterior)
                        siguiente_id_estructura_padre = id_estructura_
                    End If


                Next

                'tratamos el listado sólo de las id_estructura_que son empleados de la lista_empleados.
                Dim lista_seleccion_de_empleados As New List(Of String)
                ' Filters the selection to employees whose current parent is cta, using one query
                ' per employee.
                For Each fila_s In lista_empleados
                    Dim id_padre_ As String = consultas_captador.consulta_string("SELECT e.id_padre FROM cptcn_nodo_estructura as e WHERE e.id_estructura = " & fila_s, "id_padre")
                    If id_padre_ = cta Then
                        lista_seleccion_de_empleados.Add(fila_s)
                    End If
                Next

                Dim id_estructura_elemento_ As String

                ' Reparents each element by updating its id_padre on the existing row identified
                ' by its id_estructura.
                For Each id_estructura_elemento_ In lista_seleccion_de_empleados
                    'insertamos el elemento
                    Dim dt_n_e_ As New DataTable
                    dt_n_e_.Columns.Add("id_padre")
                    dt_n_e_.Columns.Add("e_crear")
                    dt_n_e_.Columns.Add("f_crear")
                    dt_n_e_.Rows.Add(siguiente_id_estructura_padre, _auth_id, Now)
                    Dim reslt As String
                    reslt = consultas_captador.update_insert_select_tabla(dt_n_e_, "cptcn_nodo_estructura", "id_estructura", id_estructura_elemento_)

                    'insertamos el listado del elemento
                    Dim id_listado_ As String = consultas_captador.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_estructura = " & id_estructura_elemento_, "id_listado")
                    Dim dt_l As New DataTable
                    dt_l.Columns.Add("confirmado")
                    dt_l.Columns.Add("e_crear")
                    dt_l.Columns.Add("f_crear")
                    ' The confirmado column receives a text value here, while the baja flow writes
                    ' the number 1 to a different column.
                    dt_l.Rows.Add("No disponible", _auth_id, Now)
                    id_listado_ = consultas_captador.update_insert_select_tabla(dt_l, "cptcn_listados", "id_listado", id_listado_)
                Next

            Next

            ' Shown after all groups are processed, including the case where no group matched and
            ' nothing was written.
            MsgBox("Proceso terminado satisfactoriamente.")

        Else
            MsgBox("El proceso no se ha llevado a cabo.")
        End If

    End Sub

    ''' <summary>
    ''' Generic listado action that is not routed through bt_baja or bt_no_disponible. The sender's
    ''' Tag selects, through hsh_valores_botones_listado, the single column and value to write into
    ''' the cptcn_listados row of each selected employee. No structure rows are moved.
    ''' </summary>
    Private Sub botones_listado(sender As Object, e As EventArgs)
        'define las id y en variables y las actualiza
        Dim consultas_captador As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim sp As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim fdtg As New Formatos_dtg(_permisos, _auth_id)

        Dim boton As New Button
        boton = sender
        ' Tag is converted to Integer implicitly, so a button without a numeric Tag throws here.
        Dim num_boton As Integer = boton.Tag

        Dim lista_campos As New List(Of Hashtable)

        Dim lista_empleados As New List(Of String)
        lista_empleados = fdtg.empleados_a_mover(formllamador)

        Dim seleccionados As String = ""

        If lista_empleados.Count = 0 Then
            MsgBox("No ha seleccionado empleados. Proceso cancelado")
            Exit Sub
        End If

        For Each emp In lista_empleados
            seleccionados = seleccionados & emp & ", "
        Next
        seleccionados = seleccionados.Substring(0, seleccionados.Length - 2)

        'comprobamos que sea posible realizar esta operación
        Dim es_posible As Boolean = True

        Dim lista_ids_padre As List(Of String)
        lista_ids_padre = New List(Of String)
        lista_ids_padre = consultas_captador.consulta_lista_string_campo_definido("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.id_padre IN (" & seleccionados & ");", "id_estructura")

        If lista_ids_padre.Count > 0 Then
            es_posible = False
            MsgBox("No se puede generar el cambio debido a que alguno de los item seleccionados es un nodo padre. Proceso cancelado")
            Exit Sub
        End If

        If es_posible Then
            ' Each employee is handled independently: its listado id is looked up, the column and
            ' value are resolved for it, and the row is written before the next employee is read.
            For Each fila_s In lista_empleados

                'insertamos el listado del elemento
                Dim id_listado_ As String = consultas_captador.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_estructura = " & fila_s, "id_listado")
                'obtenemos el campo a insertar y su valor
                Dim hs_listado As New Hashtable
                ' The lookup is done per employee because it receives that employee's id_listado,
                ' so the value can differ between rows.
                hs_listado = hsh_valores_botones_listado(num_boton, id_listado_)
                Dim campo_listado_ As String = ""
                Dim valor_listado_ As String = ""
                ' The loop keeps only the last entry enumerated, so the Hashtable is expected to
                ' hold exactly one column/value pair. With an empty Hashtable, both stay "" and
                ' the check below does not stop the write.
                Dim enum_ As IDictionaryEnumerator = hs_listado.GetEnumerator
                While enum_.MoveNext
                    Dim hsh As DictionaryEntry = enum_.Current
                    campo_listado_ = hsh.Key
                    valor_listado_ = hsh.Value
                End While

                ' "valor_nulo" is the marker that cancels the action. Employees processed earlier
                ' in the loop have already been written and stay changed.
                If valor_listado_ = "valor_nulo" Then
                    MsgBox("Valor de " & campo_listado_ & " no válido. Proceso cancelado")
                    Exit Sub
                End If

                Dim dt_l As New DataTable
                ' The column name comes from the Hashtable key, so the field written depends
                ' entirely on what hsh_valores_botones_listado returns for this button.
                dt_l.Columns.Add(campo_listado_)
                dt_l.Columns.Add("e_crear")
                dt_l.Columns.Add("f_crear")
                dt_l.Rows.Add(valor_listado_, _auth_id, Now)
                ' The returned id replaces id_listado_. It is not read afterwards, because the
                ' next iteration looks up its own listado.
                id_listado_ = consultas_captador.update_insert_select_tabla(dt_l, "cptcn_listados", "id_listado", id_listado_)
            Next

            ' This message is only reached when no employee hit the "valor_nulo" exit.
            MsgBox("Proceso terminado satisfactoriamente.")

        Else
            MsgBox("El proceso no se ha llevado a cabo.")
        End If
    End Sub

End Class
