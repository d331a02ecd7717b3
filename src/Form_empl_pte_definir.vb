Public Class Form_empl_pte_definir

    Public bt As Button
    Public fecha As String
    Public id_asunto_ As Integer
    Public id_listado As Integer
    Public id_cliente_ As Integer
    Public _auth_id As String
    ''' <summary>
    ''' Must be assigned before the form loads, because Load enumerates it. Its keys are matched
    ''' against fixed names and its values are compared numerically.
    ''' </summary>
    Public hsh As Hashtable
    Public formllamador As Form
    Public todosEmpleados As List(Of String)
    Public ids As New Hashtable

    ''' <summary>
    ''' Filled in Load from the matching hsh entry. It stays 0 when the entry is missing, zero or
    ''' negative. The handlers match its value against TreeView names and use it in listing lookups.
    ''' </summary>
    Private id_proceso_seleccion As Integer
    Private id_estructura As Integer
    Private id_subcapitulo As Integer
    Private id_categoria As Integer
    Private id_turno As Integer


    ''' <summary>
    ''' Receives every key of hsh in enumeration order, including keys whose value was skipped.
    ''' </summary>
    Dim elementos As New ArrayList
    Private Sub Form_empl_pte_definir_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim emp As Empleado
        ' emp is only a local variable, but the handlers attached at the end of Load keep it alive
        ' for the form's lifetime.
        emp = New Empleado(id_asunto_, _auth_id, todosEmpleados)
        lbx_empleados.Visible = False
        Dim myEnumerator As IDictionaryEnumerator = hsh.GetEnumerator()
        Do While myEnumerator.MoveNext()
            Dim oDictionaryEntry As DictionaryEntry = myEnumerator.Current()
            elementos.Add(oDictionaryEntry.Key)
            ' Entries with a value of 0 or less leave the matching field at its default of 0.
            ' Their key is still recorded in elementos.
            If Not oDictionaryEntry.Value <= 0 Then
                If oDictionaryEntry.Key = "proceso_seleccion" Then
                    id_proceso_seleccion = oDictionaryEntry.Value
                ElseIf oDictionaryEntry.Key = "elemento_estructura_listado" Then
                    id_estructura = oDictionaryEntry.Value
                ElseIf oDictionaryEntry.Key = "subcapitulo" Then
                    id_subcapitulo = oDictionaryEntry.Value
                ElseIf oDictionaryEntry.Key = "categoria" Then
                    id_categoria = oDictionaryEntry.Value
                ElseIf oDictionaryEntry.Key = "turno" Then
                    id_turno = oDictionaryEntry.Value
                End If
            End If
        Loop
        ' The handlers are wired after the loop, so the Empleado instance exists before any text
        ' is typed into tb_empleado.
        AddHandler tb_empleado.TextChanged, AddressOf emp.tb_TextChanged
        AddHandler tb_empleado.Click, AddressOf emp.input_Click
        AddHandler lbx_empleados.KeyUp, AddressOf emp.lista_autocomplete_KeyUp

    End Sub

    Private Sub Fecha_incorp_Click(sender As Object, e As EventArgs) Handles Fecha_incorp.Click
        Dim consultorio As ConsultasCaptador


        consultorio = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim f_inicio As String
        ' IIf evaluates both branches, so the picker's value is always formatted. When the picker
        ' text is empty, the result is MinDate converted to a string; otherwise the chosen day
        ' becomes a yyyy-MM-dd string.
        f_inicio = IIf(dtp_fecha.Text = "", dtp_fecha.MinDate, dtp_fecha.Value.ToString("yyyy-MM-dd"))


        Dim dtp_fecha2 As New DataTable
        dtp_fecha2.Columns.Add("inicio")
        dtp_fecha2.Columns.Add("e_crear")
        dtp_fecha2.Columns.Add("f_crear")
        ' Turns the MinDate sentinel back into an empty string, so a blank picker stores an empty
        ' start value and adds no date suffix to the node name.
        If CDate(f_inicio) = dtp_fecha.MinDate Then
            f_inicio = ""
        End If
        ' Column order matches the Columns.Add calls: the value, then _auth_id as e_crear, then
        ' the current time as f_crear.
        dtp_fecha2.Rows.Add(f_inicio, _auth_id, Now)

        Dim tvi As New TreeView

        ' Searches formllamador recursively and compares each TreeView's Name with the integer id
        ' through VB conversion. If nothing matches, tvi stays a new, empty TreeView.
        For Each Ctrl As Control In ObtenerControles(Of TreeView)(formllamador)
            If Ctrl.Name = id_proceso_seleccion Then
                tvi = Ctrl
                Exit For
            End If

        Next


        Dim t As Integer = 0

        Dim rootNode As TreeNode
        ' If several top-level nodes have Tag 0, the last one wins. If none does, rootNode stays
        ' Nothing.
        For Each d As TreeNode In tvi.Nodes
            If d.Tag = 0 Then
                rootNode = d
            End If
        Next

        Dim arr As List(Of TreeNode) = SeleccionPersonal.FlattenBreadth(rootNode)

        Dim arr_marcados As New List(Of TreeNode)
        Dim hay_marcados As Boolean = False
        ' Collects every checked node of the flattened list, whatever its Tag. Only nodes tagged
        ' "1001" are written later, but any checked node counts as a selection.
        For Each d As TreeNode In arr
            If d.Checked Then
                hay_marcados = True
                arr_marcados.Add(d)
            End If
        Next

        If hay_marcados = False Then
            MsgBox("Selecciona un empleado al menos")
            Exit Sub
        Else

            For Each d As TreeNode In arr_marcados

                If d.Tag = "1001" Then
                    ' The node's Name carries the id_estructura. Only listing rows for this
                    ' process that have no f_eliminar are matched.
                    id_listado = consultorio.consulta_string("SELECT id_listado FROM cptcn_listados WHERE id_proceso_seleccion = " & id_proceso_seleccion & " AND id_estructura = " & d.Name & " AND f_eliminar IS NULL", "id_listado")
                    ' The existing id is handed over, and the return value replaces id_listado. A
                    ' nonzero result is what counts the node as updated in t.
                    id_listado = consultorio.update_insert_select_tabla(dtp_fecha2, "cptcn_listados", "id_listado", id_listado)

                    Dim id_nodo As Integer = consultorio.consulta_string("SELECT id_nodo FROM cptcn_nodo_estructura WHERE id_estructura = ( SELECT id_estructura FROM cptcn_listados WHERE id_listado = " & id_listado & ")", "id_nodo")


                    Dim nombre As String
                    ' Walks listing to structure to node to id_tabla to reach the code of the
                    ' empty-employee record. That code becomes the base of the new node name.
                    nombre = consultorio.consulta_string("SELECT cod_empleado_vacio FROM cptcn_empleado_vacio WHERE id_empleado_vacio = (SELECT id_tabla FROM cptcn_nodos WHERE id_nodo = 
(SELECT id_nodo FROM cptcn_nodo_estructura WHERE id_estructura = ( SELECT id_estructura FROM cptcn_listados WHERE id_listado = " & id_listado & ")))", "cod_empleado_vacio")
                    If f_inicio <> "" Then
                        ' The start date is appended in the system's short date format. A blank
                        ' picker leaves only the base code.
                        nombre = nombre & " " & FormatDateTime(CDate(f_inicio), DateFormat.ShortDate)
                    End If
                    ' Single quotes are doubled so the name can sit inside the SQL string literal.
                    consultorio.ejecutar_update("UPDATE cptcn_nodos SET nombre = '" & Replace(nombre, "'", "''") & "' WHERE id_nodo = " & id_nodo)

                    Dim nodito As New TreeNode
                    ' nodito ends up referring to the same node as d, so the visible tree text
                    ' changes without a reload. The freshly created TreeNode is discarded.
                    nodito = d
                    nodito.Text = nombre
                    If id_listado <> 0 Then
                        t += 1
                    End If

                End If

            Next
            ' t is also 0 when every checked node had a tag other than "1001", which leads to the
            ' error message.
            If t > 0 Then
                MsgBox("Se han añadido fecha inicio en el listado a " & t & " empleados vacios")
            Else
                MsgBox("Error en el proceso")
            End If
        End If
    End Sub

    Private Sub Fecha_fin_Click(sender As Object, e As EventArgs) Handles Fecha_fin.Click
        Dim consultorio As ConsultasCaptador


        consultorio = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim f_fin As String
        ' Same sentinel handling as the start date: an empty picker stores an empty value in the
        ' fin column.
        f_fin = IIf(dtp_fecha.Text = "", dtp_fecha.MinDate, dtp_fecha.Value.ToString("yyyy-MM-dd"))


        Dim dtp_fecha2 As New DataTable
        dtp_fecha2.Columns.Add("fin")
        dtp_fecha2.Columns.Add("e_crear")
        dtp_fecha2.Columns.Add("f_crear")

        If CDate(f_fin) = dtp_fecha.MinDate Then
            f_fin = ""
        End If

        dtp_fecha2.Rows.Add(f_fin, _auth_id, Now)

        Dim tvi As New TreeView

        For Each Ctrl As Control In ObtenerControles(Of TreeView)(formllamador)

            If Ctrl.Name = id_proceso_seleccion Then
                tvi = Ctrl
                Exit For
            End If

        Next


        Dim t As Integer = 0
        Dim rootNode As TreeNode
        For Each d As TreeNode In tvi.Nodes
            If d.Tag = 0 Then
                rootNode = d
            End If
        Next

        Dim arr As List(Of TreeNode) = SeleccionPersonal.FlattenBreadth(rootNode)
        Dim arr_marcados As New List(Of TreeNode)
        Dim hay_marcados As Boolean = False
        For Each d As TreeNode In arr
            If d.Checked Then
                hay_marcados = True
                arr_marcados.Add(d)
            End If
        Next

        If hay_marcados = False Then
            MsgBox("Selecciona un empleado al menos")
            Exit Sub
        Else

            ' Unlike the start-date handler, only the listing row is written here; node names in
            ' the tree are left unchanged.
            For Each d As TreeNode In arr_marcados

                If d.Tag = "1001" Then
                    id_listado = consultorio.consulta_string("SELECT id_listado FROM cptcn_listados WHERE id_proceso_seleccion = " & id_proceso_seleccion & " AND id_estructura = " & d.Name & " AND f_eliminar IS NULL", "id_listado")
                    id_listado = consultorio.update_insert_select_tabla(dtp_fecha2, "cptcn_listados", "id_listado", id_listado)
                    If id_listado <> 0 Then
                        t += 1
                    End If

                End If

            Next
            If t > 0 Then
                MsgBox("Se han añadido fecha de fin en el listado a " & t & " empleados vacios")
            Else
                MsgBox("Error en el proceso")
            End If
        End If
    End Sub

    Private Sub Cambiar_empleado_Click(sender As Object, e As EventArgs) Handles Cambiar_empleado.Click
        Dim consultorio As ConsultasCaptador


        consultorio = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim dtp_fecha2 As New DataTable
        dtp_fecha2.Columns.Add("cod_empleado")
        dtp_fecha2.Columns.Add("e_crear")
        dtp_fecha2.Columns.Add("f_crear")

        Dim cod_empleado As Integer
        ' Reads the number between the first "(" and the first ")" of the selected text. It
        ' returns -1 when either parenthesis is missing.
        cod_empleado = codigo_empleado(tb_empleado.Text)

        If IsDBNull(cod_empleado) Or cod_empleado = -1 Then
            MsgBox("Empleado no valido. Proceso cancelado")
            Exit Sub
        Else
            dtp_fecha2.Rows.Add(cod_empleado, _auth_id, Now)
        End If


        Dim tvi As New TreeView

        For Each Ctrl As Control In ObtenerControles(Of TreeView)(formllamador)

            If Ctrl.Name = id_proceso_seleccion Then
                tvi = Ctrl
                Exit For
            End If

        Next

        Dim rootNode As TreeNode
        Dim t As Integer = 0
        For Each d As TreeNode In tvi.Nodes
            If d.Tag = 0 Then
                rootNode = d
            End If
        Next
        Dim arr As List(Of TreeNode) = SeleccionPersonal.FlattenBreadth(rootNode)
        Dim hay_marcados As Boolean = False

        ' t counts checked nodes across the whole tree, not successful writes. The count is
        ' reported at the end.
        For Each d As TreeNode In arr
            If d.Checked Then
                hay_marcados = True
                t += 1
            End If
        Next
        ' Exactly one checked node is required. Zero or several cancel the process before any
        ' database change.
        If Not hay_marcados Or Not t = 1 Then
            MsgBox("Solo puede seleccionar un empleado")
            Exit Sub
        Else
            For Each d As TreeNode In arr

                ' And evaluates both operands. If the single checked node is not tagged "1001",
                ' nothing is written, yet the final message still reports one employee.
                If d.Checked And d.Tag = "1001" Then
                    Dim campo As String = "empleados"
                    Dim condicion As String = "cod_empleado"
                    Dim id_condicion As Integer = cod_empleado
                    Const tag_empleado As String = "1000"
                    ' SeleccionPersonal holds a shared _auth_id, which has to be set before
                    ' insert_nodo uses it.
                    SeleccionPersonal._auth_id = _auth_id
                    Dim id_nodo As Integer
                    ' insert_nodo returns the id of the new employee node, and the following
                    ' queries link it in.
                    id_nodo = SeleccionPersonal.insert_nodo(campo, condicion, id_condicion, tag_empleado)
                    'consulto nombre de empleado y se lo paso
                    Dim nombre_empleado As String
                    nombre_empleado = consultorio.consulta_string("SELECT nombre FROM cptcn_nodos WHERE id_nodo = " & id_nodo, "nombre")

                    ' Must run before the next update: its subquery finds the old node through
                    ' cptcn_nodo_estructura, which the next statement repoints to id_nodo.
                    consultorio.ejecutar_update("UPDATE cptcn_nodos SET f_eliminar = Now(), e_eliminar = " & _auth_id & " WHERE id_nodo = (SELECT id_nodo FROM cptcn_nodo_estructura WHERE id_estructura = " & d.Name & " )")
                    consultorio.ejecutar_update("UPDATE cptcn_nodo_estructura SET id_nodo = " & id_nodo & " WHERE id_estructura = " & d.Name)

                    id_listado = consultorio.consulta_string("SELECT id_listado FROM cptcn_listados WHERE id_proceso_seleccion = " & id_proceso_seleccion & " AND id_estructura = " & d.Name & " AND f_eliminar IS NULL", "id_listado")
                    ' Stores the parsed employee code in the listing row of this structure.
                    id_listado = consultorio.update_insert_select_tabla(dtp_fecha2, "cptcn_listados", "id_listado", id_listado)


                    Dim nodo As New TreeNode
                    nodo = d
                    nodo.Text = nombre_empleado
                    ' Retagging and unchecking the node means later runs of these handlers no
                    ' longer treat it as a "1001" node.
                    nodo.Tag = tag_empleado
                    nodo.Checked = False
                End If
            Next
            MsgBox("Se ha cambiado empleado vacio en el listado a " & t & " empleados")
        End If


    End Sub

    Private Sub Observaciones_Click(sender As Object, e As EventArgs) Handles bt_observaciones.Click
        Dim consultorio As ConsultasCaptador


        consultorio = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim dtp_fecha2 As New DataTable
        dtp_fecha2.Columns.Add("observaciones_listado")
        dtp_fecha2.Columns.Add("e_crear")
        dtp_fecha2.Columns.Add("f_crear")

        Dim tb_observaciones As String
        tb_observaciones = TextBox1.Text
        ' The text box content is stored as is. An empty box still writes an empty value to each
        ' listing.
        dtp_fecha2.Rows.Add(tb_observaciones, _auth_id, Now)

        Dim tvi As New TreeView

        For Each Ctrl As Control In ObtenerControles(Of TreeView)(formllamador)

            If Ctrl.Name = id_proceso_seleccion Then
                tvi = Ctrl
                Exit For
            End If

        Next

        Dim t As Integer = 0
        Dim rootNode As TreeNode

        For Each d As TreeNode In tvi.Nodes
            If d.Tag = 0 Then
                rootNode = d
            End If
        Next

        Dim arr As List(Of TreeNode) = SeleccionPersonal.FlattenBreadth(rootNode)

        Dim arr_marcados As New List(Of TreeNode)
        Dim hay_marcados As Boolean = False
        For Each d As TreeNode In arr
            If d.Checked Then
                hay_marcados = True
                arr_marcados.Add(d)
            End If
        Next

        If hay_marcados = False Then
            MsgBox("Selecciona un empleado al menos")
            Exit Sub
        Else


            For Each d As TreeNode In arr_marcados
                If d.Tag = "1001" Then
                    id_listado = consultorio.consulta_string("SELECT id_listado FROM cptcn_listados WHERE id_proceso_seleccion = " & id_proceso_seleccion & " AND id_estructura = " & d.Name & " AND f_eliminar IS NULL", "id_listado")
                    id_listado = consultorio.update_insert_select_tabla(dtp_fecha2, "cptcn_listados", "id_listado", id_listado)
                    If id_listado <> 0 Then
                        t += 1
                    End If

                End If

            Next
            If t > 0 Then
                MsgBox("Se han añadido observaciones en el listado a " & t & " empleados vacios")
            Else
                MsgBox("Error en el proceso")
            End If
        End If

    End Sub

    Private Sub bt_comentarios_zona_Click(sender As Object, e As EventArgs) Handles bt_comentarios_zona.Click
        Dim consultorio As ConsultasCaptador


        consultorio = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim dtp_fecha2 As New DataTable
        dtp_fecha2.Columns.Add("zona")
        dtp_fecha2.Columns.Add("e_crear")
        dtp_fecha2.Columns.Add("f_crear")

        Dim tb_observaciones As String
        tb_observaciones = tb_comentarios_zona.Text
        ' Works like Observaciones_Click but writes tb_comentarios_zona into the zona column.
        dtp_fecha2.Rows.Add(tb_observaciones, _auth_id, Now)

        Dim tvi As New TreeView

        For Each Ctrl As Control In ObtenerControles(Of TreeView)(formllamador)

            If Ctrl.Name = id_proceso_seleccion Then
                tvi = Ctrl
                Exit For
            End If

        Next
        Dim t As Integer = 0
        Dim rootNode As TreeNode

        For Each d As TreeNode In tvi.Nodes
            If d.Tag = 0 Then
                rootNode = d
            End If
        Next

        Dim arr As List(Of TreeNode) = SeleccionPersonal.FlattenBreadth(rootNode)

        Dim arr_marcados As New List(Of TreeNode)
        Dim hay_marcados As Boolean = False
        For Each d As TreeNode In arr
            If d.Checked Then
                hay_marcados = True
                arr_marcados.Add(d)
            End If
        Next

        If hay_marcados = False Then
            MsgBox("Selecciona un empleado al menos")
            Exit Sub
        Else


            For Each d As TreeNode In arr_marcados
                If d.Tag = "1001" Then
                    id_listado = consultorio.consulta_string("SELECT id_listado FROM cptcn_listados WHERE id_proceso_seleccion = " & id_proceso_seleccion & " AND id_estructura = " & d.Name & " AND f_eliminar IS NULL", "id_listado")
                    id_listado = consultorio.update_insert_select_tabla(dtp_fecha2, "cptcn_listados", "id_listado", id_listado)
                    If id_listado <> 0 Then
                        t += 1
                    End If

                End If

            Next
            If t > 0 Then
                MsgBox("Se han añadido comentarios de zona en el listado a " & t & " empleados vacios")
            Else
                MsgBox("Error en el proceso")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Example: for "X (42)", "(" is at index 2, so pos1 = 3; ")" is at index 5, so pos2 = 4. The
    ''' substring of length 2 gives "42", which converts to 42.
    ''' </summary>
    Function codigo_empleado(txt As String) As Integer
        'saca código de empleado de los parentesis
        Dim cadena1 As String = "("
        Dim cadena2 As String = ")"
        Dim lon As Integer
        ' Or evaluates both tests, so a text with only one of the parentheses also yields -1.
        If Not txt.Contains(cadena1) Or Not txt.Contains(cadena2) Then
            lon = -1
        Else
            Dim pos1 As Integer = txt.IndexOf(cadena1) + 1
            Dim pos2 As Integer = txt.IndexOf(cadena2) - 1

            ' The substring is converted implicitly to Integer, so non-numeric text between the
            ' parentheses raises a conversion exception. If ")" comes before "(", the negative
            ' length makes Substring throw.
            lon = txt.Substring(pos1, pos2 - pos1 + 1)

        End If
        Return lon

    End Function

    ''' <summary>
    ''' Walks the control tree depth first, adding each matching control before its descendants. The
    ''' container itself is not included, but controls inside nested panels are.
    ''' </summary>
    Public Function ObtenerControles(Of T As Control)(contenedor As Control) As List(Of T)
        Dim resultado As New List(Of T)
        For Each ctrl As Control In contenedor.Controls
            If TypeOf ctrl Is T Then resultado.Add(ctrl)
            resultado.AddRange(ObtenerControles(Of T)(ctrl))
        Next
        Return resultado
    End Function
End Class
