Imports DataGridViewAutoFilter
Imports MySql.Data.MySqlClient
Imports Renci.SshNet
Imports System.DirectoryServices

Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sets baja to 1 for the selected employees and moves each one in the tree. Each employee goes
    ''' under a header branch built for its current tag-3 parent. Steps run in order: read the
    ''' selection from the grid, refuse items that have children, find or create the header path per
    ''' parent, then write the structure and listado rows.
    ''' </summary>
    Public Sub bt_baja_Click(sender As Button, e As EventArgs)
        ' cfg runs all SQL in this handler; fdtg reads the employee selection and builds listing
        ' data.
        Dim cfg As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim fdtg As New Formatos_dtg(_permisos, _auth_id)
        Dim lst_hsh_dtgs As New List(Of Hashtable)

        Dim tc As New TabControl
        ' The new TabControl is replaced at once by the control found inside
        ' spc_gestion_principal.
        tc = seleccionar_tcinicio(spc_gestion_principal)

        Dim id_proceso_seleccion As Integer
        ' The process id is the text before the first "#" in the name of the page whose TabIndex
        ' equals the selected index, so a page named "42#x" gives 42; if no page matches,
        ' id_proceso_seleccion stays 0.
        For Each tp As TabPage In tc.TabPages
            If tp.TabIndex = tc.SelectedIndex Then
                id_proceso_seleccion = tp.Name.Split("#")(0)
            End If
        Next

        Dim lst_id_estructura As New List(Of String)
        ' Ids come back as strings and are later joined straight into SQL text.
        lst_id_estructura = fdtg.empleados_a_mover(Me)

        ' An empty selection stops here, which also keeps the trim below away from an empty
        ' string.
        If lst_id_estructura.Count = 0 Then
            MsgBox("No ha seleccionado empleados. Proceso cancelado")
            Return
        End If

        Dim lst_ids_estructura As String = ""
        For Each id_estructura In lst_id_estructura
            lst_ids_estructura += id_estructura + ", "
        Next
        ' Drops the trailing ", " so ids 5 and 8 become "5, 8" for the IN lists.
        lst_ids_estructura = lst_ids_estructura.Substring(0, lst_ids_estructura.Length - 2)
        Dim continuar As Boolean = True

        Dim lst_historico_temporal As New List(Of String)
        ' Any row whose id_padre is one of the selected ids means a selected item has children,
        ' and the whole run is then refused before anything is written.
        lst_historico_temporal = cfg.consulta_lista_string_campo_definido("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.id_padre IN (" + lst_ids_estructura + ");", "id_estructura")

        If lst_historico_temporal.Count > 0 Then
            continuar = False
            MsgBox("No se puede generar el cambio debido a que alguno de los item seleccionados es un nodo padre. Proceso cancelado")
        ElseIf continuar Then
            Dim lst_padres As New List(Of String)
            For Each id_estructura As String In lst_id_estructura
                ' The query uses the joined id list rather than the loop variable, so each pass
                ' yields the same set: the distinct tag-3 parents of selected rows that are not
                ' marked deleted. Selected rows whose parent is not tag 3, or that are themselves
                ' marked deleted, are left out.
                lst_padres = cfg.consulta_lista_string_campo_definido("SELECT DISTINCT e.id_estructura FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo 
WHERE e.id_estructura IN (SELECT e.id_padre FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo WHERE n.f_eliminar IS NULL AND e.f_eliminar IS NULL AND e.id_estructura IN (" + lst_ids_estructura + ")) 
AND n.tag = 3", "id_estructura")
            Next


            Dim sl_nodos_cabecera As New SortedList()


            Dim tb_configuracion As New DataTable
            ' Configuration row 1 supplies table, id field and order for the tag-1 header; Rows(0)
            ' requires that row to exist.
            tb_configuracion = cfg.consulta_datatable("SELECT * FROM cptcn_2_configurar_estructura WHERE id_configurar_estructura = 1 LIMIT 1;")
            Dim hsh_valores_nodo_cabecera As New Hashtable

            hsh_valores_nodo_cabecera.Add("tag", 1)
            ' Level 1 of the header path is the same for every parent: tag 1 with id_tabla 7
            ' (bt_no_disponible_Click uses 9).
            hsh_valores_nodo_cabecera.Add("id_tabla", 7)
            hsh_valores_nodo_cabecera.Add("tabla", tb_configuracion.Rows(0)("tabla_configurar_estructura"))
            hsh_valores_nodo_cabecera.Add("campo_id", tb_configuracion.Rows(0)("campo_id"))
            hsh_valores_nodo_cabecera.Add("orden", tb_configuracion.Rows(0)("orden"))

            ' Each tag-3 parent gets its own header path. The list is cleared and refilled with
            ' keys "1" and "2", so SortedList order handles tag 1 before tag 3.
            For Each id_estructura In lst_padres

                sl_nodos_cabecera.Clear()
                Dim tb_configuracion_historial As New DataTable
                tb_configuracion_historial = cfg.consulta_datatable("SELECT * FROM cptcn_2_configurar_estructura WHERE id_configurar_estructura = 3 LIMIT 1;")
                ' The tag-3 header takes the id_tabla of the parent node, so employees leaving
                ' parent P land under a header pointing at the same record as P.
                Dim id_tabla_temp As String = cfg.consulta_string("SELECT n.id_tabla FROM cptcn_nodos as n LEFT JOIN cptcn_nodo_estructura as e on e.id_nodo=n.id_nodo WHERE e.id_estructura = " + id_estructura, "id_tabla")
                Dim hsh_valores_nodo_cabecera_temp As New Hashtable

                hsh_valores_nodo_cabecera_temp.Add("tag", 3)
                hsh_valores_nodo_cabecera_temp.Add("id_tabla", id_tabla_temp)
                hsh_valores_nodo_cabecera_temp.Add("tabla", tb_configuracion_historial.Rows(0)("tabla_configurar_estructura"))
                hsh_valores_nodo_cabecera_temp.Add("campo_id", tb_configuracion_historial.Rows(0)("campo_id"))
                hsh_valores_nodo_cabecera_temp.Add("orden", tb_configuracion_historial.Rows(0)("orden"))
                sl_nodos_cabecera.Add("1", hsh_valores_nodo_cabecera)
                sl_nodos_cabecera.Add("2", hsh_valores_nodo_cabecera_temp)

                ' The walk starts at the process root, the live structure row with no parent. The
                ' lookups below append this id to SQL, so a process without a root breaks the
                ' first of them.
                Dim id_padre_cabecera As String = cfg.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.f_eliminar IS NULL AND e.id_padre IS NULL 
AND e.id_proceso_seleccion = " & id_proceso_seleccion, "id_estructura")

                Dim id_tabla As String = ""
                Dim tag As String = ""
                Dim tabla As String = ""
                Dim campo_id As String = ""

                ' Goes down one level per entry. At each level it looks for a live child of the
                ' previous node with matching tag, tabla and id_tabla, and creates it if missing.
                ' After both passes id_padre_cabecera is the tag-3 header under the tag-1 header
                ' under the root.
                For i = 0 To sl_nodos_cabecera.Count - 1
                    Dim ht_nodos As New Hashtable
                    ht_nodos = DirectCast(sl_nodos_cabecera.GetByIndex(i), Hashtable)
                    ' Only id_tabla, tag, tabla and campo_id are read; orden travels in the table
                    ' but is not used here.
                    For Each de As DictionaryEntry In ht_nodos
                        If de.Key = "id_tabla" Then
                            id_tabla = de.Value
                        ElseIf de.Key = "tag" Then
                            tag = de.Value
                        ElseIf de.Key = "tabla" Then
                            tabla = de.Value
                        ElseIf de.Key = "campo_id" Then
                            campo_id = de.Value
                        End If
                    Next
                    Dim hsh_listado_cabecera As New Hashtable
                    hsh_listado_cabecera = fdtg.datos_listado(tag, id_tabla)
                    lst_hsh_dtgs.Add(hsh_listado_cabecera)
                    Dim id_padre_anterior As String = id_padre_cabecera
                    id_padre_cabecera = cfg.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo WHERE e.f_eliminar IS NULL AND n.f_eliminar IS NULL 
AND e.id_proceso_seleccion = " & id_proceso_seleccion & " AND n.tag = " & tag & " AND n.tabla = '" & tabla & "' AND n.id_tabla = " & id_tabla & " AND e.id_padre = " + id_padre_anterior, "id_estructura")

                    ' An empty string means no match, so a node and its structure row are inserted
                    ' and the new structure id becomes the parent for the next level. Running
                    ' again therefore finds and reuses the headers instead of adding new ones.
                    If id_padre_cabecera = "" Then
                        Dim id_n As Integer = insert_nodo(tabla, campo_id, id_tabla, tag)
                        Dim id_e As Integer = insert_estructura(tabla, id_proceso_seleccion, id_n, id_padre_anterior)
                        id_padre_cabecera = id_e
                    End If
                Next

                Dim lst_empleados_estructura As New List(Of String)
                ' Keeps only selected employees whose current parent is the parent handled in this
                ' pass. Each employee has one parent, so it is moved in at most one pass.
                For Each id_estructura_empleado As String In lst_id_estructura
                    'Buscar padres de los elementos deseados a dar de baja
                    Dim id_padre_empleado As String = cfg.consulta_string("SELECT e.id_padre FROM cptcn_nodo_estructura as e WHERE e.id_estructura = " + id_estructura_empleado, "id_padre")
                    If id_padre_empleado = id_estructura Then
                        lst_empleados_estructura.Add(id_estructura_empleado)
                    End If
                Next

                ' Order matters: the structure row is repointed first, then the listado row is
                ' looked up by the unchanged id_estructura and updated.
                For Each id_estructura_empleado In lst_empleados_estructura
                    'Insertar en el historico
                    Dim tbl_nuevo_estructura As New DataTable
                    tbl_nuevo_estructura.Columns.Add("id_padre")
                    tbl_nuevo_estructura.Columns.Add("e_crear")
                    tbl_nuevo_estructura.Columns.Add("f_crear")
                    ' The column names name the fields written: id_padre becomes the header found
                    ' or created above, and e_crear and f_crear get the current user and time.
                    tbl_nuevo_estructura.Rows.Add(id_padre_cabecera, _auth_id, Now)
                    ' The employee's own id_estructura is passed as the key value for the
                    ' cptcn_nodo_estructura write.
                    Dim id_estructura_nuevo_historico_row As String = cfg.update_insert_select_tabla(tbl_nuevo_estructura, "cptcn_nodo_estructura", "id_estructura", id_estructura_empleado)

                    ' Takes the listado row with no f_eliminar for this structure; if there is
                    ' none, the result is an empty string and is still passed on as the key.
                    Dim id_listado_hist As String = cfg.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_estructura = " + id_estructura_empleado, "id_listado")

                    Dim tbl_nuevo_listado As New DataTable
                    tbl_nuevo_listado.Columns.Add("baja")
                    tbl_nuevo_listado.Columns.Add("e_crear")
                    tbl_nuevo_listado.Columns.Add("f_crear")
                    ' baja gets 1 here, where bt_no_disponible_Click writes confirmado = "No
                    ' disponible" instead.
                    tbl_nuevo_listado.Rows.Add(1, _auth_id, Now)

                    id_listado_hist = cfg.update_insert_select_tabla(tbl_nuevo_listado, "cptcn_listados", "id_listado", id_listado_hist)
                Next
            Next
            ' Shown whenever no selected item has children, even when lst_padres was empty and
            ' nothing changed.
            MsgBox("Proceso terminado satisfactoriamente.")
        Else
            MsgBox("El proceso no se ha llevado a cabo.")
        End If


    End Sub

    ''' <summary>
    ''' Same flow as bt_baja_Click, with three differences: the tag-1 header uses id_tabla 9 instead
    ''' of 7, the listado field written is confirmado = "No disponible" instead of baja = 1, and
    ''' insert_nodo and insert_estructura are called on a separate SeleccionPersonal built from the
    ''' same ids.
    ''' </summary>
    Private Sub bt_no_disponible_Click(sender As Button, e As EventArgs)
        Dim cfg As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' proceso is used only for the two insert calls made when a header level is missing.
        Dim proceso As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim fdtg As New Formatos_dtg(_permisos, _auth_id)
        Dim lst_hsh_dtgs As New List(Of Hashtable)

        Dim tc As New TabControl
        tc = seleccionar_tcinicio(spc_gestion_principal)

        Dim id_proceso_seleccion As Integer
        For Each tp As TabPage In tc.TabPages
            If tp.TabIndex = tc.SelectedIndex Then
                ' Text before "#" in the matching page name, so "42#x" gives process 42.
                id_proceso_seleccion = tp.Name.Split("#")(0)
            End If
        Next

        Dim lst_id_estructura As New List(Of String)
        lst_id_estructura = fdtg.empleados_a_mover(Me)

        If lst_id_estructura.Count = 0 Then
            MsgBox("No ha seleccionado empleados. Proceso cancelado")
            Return
        End If

        Dim lst_ids_estructura As String = ""
        For Each id_estructura In lst_id_estructura
            lst_ids_estructura += id_estructura + ", "
        Next
        ' Same trim: "5, 8, " becomes "5, 8".
        lst_ids_estructura = lst_ids_estructura.Substring(0, lst_ids_estructura.Length - 2)
        Dim continuar As Boolean = True

        Dim lst_historico_temporal As New List(Of String)
        ' Selected items that have children stop the run before any write.
        lst_historico_temporal = cfg.consulta_lista_string_campo_definido("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.id_padre IN (" + lst_ids_estructura + ");", "id_estructura")

        If lst_historico_temporal.Count > 0 Then
            continuar = False
            MsgBox("No se puede generar el cambio debido a que alguno de los item seleccionados es un nodo padre. Proceso cancelado")
        ElseIf continuar Then
            Dim lst_padres As New List(Of String)
            For Each id_estructura As String In lst_id_estructura
                ' As in bt_baja_Click, the query ignores the loop variable and yields the distinct
                ' tag-3 parents of the whole selection.
                lst_padres = cfg.consulta_lista_string_campo_definido("SELECT DISTINCT e.id_estructura FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo 
WHERE e.id_estructura IN (SELECT e.id_padre FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo WHERE n.f_eliminar IS NULL AND e.f_eliminar IS NULL AND e.id_estructura IN (" + lst_ids_estructura + ")) 
AND n.tag = 3", "id_estructura")
            Next


            Dim sl_nodos_cabecera As New SortedList()


            Dim tb_configuracion As New DataTable
            tb_configuracion = cfg.consulta_datatable("SELECT * FROM cptcn_2_configurar_estructura WHERE id_configurar_estructura = 1 LIMIT 1;")
            Dim hsh_valores_nodo_cabecera As New Hashtable

            hsh_valores_nodo_cabecera.Add("tag", 1)
            ' id_tabla 9 gives these employees a different tag-1 header than bt_baja_Click uses
            ' under the same root.
            hsh_valores_nodo_cabecera.Add("id_tabla", 9)
            hsh_valores_nodo_cabecera.Add("tabla", tb_configuracion.Rows(0)("tabla_configurar_estructura"))
            hsh_valores_nodo_cabecera.Add("campo_id", tb_configuracion.Rows(0)("campo_id"))
            hsh_valores_nodo_cabecera.Add("orden", tb_configuracion.Rows(0)("orden"))

            For Each id_estructura In lst_padres

                sl_nodos_cabecera.Clear()
                Dim tb_configuracion_historial As New DataTable
                tb_configuracion_historial = cfg.consulta_datatable("SELECT * FROM cptcn_2_configurar_estructura WHERE id_configurar_estructura = 3 LIMIT 1;")
                Dim id_tabla_temp As String = cfg.consulta_string("SELECT n.id_tabla FROM cptcn_nodos as n LEFT JOIN cptcn_nodo_estructura as e on e.id_nodo=n.id_nodo WHERE e.id_estructura = " + id_estructura, "id_tabla")
                Dim hsh_valores_nodo_cabecera_temp As New Hashtable

                hsh_valores_nodo_cabecera_temp.Add("tag", 3)
                hsh_valores_nodo_cabecera_temp.Add("id_tabla", id_tabla_temp)
                hsh_valores_nodo_cabecera_temp.Add("tabla", tb_configuracion_historial.Rows(0)("tabla_configurar_estructura"))
                hsh_valores_nodo_cabecera_temp.Add("campo_id", tb_configuracion_historial.Rows(0)("campo_id"))
                hsh_valores_nodo_cabecera_temp.Add("orden", tb_configuracion_historial.Rows(0)("orden"))
                sl_nodos_cabecera.Add("1", hsh_valores_nodo_cabecera)
                sl_nodos_cabecera.Add("2", hsh_valores_nodo_cabecera_temp)

                ' Root of the process; each header level below is looked up or created beneath it.
                Dim id_padre_cabecera As String = cfg.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.f_eliminar IS NULL AND e.id_padre IS NULL 
AND e.id_proceso_seleccion = " & id_proceso_seleccion, "id_estructura")

                Dim id_tabla As String = ""
                Dim tag As String = ""
                Dim tabla As String = ""
                Dim campo_id As String = ""

                For i = 0 To sl_nodos_cabecera.Count - 1
                    Dim ht_nodos As New Hashtable
                    ht_nodos = DirectCast(sl_nodos_cabecera.GetByIndex(i), Hashtable)
                    For Each de As DictionaryEntry In ht_nodos
                        If de.Key = "id_tabla" Then
                            id_tabla = de.Value
                        ElseIf de.Key = "tag" Then
                            tag = de.Value
                        ElseIf de.Key = "tabla" Then
                            tabla = de.Value
                        ElseIf de.Key = "campo_id" Then
                            campo_id = de.Value
                        End If
                    Next
                    Dim hsh_listado_cabecera As New Hashtable
                    hsh_listado_cabecera = fdtg.datos_listado(tag, id_tabla)
                    lst_hsh_dtgs.Add(hsh_listado_cabecera)
                    Dim id_padre_anterior As String = id_padre_cabecera
                    id_padre_cabecera = cfg.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo WHERE e.f_eliminar IS NULL AND n.f_eliminar IS NULL 
AND e.id_proceso_seleccion = " & id_proceso_seleccion & " AND n.tag = " & tag & " AND n.tabla = '" & tabla & "' AND n.id_tabla = " & id_tabla & " AND e.id_padre = " + id_padre_anterior, "id_estructura")

                    ' A missing level is created through proceso, and its new structure id becomes
                    ' the parent for the next level.
                    If id_padre_cabecera = "" Then
                        Dim id_n As Integer = proceso.insert_nodo(tabla, campo_id, id_tabla, tag)
                        Dim id_e As Integer = proceso.insert_estructura(tabla, id_proceso_seleccion, id_n, id_padre_anterior)
                        id_padre_cabecera = id_e
                    End If
                Next

                Dim lst_empleados_estructura As New List(Of String)
                For Each id_estructura_empleado As String In lst_id_estructura
                    'Buscar padres de los elementos deseados a dar de baja
                    Dim id_padre_empleado As String = cfg.consulta_string("SELECT e.id_padre FROM cptcn_nodo_estructura as e WHERE e.id_estructura = " + id_estructura_empleado, "id_padre")
                    ' Only employees currently under this parent are moved in this pass.
                    If id_padre_empleado = id_estructura Then
                        lst_empleados_estructura.Add(id_estructura_empleado)
                    End If
                Next

                For Each id_estructura_empleado In lst_empleados_estructura
                    'Insertar en el historico
                    Dim tbl_nuevo_estructura As New DataTable
                    tbl_nuevo_estructura.Columns.Add("id_padre")
                    tbl_nuevo_estructura.Columns.Add("e_crear")
                    tbl_nuevo_estructura.Columns.Add("f_crear")
                    ' Repoints the employee to the tag-3 header and stamps user and time.
                    tbl_nuevo_estructura.Rows.Add(id_padre_cabecera, _auth_id, Now)

                    Dim id_estructura_nuevo_historico_row As String = cfg.update_insert_select_tabla(tbl_nuevo_estructura, "cptcn_nodo_estructura", "id_estructura", id_estructura_empleado)


                    Dim id_listado_hist As String = cfg.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_estructura = " + id_estructura_empleado, "id_listado")

                    Dim tbl_nuevo_listado As New DataTable
                    tbl_nuevo_listado.Columns.Add("confirmado")
                    tbl_nuevo_listado.Columns.Add("e_crear")
                    tbl_nuevo_listado.Columns.Add("f_crear")
                    ' confirmado gets the text "No disponible" on the employee's live listado row.
                    tbl_nuevo_listado.Rows.Add("No disponible", _auth_id, Now)

                    id_listado_hist = cfg.update_insert_select_tabla(tbl_nuevo_listado, "cptcn_listados", "id_listado", id_listado_hist)
                Next
            Next
            MsgBox("Proceso terminado satisfactoriamente.")
        Else
            MsgBox("El proceso no se ha llevado a cabo.")
        End If

    End Sub

    ''' <summary>
    ''' Shared handler for listing buttons, with no tree moves. The button Tag selects the action,
    ''' and hsh_valores_botones_listado turns it into a column name and value for each employee.
    ''' That value is then written to the employee's live listado row.
    ''' </summary>
    Private Sub botones_listado(sender As Object, e As EventArgs)
        Dim cfg As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim proceso As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim fdtg As New Formatos_dtg(_permisos, _auth_id)

        Dim bt As New Button
        ' sender must be a Button whose Tag converts to Integer and whose Parent is a
        ' TableLayoutPanel; otherwise this conversion or the DirectCast below throws.
        bt = DirectCast(sender, Button)
        Dim confirmar_funcion As Integer = bt.Tag

        Dim lst_hsh_dtgs As New List(Of Hashtable)

        Dim lst_id_estructura As New List(Of String)
        ' No process id is read here because only listado rows change.
        lst_id_estructura = fdtg.empleados_a_mover(Me)
        If lst_id_estructura.Count = 0 Then
            MsgBox("No ha seleccionado empleados. Proceso cancelado")
            Return
        End If

        Dim lst_ids_estructura As String = ""
        For Each id_estructura In lst_id_estructura
            lst_ids_estructura += id_estructura + ", "
        Next
        lst_ids_estructura = lst_ids_estructura.Substring(0, lst_ids_estructura.Length - 2)
        Dim continuar As Boolean = True

        Dim lst_historico_temporal As New List(Of String)
        ' Selections containing a parent item are refused as in the other handlers.
        lst_historico_temporal = cfg.consulta_lista_string_campo_definido("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.id_padre IN (" + lst_ids_estructura + ");", "id_estructura")

        If lst_historico_temporal.Count > 0 Then
            continuar = False
            MsgBox("No se puede generar el cambio debido a que alguno de los item seleccionados es un nodo padre. Proceso cancelado")
        ElseIf continuar Then
            For Each id_estructura As String In lst_id_estructura
                ' Empty string when the structure has no live listado row.
                Dim id_lista As String = cfg.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_estructura = " + id_estructura, "id_listado")

                Dim hsh_valor_accion As New Hashtable
                ' Called per employee with its listado id and the panel holding the button, so the
                ' value can differ between rows.
                hsh_valor_accion = hsh_valores_botones_listado(confirmar_funcion, id_lista, DirectCast(bt.Parent, TableLayoutPanel))
                Dim accion As String = ""
                Dim valor As String = ""
                ' Keeps the last entry enumerated; with a single-entry table that is the one pair,
                ' its key serving as column name and its value as new content.
                For Each de As DictionaryEntry In hsh_valor_accion
                    accion = de.Key
                    valor = de.Value
                Next

                ' "valor_nulo" marks an invalid value. The handler returns at once, and employees
                ' earlier in the loop keep the changes already written.
                If valor = "valor_nulo" Then
                    MsgBox("Valor de " + accion + " no válido. Proceso cancelado")
                    Return
                Else
                    Dim nuevo_listado As New DataTable
                    ' The action name becomes the column name, so the write targets whichever
                    ' listado field the action maps to.
                    nuevo_listado.Columns.Add(accion)
                    nuevo_listado.Columns.Add("e_crear")
                    nuevo_listado.Columns.Add("f_crear")
                    nuevo_listado.Rows.Add(valor, _auth_id, Now)
                    id_lista = cfg.update_insert_select_tabla(nuevo_listado, "cptcn_listados", "id_listado", id_lista)
                End If
            Next
            ' Shown only after every selected employee passed the value check.
            MsgBox("Proceso terminado satisfactoriamente.")
        Else
            MsgBox("El proceso no se ha llevado a cabo.")
        End If
    End Sub
End Class
