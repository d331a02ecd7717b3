' Saves per-candidate flags into cptcn_listados for the nodes checked in the selection-process
' tree of the calling form. Each handler finds the TreeView on formllamador whose Name equals
' id_proceso_seleccion and collects its checked nodes. bt_fin does this inline; the other handlers
' call nodos_seleccionados. For every checked node tagged "1000", it looks up the live listing row
' by process and structure id and passes a one-row DataTable to update_insert_select_tabla,
' counting non-zero results as successes. The end date, confirmation text and Excel visibility
' flag are saved this way, and the reserve button also moves each candidate's structure entry
' under a RESERVAS branch, creating the branch and category entries when they are absent.
Imports MySqlConnector
Imports System.IO 'Para StringReader
Imports System.Xml 'Para XmlDocument
Imports DataGridViewAutoFilter
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Partial Public Class Listado
    Inherits System.Windows.Forms.Form

    'Variables que trae del proceso de seleccion
    'Form que llama

    Private Sub bt_fin_Click(sender As Object, e As EventArgs) Handles bt_fin.Click
        Dim casacada As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' IIf evaluates both branches, so dtp_fin.Value is formatted even when the text is empty;
        ' an empty text gives "", otherwise the date is written as yyyy-MM-dd.
        Dim fecha_bien As String = IIf(dtp_fin.Text = "", "", dtp_fin.Value.ToString("yyyy-MM-dd"))
        Dim dt_insert As New DataTable
        dt_insert.Columns.Add("fin")
        dt_insert.Columns.Add("e_crear")
        dt_insert.Columns.Add("f_crear")
        ' A picker value equal to its MinDate is saved as an empty fin, so the minimum acts as "no
        ' end date".
        If fecha_bien = dtp_fin.MinDate Then
            fecha_bien = ""
        End If
        ' One row is shared by every save in the loop below: the same end date, user id and
        ' timestamp go to each candidate.
        dt_insert.Rows.Add(fecha_bien, _auth_id, Now)
        Dim treeview_actual As New TreeView 'Lo crean para poder poner un tipo al recorrerlo
        ' Takes the first tree on the calling form whose Name equals the process id; if none
        ' matches, the fresh empty TreeView stays in use and no root is found.
        For Each treeview In ObtenerControles(Of TreeView)(formllamador)
            If treeview.Name = id_proceso_seleccion Then
                treeview_actual = treeview
                Exit For
            End If
        Next
        Dim contador_empleados As Integer = 0
        Dim nodo_raiz As New TreeNode
        ' The loop does not stop at a match, so when several top-level nodes have Tag 0, the last
        ' one becomes the root.
        For Each nodo As TreeNode In treeview_actual.Nodes
            If nodo.Tag = 0 Then
                nodo_raiz = nodo
            End If
        Next
        ' Flattens breadth-first through the default SeleccionPersonal form instance, whereas
        ' nodos_seleccionados uses a new SeleccionPersonal object for the same step.
        Dim todo_nodos As List(Of TreeNode) = My.Forms.SeleccionPersonal.FlattenBreadth(nodo_raiz)
        Dim nodos_seleccionados As New List(Of TreeNode)
        Dim hay_empleados As Boolean = False
        For Each nodo In todo_nodos
            If nodo.Checked Then
                hay_empleados = True
                nodos_seleccionados.Add(nodo)
            End If
        Next
        If hay_empleados = False Then
            MsgBox("Selecciona un empleado al menos")
            Exit Sub
        End If
        For Each nodo_em In nodos_seleccionados
            ' Only nodes tagged "1000" are written; other checked nodes still satisfy the
            ' empty-selection check above but are skipped here.
            If nodo_em.Tag = "1000" Then
                ' The node Name holds the structure id, so a node named 42 in process 7 matches
                ' the non-deleted listing row with id_proceso_seleccion 7 and id_estructura 42.
                Dim id_listado_nodo As String = casacada.consulta_string("SELECT id_listado FROM cptcn_listados WHERE id_proceso_seleccion = " & id_proceso_seleccion & " AND id_estructura = " & nodo_em.Name & " AND f_eliminar IS NULL;", "id_listado")
                ' The looked-up id goes to update_insert_select_tabla and its result replaces
                ' id_listado_nodo; a result of 0 is treated as failure.
                id_listado_nodo = casacada.update_insert_select_tabla(dt_insert, "cptcn_listados", "id_listado", id_listado_nodo)
                If id_listado_nodo <> 0 Then
                    contador_empleados = contador_empleados + 1
                End If
            End If
        Next
        ' Zero successes covers both failed saves and a selection with no "1000" nodes; both show
        ' the generic error.
        If contador_empleados > 0 Then
            MsgBox("Se ha añadido fecha fin en el listado a " & contador_empleados & " empleados")
        Else
            MsgBox("Error en el proceso")
        End If
    End Sub

    ''' <summary>
    ''' Returns the checked nodes of the process tree on the given form, in breadth-first order from
    ''' the last top-level node tagged 0; the function name doubles as the result list, which is
    ''' filled and then returned.
    ''' </summary>
    Function nodos_seleccionados(formllamador As Form) As List(Of TreeNode)
        Dim casacada As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim casacada_ss As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        nodos_seleccionados = New List(Of TreeNode)
        Dim treeview_actual As New TreeView 'Lo crean para poder poner un tipo al recorrerlo
        For Each treeview In ObtenerControles(Of TreeView)(formllamador)
            If treeview.Name = id_proceso_seleccion Then
                treeview_actual = treeview
                Exit For
            End If
        Next

        Dim nodo_raiz As New TreeNode
        For Each nodo As TreeNode In treeview_actual.Nodes
            If nodo.Tag = 0 Then
                nodo_raiz = nodo
            End If
        Next
        Dim todo_nodos As List(Of TreeNode) = casacada_ss.FlattenBreadth(nodo_raiz)
        For Each nodo In todo_nodos
            If nodo.Checked Then
                nodos_seleccionados.Add(nodo)
            End If
        Next
        Return nodos_seleccionados
    End Function


    ''' <summary>
    ''' Shared by the pending and confirmed buttons: the clicked button's caption is the value
    ''' stored in confirmado, so renaming either button changes what is saved.
    ''' </summary>
    Private Sub bt_confirmado_Click(sender As Object, e As EventArgs) Handles bt_pendiente.Click, bt_confirmado.Click
        Dim boton As New Button
        boton = CType(sender, Button)
        Dim casacada As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim texto_boton As String = boton.Text
        Dim dt_insert As New DataTable
        dt_insert.Columns.Add("confirmado")
        dt_insert.Columns.Add("e_crear")
        dt_insert.Columns.Add("f_crear")

        dt_insert.Rows.Add(texto_boton, _auth_id, Now)

        Dim contador_empleados As Integer = 0
        Dim lista As New List(Of TreeNode)
        lista = nodos_seleccionados(formllamador)
        Dim hay_empleados As Boolean = False
        If lista.Count > 0 Then
            hay_empleados = True
        End If

        If hay_empleados = False Then
            MsgBox("Selecciona un empleado al menos")
            Exit Sub
        End If
        For Each nodo In lista
            If nodo.Tag = "1000" Then
                Dim id_listado_nodo As String = casacada.consulta_string("SELECT id_listado FROM cptcn_listados WHERE id_proceso_seleccion = " & id_proceso_seleccion & " AND id_estructura = " & nodo.Name & " AND f_eliminar IS NULL;", "id_listado")
                id_listado_nodo = casacada.update_insert_select_tabla(dt_insert, "cptcn_listados", "id_listado", id_listado_nodo)
                ' Reads back the stored confirmado for the row just saved; the label is
                ' overwritten for each candidate, so it ends up showing the last one processed.
                lb_confirmado.Text = casacada.consulta_string("SELECT confirmado FROM cptcn_listados WHERE id_listado = " & id_listado_nodo, "confirmado")
                If id_listado_nodo <> 0 Then
                    contador_empleados = contador_empleados + 1
                End If
            End If

        Next

        If contador_empleados > 0 Then
            MsgBox("Se han confirmado en el listado a " & contador_empleados & " empleados")
        Else
            MsgBox("Error en el proceso")
        End If
    End Sub

    ''' <summary>
    ''' Toggles the Excel visibility flag held in the button's Tag and saves the new value for every
    ''' selected candidate.
    ''' </summary>
    Private Sub bt_visible_excel_Click(sender As Object, e As EventArgs) Handles bt_visible_excel.Click
        Dim casacada As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim boton As New Button
        boton = CType(sender, Button)
        ' Tag is converted to Integer; only 0 and 1 are handled below, so any other value is saved
        ' unchanged and the icon is left as it is.
        Dim tag_boton As Integer = boton.Tag
        Dim dt_insert As New DataTable
        dt_insert.Columns.Add("visible_excel")
        dt_insert.Columns.Add("e_crear")
        dt_insert.Columns.Add("f_crear")
        Dim lista As New List(Of TreeNode)
        lista = nodos_seleccionados(formllamador)
        Dim hay_empleados As Boolean = False
        If lista.Count > 0 Then
            hay_empleados = True
        End If

        If hay_empleados = False Then
            MsgBox("Selecciona un empleado al menos")
            Exit Sub
        End If
        ' Tag 0 becomes 1 with the mono_no_ve image, and tag 1 becomes 0 with mono_ve; the saved
        ' visible_excel is the new tag.
        If tag_boton = 0 Then
            tag_boton = 1
            boton.Tag = 1
            Dim mono = "mono_no_ve"
            boton.BackgroundImage = My.Resources.ResourceManager.GetObject(mono)
            boton.BackgroundImageLayout = ImageLayout.Zoom

        ElseIf tag_boton = 1 Then
            tag_boton = 0
            boton.Tag = 0
            Dim mono = "mono_ve"
            boton.BackgroundImage = My.Resources.ResourceManager.GetObject(mono)
            boton.BackgroundImageLayout = ImageLayout.Zoom
        End If

        ' The selection was checked above, so the button state and icon change only when there
        ' is something to save.
        dt_insert.Rows.Add(tag_boton, _auth_id, Now)
        Dim contador_empleados As Integer = 0
        For Each nodo In lista
            If nodo.Tag = "1000" Then
                Dim id_listado_nodo As String = casacada.consulta_string("SELECT id_listado FROM cptcn_listados WHERE id_proceso_seleccion = " & id_proceso_seleccion & " AND id_estructura = " & nodo.Name & " AND f_eliminar IS NULL;", "id_listado")
                id_listado_nodo = casacada.update_insert_select_tabla(dt_insert, "cptcn_listados", "id_listado", id_listado_nodo)
                If id_listado_nodo <> 0 Then
                    contador_empleados = contador_empleados + 1
                End If
            End If

        Next
        If contador_empleados > 0 Then
            MsgBox("Se ha cambiado visible/no visible en el listado a " & contador_empleados & " empleados")
        Else
            MsgBox("Error en el proceso")
        End If
    End Sub



    ''' <summary>
    ''' Moves each selected candidate into the RESERVAS branch of the process structure, under an
    ''' entry for its own category, and marks its listing row as reserve.
    ''' </summary>
    Private Sub bt_reserva_Click(sender As Object, e As EventArgs) Handles bt_reserva.Click
        Dim casacada As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim casacada_ss As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        ' The tree is needed here because the RESERVAS node may be added to it and each
        ' candidate's category is read from it.
        Dim treeview_actual As New TreeView
        For Each treeview In ObtenerControles(Of TreeView)(formllamador)
            If treeview.Name = id_proceso_seleccion Then
                treeview_actual = treeview
                Exit For
            End If
        Next
        Dim contador_empleados As Integer = 0
        Dim nodos_seleccionados As New List(Of TreeNode)
        ' Me. is required because the local list shadows the function of the same name.
        nodos_seleccionados = Me.nodos_seleccionados(formllamador)
        Dim hay_empleados As Boolean = False
        If nodos_seleccionados.Count > 0 Then
            hay_empleados = True
        End If

        If hay_empleados = False Then
            MsgBox("Selecciona un empleado al menos")
            Exit Sub
        End If

        For Each nodo In nodos_seleccionados
            If nodo.Tag = "1000" Then
                Dim baja As Integer = 0
                Dim reserva As Integer = 1
                ' The node Name is converted to Integer; it is the candidate's structure id used
                ' in every query below.
                Dim id_estructura_buscado As Integer = nodo.Name

                Dim id_nodo As Integer = casacada.consulta_string("SELECT e.id_nodo FROM cptcn_nodo_estructura as e WHERE e.id_estructura = " & id_estructura_buscado, "id_nodo")

                Dim id_tabla_ As Integer = casacada.consulta_string("SELECT n.id_tabla FROM cptcn_nodos as n WHERE n.id_nodo = " & id_nodo, "id_tabla")
                ' Two steps: the inner query reads the SQL text stored on the candidate's node,
                ' and the outer call runs that text and reads nombre_completo from its result.
                Dim nombre_entero As String = casacada.consulta_string(casacada.consulta_string("SELECT n.sql FROM cptcn_nodos as n WHERE n.id_nodo = " & id_nodo, "sql"), "nombre_completo")

                Dim l As TreeNode = casacada_ss.Buscador_nodo_por_name(id_estructura_buscado, treeview_actual)
                ' The parent category found in the tree supplies the text that names the category
                ' entry looked up or created under RESERVAS.
                Dim nodo_padre_cat = casacada_ss.nodo_padre_categoria(l, treeview_actual)
                Dim nodo_padre_subacp = casacada_ss.nodo_padre_subacpitulo(l, treeview_actual)

                Dim cat_text As String = nodo_padre_cat.Text

                ' Looks for this process's live reserve branch: a structure entry whose node
                ' points to cptcn_2_elementos_estructura_listado with id_tabla 6. An empty result
                ' means none exists yet.
                Dim id_estructura As String = casacada.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo = e.id_nodo AND n.f_eliminar IS NULL WHERE n.tabla = 
    'cptcn_2_elementos_estructura_listado' AND n.id_tabla = 6 AND e.id_proceso_seleccion = " & id_proceso_seleccion & " AND e.f_eliminar IS NULL", "id_estructura")
                If id_estructura = "" Then
                    ' The branch is created at most once per run: after the first candidate
                    ' creates it, later candidates in the same loop find it with the query above.
                    Dim id_nodo_reserva As Integer = casacada_ss.insert_nodo("cptcn_2_elementos_estructura_listado", "id_elemento_estructura_listado", 6, "1")
                    ' The reserve entry is attached to the process root, the structure entry with
                    ' no parent.
                    Dim lugar_unico_reserva As Integer = casacada.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.id_padre IS NULL AND e.f_eliminar IS NULL AND 
    e.id_proceso_seleccion = " & id_proceso_seleccion, "id_estructura")
                    Dim id_nuevo As Integer = casacada_ss.insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, id_nodo_reserva, lugar_unico_reserva)
                    id_estructura = id_nuevo.ToString

                    ' The tree node mirrors the new entry: its Name is the new structure id, so
                    ' later lookups by name find it, and its Tag "6" is the same number passed to
                    ' insert_nodo.
                    Dim categoria_reserva As New TreeNode
                    categoria_reserva.Text = "RESERVAS"
                    categoria_reserva.Tag = "6"
                    categoria_reserva.Name = id_nuevo

                    Dim id_estructura_padre_b As String = casacada.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.id_padre IS NULL AND e.id_proceso_seleccion = " & id_proceso_seleccion & " AND e.f_eliminar IS NULL", "id_estructura")

                    ' Selects the top-level tree node whose Name equals the root structure id, so
                    ' the Add below places RESERVAS under the root; the loop keeps the last match.
                    For Each nodo_en_ed As TreeNode In treeview_actual.Nodes
                        If nodo_en_ed.Name = id_estructura_padre_b Then
                            treeview_actual.SelectedNode = nodo_en_ed
                        End If
                    Next

                    ' This handler adds only RESERVAS to the tree; the category entry and the
                    ' candidate's move are written to the database.
                    treeview_actual.SelectedNode.Nodes.Add(categoria_reserva)

                    ' Backslashes and single quotes are doubled for the MySQL string literal, so a
                    ' category text A'B is sent as A''B.
                    Dim id_categoria As Integer = casacada.consulta_string("SELECT id_categoria FROM cptcn_categorias WHERE f_eliminar IS NULL AND descripcion = '" & cat_text.Replace("\", "\\").Replace("'", "''") & "'", "id_categoria")

                    ' The category gets its own node of type "3", then a structure entry whose
                    ' parent is the new RESERVAS entry.
                    Dim id_nodo_cat_r As Integer = casacada_ss.insert_nodo("cptcn_categorias", "id_categoria", id_categoria, "3")

                    Dim id_estucutra_cat_nodo_r As Integer = casacada_ss.insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, id_nodo_cat_r, Integer.Parse(id_nuevo))
                    treeview_actual.SelectedNode.Expand()

                    casacada_ss.ordenar_nodos(treeview_actual.SelectedNode)
                    ' Re-parents the candidate's structure entry under the new category entry.
                    Dim id_total_nodo_estructura = casacada_ss.update_insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, id_nodo, id_estructura_buscado, Integer.Parse(id_estucutra_cat_nodo_r))

                Else
                    ' A result of -1 means no category entry with this text was found under the
                    ' reserve branch, so one is created below.
                    Dim nodo_categoria As Integer = casacada_ss.Buscador_nodo_en_bbdd(nodo_padre_cat.Text, id_estructura)
                    If Not nodo_categoria = -1 Then
                        Dim id_total_nodo_estructura = casacada_ss.update_insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, id_nodo, id_estructura_buscado, nodo_categoria)
                    Else

                        ' This repeats the creation done in the new-branch case, but the category
                        ' entry hangs under the existing reserve entry.
                        Dim id_categoria As Integer = casacada.consulta_string("SELECT id_categoria FROM cptcn_categorias WHERE f_eliminar IS NULL AND descripcion = '" & cat_text.Replace("\", "\\").Replace("'", "''") & "'", "id_categoria")

                        Dim id_nodo_cat As Integer = casacada_ss.insert_nodo("cptcn_categorias", "id_categoria", id_categoria, "3")

                        Dim id_estucutra_cat_nodo As Integer = casacada_ss.insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, id_nodo_cat, Integer.Parse(id_estructura))
                        Dim id_total_nodo_estructura = casacada_ss.update_insert_estructura("cptcn_nodo_estructura", id_proceso_seleccion, id_nodo, id_estructura_buscado, Integer.Parse(id_estucutra_cat_nodo))
                    End If

                End If

                Dim dt_insert As New DataTable
                dt_insert.Columns.Add("baja")
                dt_insert.Columns.Add("reserva")
                dt_insert.Columns.Add("confirmado")
                dt_insert.Columns.Add("id_estructura")
                dt_insert.Columns.Add("e_crear")
                dt_insert.Columns.Add("f_crear")
                ' baja 0 and reserva 1 are fixed for every candidate, and confirmado is reset to a
                ' single space when a candidate passes to reserve.
                dt_insert.Rows.Add(baja, reserva, " ", id_estructura_buscado, _auth_id, Now)

                Dim id_listado_nodo As String = casacada.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_proceso_seleccion = " & id_proceso_seleccion & " 
AND id_estructura = " & id_estructura_buscado, "id_listado")
                id_listado_nodo = casacada.update_insert_select_tabla(dt_insert, "cptcn_listados", "id_listado", id_listado_nodo)
                ' Only candidates whose save returns a non-zero id are counted.
                If id_listado_nodo <> 0 Then
                    contador_empleados = contador_empleados + 1
                End If
            End If
        Next
        ' Unlike the other handlers there is no error branch; a count of 0 is reported as it is.
        MsgBox("Se han pasado a reserva en el listado " & contador_empleados & " empleados")
    End Sub

End Class
