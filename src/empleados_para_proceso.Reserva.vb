Imports System.Data.SqlClient
Imports MySqlConnector
Imports DataGridViewAutoFilter
Partial Public Class empleados_para_proceso
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns a one-entry Hashtable of listing field to new value, chosen by the button's tag: 1
    ''' and 2 set confirmado, 3 sets zona, 4 and 5 set inicio and fin, and 6 toggles incorporado.
    ''' Any other tag gives an empty table.
    ''' </summary>
    Public Function hsh_valores_botones_listado(ByVal tag_button As Integer, ByVal id_listado As Integer) As Hashtable
        Dim _consultasBasicas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim hsh As New Hashtable

        Select Case tag_button
            Case 1
                hsh.Add("confirmado", "Confirmado")
            Case 2
                hsh.Add("confirmado", "Pendiente")
            Case 3
                ' A blank or whitespace-only text is stored as the literal marker "valor_nulo"
                ' rather than as an empty string.
                Dim zona As String = tb_observaciones.Text
                If zona.Trim.Length = 0 Then
                    zona = "valor_nulo"
                End If
                hsh.Add("zona", zona)

            Case 4
                ' IIf evaluates both branches, and on empty text it yields MinDate converted to
                ' text. The check below replaces that with an empty string, so an empty picker
                ' gives "" and a set one gives year-month-day joined by hyphens.
                Dim fecha_aux As String = IIf(dtp_vencimiento_observ.Text = "", dtp_vencimiento_observ.MinDate, dtp_vencimiento_observ.Value.ToString("yyyy-MM-dd"))
                If dtp_vencimiento_observ.Text = "" Then
                    fecha_aux = ""
                End If
                hsh.Add("inicio", fecha_aux)
            Case 5
                Dim fecha_aux As String = IIf(dtp_vencimiento_observ.Text = "", dtp_vencimiento_observ.MinDate, dtp_vencimiento_observ.Value.ToString("yyyy-MM-dd"))
                If dtp_vencimiento_observ.Text = "" Then
                    fecha_aux = ""
                End If
                hsh.Add("fin", fecha_aux)

            Case 6
                ' Reads the listing's current flag so that it can be flipped. Only live listings
                ' are matched, so a deleted or absent listing reads as not "1".
                Dim consulta_incorporado As String = "SELECT incorporado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_listado = " & id_listado
                Dim cod_incorporado As String = _consultasBasicas.consulta_string(consulta_incorporado, "incorporado")
                ' Toggle: a stored "1" becomes "", and anything else, including an empty result,
                ' becomes 1, which is held as the text "1" because the variable is a String.
                If cod_incorporado = "1" Then
                    cod_incorporado = ""
                Else
                    cod_incorporado = 1
                End If
                hsh.Add("incorporado", cod_incorporado)

        End Select


        Return hsh

    End Function


    Private Sub bt_reserva_Click(sender As Object, e As EventArgs) Handles bt_reserva.Click

        Dim _consultasBasicas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim seleccionador As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim formatos As New Formatos_dtg(_permisos, _auth_id)
        Dim insert_estructura As Integer
        Dim insert_nodo As Integer
        Dim tabla_listados As String = "cptcn_listados"

        Dim empleados_seleccionados As New List(Of String)
        ' These ids are used below as id_estructura values of cptcn_nodo_estructura.
        empleados_seleccionados = formatos.empleados_a_mover(formllamador)
        Dim lista_empleados As String = ""
        Dim resp As Boolean
        Dim tabla_estructura As New List(Of Hashtable)

        If empleados_seleccionados.Count = 0 Then
            MsgBox("No ha seleccionado empleados. Proceso cancelado")
        Else

            For Each empleado As String In empleados_seleccionados
                lista_empleados &= empleado & ", "
            Next
            ' Strips the trailing ", " for the SQL IN list, so {"12","15"} gives "12, 15" rather
            ' than "12, 15, ".
            lista_empleados = lista_empleados.Substring(0, lista_empleados.Length - 2)

            resp = True

            'comprobación nodos padre
            Dim nodos_padre As New List(Of String)
            ' If any selected entry is the id_padre of another structure row, the whole move is
            ' refused. This check does not filter on f_eliminar.
            nodos_padre = _consultasBasicas.consulta_lista_string_campo_definido(("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.id_padre IN (" & lista_empleados & ");"), "id_estructura")
            If nodos_padre.Count > 0 Then
                resp = False
                MsgBox("No se puede generar el cambio debido a que alguno de los item seleccionados es un nodo padre. Proceso cancelado")
            ElseIf resp = True Then
                'cogemos las estructuras padre
                Dim id_nodo_padre As String
                Dim id_padre As New List(Of String)
                For Each id_estructura_ As String In empleados_seleccionados
                    ' Finds the distinct live parents of the selected entries whose node has tag
                    ' 3. The same query runs on each pass, so the list used below is the one left
                    ' after the loop.
                    id_padre = _consultasBasicas.consulta_lista_string_campo_definido("SELECT DISTINCT e.id_estructura FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo 
WHERE e.id_estructura IN (SELECT e.id_padre FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo WHERE n.f_eliminar IS NULL AND e.f_eliminar IS NULL AND e.id_estructura IN (" & lista_empleados & ")) 
AND n.tag = 3", "id_estructura")
                Next

                Dim _jerarquia As New SortedList
                Dim _estructura_aux As New DataTable
                ' Row 1 of the configuration describes the top level of the hierarchy. Rows(0)
                ' throws if that row is missing.
                _estructura_aux = _consultasBasicas.consulta_datatable("SELECT * FROM cptcn_2_configurar_estructura WHERE id_configurar_estructura = 1 LIMIT 1;")

                Dim _estructura As New Hashtable
                _estructura.Add("tag", 1)
                _estructura.Add("id_tabla", 6)
                _estructura.Add("tabla", _estructura_aux.Rows(0)("tabla_configurar_estructura"))
                _estructura.Add("campo_id", _estructura_aux.Rows(0)("campo_id"))
                _estructura.Add("orden", _estructura_aux.Rows(0)("orden"))


                ' For each tag-3 parent, ensures a two-level path (tag 1, then tag 3 with that
                ' parent's id_tabla) exists under this process's root. It then re-parents the
                ' selected children of that parent onto the path's last node and marks their
                ' listings as reserved.
                For Each id_padre_1 As String In id_padre
                    ' Cleared on each pass because keys "1" and "2" are added again, and
                    ' SortedList.Add throws on a duplicate key.
                    _jerarquia.Clear()
                    _estructura_aux = New DataTable
                    'Necesitado
                    _estructura_aux = _consultasBasicas.consulta_datatable("SELECT * FROM cptcn_2_configurar_estructura WHERE id_configurar_estructura = 3 LIMIT 1;")
                    ' The id_tabla of the node behind this parent makes the second level match the
                    ' parent's own record.
                    Dim id_tabla As String = _consultasBasicas.consulta_string("SELECT n.id_tabla FROM cptcn_nodos as n LEFT JOIN cptcn_nodo_estructura as e on e.id_nodo=n.id_nodo WHERE e.id_estructura = " & id_padre_1, "id_tabla")

                    Dim _estructura_new As New Hashtable
                    _estructura_new.Add("tag", 3)
                    _estructura_new.Add("id_tabla", id_tabla)
                    _estructura_new.Add("tabla", _estructura_aux.Rows(0)("tabla_configurar_estructura"))
                    _estructura_new.Add("campo_id", _estructura_aux.Rows(0)("campo_id"))
                    _estructura_new.Add("orden", _estructura_aux.Rows(0)("orden"))

                    _jerarquia.Add("1", _estructura)
                    _jerarquia.Add("2", _estructura_new)

                    ' The process's root is its live structure row with no parent. The walk below
                    ' starts from it.
                    id_nodo_padre = _consultasBasicas.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.f_eliminar IS NULL AND e.id_padre IS NULL 
AND e.id_proceso_seleccion = " & id_proceso_seleccion, "id_estructura")

                    Dim tag As String = ""
                    Dim tabla As String = ""
                    Dim campo As String = ""
                    Dim id_ As String = ""

                    ' SortedList orders its keys, so levels are visited "1" then "2", each
                    ' descending from the node found or created at the previous level.
                    For _i As Integer = 0 To _jerarquia.Count - 1

                        Dim node As New Hashtable
                        node = _jerarquia.GetByIndex(_i)
                        For Each item As DictionaryEntry In node
                            If item.Key = "id_tabla" Then
                                id_ = item.Value
                            ElseIf item.Key = "tag" Then
                                tag = item.Value
                            ElseIf item.Key = "tabla" Then
                                tabla = item.Value
                            ElseIf item.Key = "campo_id" Then
                                campo = item.Value
                            End If
                        Next

                        Dim hsh_aux As New Hashtable
                        hsh_aux = formatos.datos_listado(tag, id_)
                        tabla_estructura.Add(hsh_aux)

                        'comparación con lo que hay y actualización o inserción
                        'aqui comprobamos si el nodo ya existe o no, dependiendo si ya existe la meteremos en el procedimiento anterior o insertaremos el nodo

                        Dim id_padre_anterior As String = id_nodo_padre
                        ' Looks for a live child of the current node in this process whose node
                        ' has the same tag, tabla and id_tabla. If found, the walk descends into
                        ' it.
                        id_nodo_padre = _consultasBasicas.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo WHERE e.f_eliminar IS NULL AND n.f_eliminar IS NULL 
AND e.id_proceso_seleccion = " & id_proceso_seleccion & " AND n.tag = " & tag & " AND n.tabla = '" & tabla & "' AND n.id_tabla = " & id_ & " AND e.id_padre = " & id_nodo_padre, "id_estructura")
                        ' Nothing matched: a node and its structure row are created under the
                        ' previous parent, and the walk continues from the new row. For example,
                        ' with root R, if level 1 is found as S1 and level 2 is missing, a new row
                        ' is made under S1 and becomes the target.
                        If id_nodo_padre = "" Then

                            insert_nodo = seleccionador.insert_nodo(tabla, campo, id_, tag)
                            insert_estructura = seleccionador.insert_estructura(tabla, id_proceso_seleccion, insert_nodo, id_padre_anterior)
                            id_nodo_padre = insert_estructura
                        End If
                    Next

                    Dim id_estructuras_hijo As New List(Of String)
                    ' Only selected entries whose current id_padre equals this parent, compared as
                    ' text, are moved under the new path.
                    For Each id_estructura As String In empleados_seleccionados
                        Dim consulta_id_padre_new As String = _consultasBasicas.consulta_string("SELECT e.id_padre FROM cptcn_nodo_estructura as e WHERE e.id_estructura = " & id_estructura, "id_padre")
                        If consulta_id_padre_new = id_padre_1 Then
                            id_estructuras_hijo.Add(id_estructura)
                        End If
                    Next

                    Dim id_nuevo As String
                    Dim tabla_nueva As DataTable
                    Dim consulta As String
                    Dim campo_listado As String
                    Dim valor_campo As String
                    Dim tabla_new As DataTable

                    For Each id_estructura_hijo As String In id_estructuras_hijo
                        tabla_nueva = New DataTable
                        tabla_nueva.Columns.Add("id_padre")
                        tabla_nueva.Columns.Add("e_crear")
                        tabla_nueva.Columns.Add("f_crear")
                        ' The row carries the new parent plus the current user and time.
                        ' update_insert_select_tabla receives it keyed by the child's
                        ' id_estructura.
                        tabla_nueva.Rows.Add(id_nodo_padre, _auth_id, Now)
                        id_nuevo = _consultasBasicas.update_insert_select_tabla(tabla_nueva, "cptcn_nodo_estructura", "id_estructura", id_estructura_hijo)

                        ' The child's live listing is looked up so that its reserva flag can be
                        ' set to "1" through the same helper, keyed by id_listado.
                        consulta = "SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_estructura = " & id_estructura_hijo
                        campo_listado = "id_listado"
                        valor_campo = _consultasBasicas.consulta_string(consulta, campo_listado)

                        tabla_new = New DataTable
                        tabla_new.Columns.Add("reserva")
                        tabla_new.Columns.Add("e_crear")
                        tabla_new.Columns.Add("f_crear")
                        tabla_new.Rows.Add("1", _auth_id, Now)
                        valor_campo = _consultasBasicas.update_insert_select_tabla(tabla_new, tabla_listados, "id_listado", valor_campo)

                    Next

                Next

                ' Shown after every parent is processed, including when no tag-3 parent was found.
                MsgBox("Proceso terminado satisfactoriamente.")
            Else
                MsgBox("El proceso no se ha llevado a cabo.")
            End If


        End If

    End Sub


    ''' <summary>
    ''' Stops the grid from offering a new-row line and sizes columns to the displayed cells. For
    ''' ids 1 and 2 it attaches the same two DataBindingComplete handlers from a new Formatos_dtg,
    ''' and other ids get only the two settings.
    ''' </summary>
    Public Sub formato_dtg(ByVal id_ As Integer, ByVal dtg As DataGridView)

        Dim formatos As New Formatos_dtg(_permisos, _auth_id)

        dtg.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
        dtg.AllowUserToAddRows = False

        Select Case id_


            Case 1
                ' Handlers are added on every call, so calling this twice on one grid makes each
                ' handler run twice per binding.
                AddHandler dtg.DataBindingComplete, AddressOf formatos.dgv_DataBindingComplete_solo_alternar_color_filas
                AddHandler dtg.DataBindingComplete, AddressOf formatos.dgv_DataBindingComplete_ocultar_id
            Case 2
                AddHandler dtg.DataBindingComplete, AddressOf formatos.dgv_DataBindingComplete_solo_alternar_color_filas
                AddHandler dtg.DataBindingComplete, AddressOf formatos.dgv_DataBindingComplete_ocultar_id

        End Select

    End Sub


End Class
