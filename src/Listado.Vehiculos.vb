Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Windows
Imports DataGridViewAutoFilter

Partial Public Class Listado
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------
    'Variables del llamador

    'Esto es necesario porque el proceso de selección debe encontrarse abierto para realizar cambios en él (en el caso de que se esté realizando)
    'Así podemos acceder a él, si no se tuviese qeu cerrar y volver a abrir

    '------------------------------------------------------------------------------------------------------------------------



    '------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------
    'Conductor
    Private Sub bt_vehiculo_Click(sender As Object, e As EventArgs) Handles bt_vehiculo.Click, bt_eliminar_vehiculo.Click

        ' The same handler serves both buttons; the clicked button's name decides clear mode
        ' ("eliminar") or assign mode.
        Dim boton As New Button
        boton = sender

        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim dt_data As New DataTable

        dt_data.Columns.Add("conductor")
        dt_data.Columns.Add("e_crear")
        dt_data.Columns.Add("f_crear")

        '------ compruebo si el empleado ya está en el proceso de selección
        Dim tv_proceso As New TreeView

        ' The process tree lives on the caller form and is matched by its Name against
        ' id_proceso_seleccion, so formllamador must still be open.
        For Each arbol As Control In ObtenerControles(Of TreeView)(Me.formllamador)
            If arbol.Name = id_proceso_seleccion Then
                tv_proceso = arbol
                Exit For
            End If
        Next

        'busco a qué estructura pertenece el nodo que estoy tratando
        Dim conta_estructura As Integer = 0
        Dim mynod As New TreeNode
        ' The top-level node tagged 0 is taken as the starting node; if several match, the last
        ' one wins.
        For Each nodo As TreeNode In tv_proceso.Nodes
            If nodo.Tag = 0 Then
                mynod = nodo
            End If
        Next

        'llamo a la función de búsqueda que él llama a si misma y me aporta una lista de nodos hijos de la raíz que le paso, aunque ella no es la raíz, pero yo lo sé
        Dim lista_nodos As List(Of TreeNode) = SeleccionPersonal.FlattenBreadth(mynod)

        'Aquí voy a tener todos los nodos que tenga el proceso, así que los tengo que recorrer haciendo tratamiento a aquellos que tengan el check a true

        Dim lista_nodos_checked As New List(Of TreeNode)
        Dim hay_ins_selec As Boolean = False
        For Each nodo_ As TreeNode In lista_nodos
            If nodo_.Checked Then
                hay_ins_selec = True
                lista_nodos_checked.Add(nodo_)
            End If
        Next

        If hay_ins_selec = False Then
            MsgBox("Selecciona un empleado al menos")
            Exit Sub
        End If

        Dim rb_checked As RadioButton = gb_conductor.Controls.OfType(Of RadioButton).FirstOrDefault(Function(r) r.Checked)
        ' Marker appended to each stored value. For example, process 12 with "Sí" checked gives
        ' "#12#s", and with "No" it gives "#12#n".
        Dim valores As String = "#" & id_proceso_seleccion & "#" & rb_checked.Text.Substring(0, 1).ToLower
        Dim es As String

        For Each nodo_ As TreeNode In lista_nodos_checked

            'no tiene sentido un proceso sin nodo, salvo que se esté borrando todo, que ya lo abordo con el ""
            If nodo_.Tag = "1000" AndAlso nodo_.Name <> "" Then
                ' In clear mode a single space is stored with no marker. The later check es <> " "
                ' relies on this exact value.
                If boton.Name.Contains("eliminar") Then
                    es = " "
                    valores = ""
                Else
                    ' A driver stores their own code, found through id_estructura, then id_nodo,
                    ' then id_tabla. A passenger stores the code of the driver picked in
                    ' cb_conductor.
                    If rb_checked.Text = "Sí" Then
                        Dim id_est As Integer = CInt(nodo_.Name)
                        Dim id_nodo As Integer = CInt(c.consulta_string("SELECT e.id_nodo FROM cptcn_nodo_estructura as e WHERE e.id_estructura = " & id_est, "id_nodo"))
                        es = c.consulta_string("SELECT n.id_tabla FROM cptcn_nodos as n WHERE n.id_nodo = " & id_nodo, "id_tabla")
                    Else
                        es = cb_conductor.SelectedValue
                    End If
                End If

                ' Each stored value is the code followed by the marker. For example, "345#12#s"
                ' marks employee 345 as a driver in process 12.
                dt_data.Rows.Add(es & valores, _auth_id, Now)

                ' Finds the active listing row for this employee in this process.
                ' update_insert_select_tabla then receives that id and returns the id that ends up
                ' in id_listado_nodo.
                Dim id_listado_nodo As Integer = CInt(c.consulta_string("SELECT id_listado FROM cptcn_listados WHERE id_proceso_seleccion = " & id_proceso_seleccion & " AND id_estructura = " & CInt(nodo_.Name) & " AND f_eliminar IS NULL;", "id_listado"))

                id_listado_nodo = c.update_insert_select_tabla(dt_data, "cptcn_listados", "id_listado", id_listado_nodo)

                conta_estructura = conta_estructura + 1
            ElseIf nodo_.Tag = "1000" Then
                MsgBox("El empleado ha cambiado la estructura y no está actualizada, cierre el formulario y vuelve a entrar.")
            End If
        Next

        Dim dt_sql As New DataTable
        ' Drivers are the rows whose value carries "#<process>#s", which is the marker written
        ' above with "Sí".
        dt_sql = c.consulta_datatable("SELECT DISTINCT l.cod_empleado as codigo, e.nombre_completo as nombre FROM cptcn_listados as l LEFT JOIN empleados as e on e.cod_empleado=l.cod_empleado 
WHERE l.f_eliminar IS NULL AND l.conductor LIKE '%#" & id_proceso_seleccion & "#s%';")
        ' The handler is detached while rebinding so that reloading the list does not fire the
        ' selection-change logic.
        RemoveHandler cb_conductor.SelectedIndexChanged, AddressOf cb_conductor_SelectedIndexChanged
        cargar_combobox(cb_conductor, dt_sql)
        AddHandler cb_conductor.SelectedIndexChanged, AddressOf cb_conductor_SelectedIndexChanged
        ' After an assignment, the combo is set to the value just stored. After a clear, it is
        ' left unselected.
        If es <> " " Then
            cb_conductor.SelectedValue = es
        End If

        If boton.Name.Contains("eliminar") Then
            ' The colour on the "Sí" button shows whether a driver or passenger assignment was
            ' just made or cleared.
            rb_conductor_si.BackColor = SystemColors.Control
        Else
            rb_conductor_si.BackColor = Color.PaleGreen
        End If


        MsgBox("Se han incorporado conductores/pasajeros a " & conta_estructura & " empleados")

    End Sub

    Sub cargar_combobox(cb As ComboBox, dt As DataTable)

        ' The old binding is fully reset before the new table is bound, so no earlier source,
        ' member or text is carried over.
        cb.DataSource = Nothing
        cb.ValueMember = Nothing
        cb.DisplayMember = Nothing
        cb.SelectedValue = Nothing
        cb.Text = Nothing

        cb.DataSource = dt
        cb.DisplayMember = "nombre"
        ' Names are displayed, and the employee code in "codigo" becomes SelectedValue.
        cb.ValueMember = "codigo"

    End Sub
    Sub cargar_combobox_solonombre(cb As ComboBox, dt As DataTable)

        cb.DataSource = Nothing
        cb.ValueMember = Nothing
        cb.DisplayMember = Nothing
        cb.SelectedValue = Nothing
        cb.Text = Nothing

        cb.DataSource = dt
        cb.DisplayMember = "nombre"

    End Sub
    ''' <summary>
    ''' Returns the text between the first "(" and the first ")". For example, "Ana (42)" gives
    ''' "42". If either bracket is missing, the text is returned unchanged.
    ''' </summary>
    Public Function id_dato(txt As String) As String

        Dim val_id_dato As String = ""
        Dim primero As String = "("
        Dim segundo As String = ")"
        If txt.Contains(primero) = False Or txt.Contains(segundo) = False Then
            val_id_dato = txt
        Else
            Dim a As Integer = txt.IndexOf(primero) + 1
            Dim b As Integer = txt.IndexOf(segundo) - 1
            val_id_dato = txt.Substring(a, b - a + 1)
        End If

        Return val_id_dato

    End Function
    '------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------

    Private Sub bt_comentarios_vehiculos_Click(sender As Object, e As EventArgs) Handles bt_comentarios_vehiculos.Click

        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim origen As String = IIf(tb_comentarios_vehiculos.Text = "", "", tb_comentarios_vehiculos.Text)
        Dim dt_data As New DataTable

        dt_data.Columns.Add("comentario_vehiculo")
        dt_data.Columns.Add("e_crear")
        dt_data.Columns.Add("f_crear")

        ' This one row, holding the comment, user and time, is reused for every ticked employee.
        dt_data.Rows.Add(origen, _auth_id, Now)

        '------ compruebo si el empleado ya está en el proceso de selección
        Dim tv_proceso As New TreeView

        For Each arbol As Control In ObtenerControles(Of TreeView)(Me.formllamador)
            If arbol.Name = id_proceso_seleccion Then
                tv_proceso = arbol
                Exit For
            End If
        Next

        'busco a qué estructura pertenece el nodo que estoy tratando
        Dim mynod As TreeNode
        Dim conta_estructura As Integer = 0
        For Each nodo As TreeNode In tv_proceso.Nodes
            If nodo.Tag = 0 Then
                mynod = nodo
            End If
        Next

        'llamo a la función de búsqueda que él llama a si misma y me aporta una lista de nodos hijos de la raíz que le paso, aunque ella no es la raíz, pero yo lo sé
        Dim lista_nodos As List(Of TreeNode) = SeleccionPersonal.FlattenBreadth(mynod)

        'Aquí voy a tener todos los nodos que tenga el proceso, así que los tengo que recorrer haciendo tratamiento a aquellos que tengan el check a true

        Dim lista_nodos_checked As New List(Of TreeNode)
        Dim hay_ins_selec As Boolean = False
        For Each nodo_ As TreeNode In lista_nodos
            If nodo_.Checked Then
                hay_ins_selec = True
                lista_nodos_checked.Add(nodo_)
            End If
        Next

        If hay_ins_selec = False Then
            MsgBox("Selecciona un empleado al menos")
            Exit Sub
        End If

        For Each nodo_ As TreeNode In lista_nodos_checked

            'no tiene sentido un proceso sin nodo, salvo que se esté borrando todo, que ya lo abordo con el ""
            If nodo_.Tag = "1000" Then
                ' An empty Name means the tree no longer matches the stored structure, so that
                ' employee is skipped and not counted.
                If nodo_.Name <> "" Then

                    Dim id_listado_nodo As Integer = CInt(c.consulta_string("SELECT id_listado FROM cptcn_listados WHERE id_proceso_seleccion = " & id_proceso_seleccion & " AND id_estructura = " & CInt(nodo_.Name) & " AND f_eliminar IS NULL;", "id_listado"))

                    id_listado_nodo = c.update_insert_select_tabla(dt_data, "cptcn_listados", "id_listado", id_listado_nodo)

                    conta_estructura = conta_estructura + 1
                Else
                    MsgBox("El empleado ha cambiado la estructura y no está actualizada, cierre el formulario y vuelve a entrar. Puedes copiar las observaciones y pegarlas una vez abierto de nuevo el formulario")
                End If
            End If
        Next

        MsgBox("Comentarios vehiculos añadidos a " & conta_estructura & " empleados")

    End Sub

End Class
