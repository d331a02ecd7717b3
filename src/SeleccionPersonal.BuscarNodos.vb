' Finds and acts on nodes of the structure tree shown in the active tab or split-container panel,
' either by walking TreeNode collections in memory or by querying the cptcn_nodos and
' cptcn_nodo_estructura tables through ConsultasCaptador. A node's Name holds its id_estructura
' and its Tag holds a numeric marker, and Tag 0 marks the top-level node the search helpers start
' from. Handlers read the node held in nodo_rightbutton or the clicked node, collect ids from its
' ancestors via nodos_padre, and then open Form_empl_pte_definir or Ordenar_Nodo_Arbol, or fill a
' search box. A failed search is reported as Nothing, as a new empty TreeNode or as a node named
' no_existe, depending on the method, so each caller must check for the form its helper uses. The
' fields nombre_empleado_estructura, cod_empleado_estructura and lista_nodos_padre_empleado are
' overwritten both by the listing path and by renombrar_variables.
Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

    Public Sub llamar_definir_empleado_vacio(sender As Object, e As EventArgs)

        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim tb_control As New TabControl

        tb_control = seleccionar_tcinicio(spc_gestion_principal)

        Dim tp As New TabPage
        tp = seleccionar_tabpage_activo(tb_control)

        Dim trw As New TreeView
        ' The loop keeps overwriting trw, so if the active tab page holds several TreeViews the
        ' last one found is used.
        For Each t As TreeView In ObtenerControles(Of TreeView)(tp)
            trw = t
        Next

        Dim nodo As TreeNode

        For Each n As TreeNode In trw.Nodes
            nodo = n
        Next


        ' Every query below uses the node in nodo_rightbutton, not a node of trw. Its Text becomes
        ' the name, and its Name is used as the id_estructura.
        nombre_empleado_estructura = nodo_rightbutton.Text

        cod_empleado_estructura = consultas.consulta_string("SELECT n.id_tabla FROM cptcn_nodos as n LEFT JOIN cptcn_nodo_estructura as e on e.id_nodo=n.id_nodo WHERE n.f_eliminar IS NULL AND e.id_estructura = " & nodo_rightbutton.Name, "id_tabla")

        lista_nodos_padre_empleado.Clear()

        ' These are the ids of the node's ancestors. Each one is looked up below to collect the
        ' record ids of the levels that enclose the node.
        lista_nodos_padre_empleado = nodos_padre(nodo_rightbutton)

        ' Maps one fixed key per source table to that row's id_tabla. Rows from any other table
        ' are ignored. Hashtable.Add throws if two ancestors come from the same table.
        Dim hsh As New Hashtable

        For Each id_padre In lista_nodos_padre_empleado

            Dim tabla_class As New DataTable
            tabla_class = consultas.consulta_datatable("SELECT n.* FROM cptcn_nodos as n LEFT JOIN cptcn_nodo_estructura as e on e.id_nodo=n.id_nodo WHERE e.id_estructura = " & id_padre)

            For Each fila In tabla_class.Rows
                Select Case fila("tabla")
                    Case "cptcn_proceso_seleccion"
                        hsh.Add("proceso_seleccion", fila("id_tabla"))
                    Case "cptcn_2_elementos_estructura_listado"
                        hsh.Add("elemento_estructura_listado", fila("id_tabla"))
                    Case "cptcn_subcapitulos"
                        hsh.Add("subcapitulo", fila("id_tabla"))
                    Case "cptcn_categorias"
                        hsh.Add("categoria", fila("id_tabla"))
                    Case "cptcn_turnos"
                        hsh.Add("turno", fila("id_tabla"))
                End Select


            Next fila



        Next id_padre

        Dim id_listado As Integer
        ' The listing row attached to the same id_estructura supplies the id. The string result is
        ' converted to Integer on assignment.
        id_listado = consultas.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_estructura = " & nodo_rightbutton.Name, "id_listado")

        ' Passes the listing id and the collected ancestor ids to definir_empleado_vacio through a
        ' late-bound call by name.
        CallByName(Me, "definir_empleado_vacio", CallType.Get, id_listado, hsh)


    End Sub

    Public Sub definir_empleado_vacio(id_listado As Integer, ht As Hashtable)

        Dim nombre_ventana As String = "Ficha listado"

        Dim panel = New Panel_Inicio()
        ' Permissions are fetched again for _auth_id through a new Panel_Inicio each time this
        ' method runs.
        _permisos_cptcn = panel.recuperar_permisos_cptcn(_auth_id)


        ' The form only opens if the window name "Ficha listado" appears in the permission
        ' collection.
        If Not _permisos_cptcn.Contains(nombre_ventana) Then
            MsgBox("No tiene acceso a " & nombre_ventana)
            Exit Sub
        End If

        ' The new form gets the session context and the ancestor hashtable, and formllamador = Me
        ' gives it a reference back to this form. Show is non-modal, so this method returns at
        ' once.
        Dim formulario_empl As New Form_empl_pte_definir
        formulario_empl._auth_id = _auth_id
        formulario_empl.id_listado = id_listado
        formulario_empl.todosEmpleados = todosEmpleados
        formulario_empl.ids = ids
        formulario_empl.id_asunto_ = id_asunto_
        formulario_empl.id_cliente_ = id_cliente_
        formulario_empl.hsh = ht
        formulario_empl.formllamador = Me
        formulario_empl.Show()

    End Sub
    Public Sub ordenar_nodo()

        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim tb_control As New TabControl
        tb_control = seleccionar_tcinicio(spc_gestion_principal)


        Dim spc As New SplitContainer

        spc = seleccinar_splitcontainer_activo()

        Dim trw As New TreeView
        ' Only TreeViews in Panel1 of the active split container are searched, and the last one
        ' found is used.
        For Each t As TreeView In ObtenerControles(Of TreeView)(spc.Panel1)
            trw = t
        Next

        If IsNothing(trw.SelectedNode) Then Exit Sub

        Dim nodo As TreeNode
        nodo = trw.SelectedNode

        ' ordenar_nodos runs on the selected node before its children are read from the database.
        ordenar_nodos(nodo)

        Dim dt As New DataTable
        ' Reads the non-deleted children of the selected node (id_padre is its Name) in their
        ' stored order.
        dt = consultas.consulta_datatable("SELECT e.id_estructura, e.orden as orden_actual, n.nombre FROM cptcn_nodo_estructura as e" & vbCrLf & "LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo" & vbCrLf & "WHERE e.f_eliminar IS NULL AND e.id_padre = " & nodo.Name & " ORDER BY e.orden ASC;")
        ' The current order stays in orden_actual. The empty nuevo_orden column is added before
        ' the table is handed to Ordenar_Nodo_Arbol.
        dt.Columns.Add("nuevo_orden")

        Dim formulario As New Ordenar_Nodo_Arbol
        formulario = New Ordenar_Nodo_Arbol
        formulario.trw = trw
        formulario.dt = dt
        formulario.Show()
        formulario.Focus()

    End Sub

    Public Sub Buscar_nodo()


        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)



        Dim InputBox As String
        InputBox = Microsoft.VisualBasic.InputBox("Introduce texto a buscar")


        ' Both the input and each node's text are lower-cased, so the substring match ignores
        ' case. A cancelled InputBox returns an empty string and leads to the message below.
        InputBox = LCase(InputBox)

        If InputBox <> "" Then


            Dim tb_control As New TabControl
            tb_control = seleccionar_tcinicio(spc_gestion_principal)


            Dim spc As New SplitContainer

            spc = seleccinar_splitcontainer_activo()

            Dim trw As New TreeView
            For Each t As TreeView In ObtenerControles(Of TreeView)(spc.Panel1)
                trw = t
            Next


            ' Only the selected node's list from FlattenBreadth is searched, in the order that
            ' method gives.
            Dim nodos As List(Of TreeNode) = FlattenBreadth(trw.SelectedNode)

            For Each n As TreeNode In nodos


                Dim padre As TreeNode = n
                Dim texto_padre As String = padre.Text
                texto_padre = LCase(texto_padre)

                If texto_padre.Contains(InputBox) Then

                    ' Each hit asks whether to keep searching. No selects that node and stops, and
                    ' Yes moves on. For example, entering "Turno" matches "TURNOS NOCHE". If every
                    ' hit is skipped, the selection stays unchanged.
                    If MsgBox(" Encontrado: " & UCase(texto_padre) & ". ¿Seguir buscando?", vbYesNo) = vbNo Then
                        trw.SelectedNode = padre
                        Exit Sub
                    End If
                Else

                End If

            Next
        Else
            MsgBox("No ha introducido ningún texto a buscar")
        End If


    End Sub
    Public Function Buscador_nodo_por_name(ByVal nombre As String, trw As TreeView) As TreeNode

        ' A miss or an empty nombre returns this new, unattached node rather than Nothing, so
        ' callers see an empty Name.
        Dim nodo_resultante As New TreeNode

        Dim padre As New TreeNode
        If nombre <> "" Then



            ' The search starts from the last top-level node whose Tag equals 0. If there is none,
            ' padre stays an empty node and nothing is found.
            For Each n As TreeNode In trw.Nodes
                If n.Tag = 0 Then
                    padre = n
                End If

            Next

            Dim nodos As List(Of TreeNode) = FlattenBreadth(padre)

            ' Matches Name exactly, and the first hit also becomes the tree's selection.
            For Each n As TreeNode In nodos
                Dim texto As String = n.Name

                If texto = nombre Then
                    nodo_resultante = n
                    trw.SelectedNode = nodo_resultante
                    Exit For
                End If

            Next
        End If


        Return nodo_resultante

    End Function

    Public Function Buscador_nodo2(ByVal n_text As String, ByVal tag_ As String, ByVal texto As String, trw As TreeView) As TreeNode

        Dim nodo_resultante As New TreeNode

        Dim padre As TreeNode
        For Each n As TreeNode In trw.Nodes
            If n.Tag = 0 Then
                padre = n
            End If

        Next


        Dim nodos As List(Of TreeNode) = FlattenBreadth(padre)

        ' First finds the anchor whose Tag and Text equal tag_ and texto. If none matches, padre
        ' is still the root, so the next search covers the whole tree.
        For Each n As TreeNode In nodos
            If n.Tag = tag_ And n.Text = texto Then
                padre = n
                Exit For
            End If
        Next


        Dim nodos_hijo_encontrado As List(Of TreeNode) = FlattenBreadth(padre)

        ' Returns the first node under the anchor whose Text equals n_text. If there is none, it
        ' returns a new node named no_existe.
        For Each n As TreeNode In nodos_hijo_encontrado
            If n.Text = n_text Then
                nodo_resultante = n

                Return nodo_resultante

            End If
        Next

        Dim nodo_no_existe = New TreeNode
        nodo_no_existe.Name = "no_existe"

        nodo_resultante = nodo_no_existe

        Return nodo_resultante


    End Function

    Public Function Buscador_nodo_en_bbdd(ByVal txt_buscado As String, ByVal id_padre As String) As Integer
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim id_estructura As Integer = -1

        Dim nodos_renovacionSobreBase As New DataTable
        ' Searches the database, not the tree. It lists the non-deleted children of id_padre and
        ' fetches each child's name with a separate query, so a parent with N children costs N+1
        ' queries.
        nodos_renovacionSobreBase = consultas.consulta_datatable("SELECT id_estructura, id_nodo FROM cptcn_nodo_estructura WHERE f_eliminar IS NULL AND id_padre = " & id_padre)


        For Each fila In nodos_renovacionSobreBase.Rows

            Dim nombre_nodo As String
            nombre_nodo = consultas.consulta_string("SELECT nombre FROM cptcn_nodos WHERE id_nodo = " & fila("id_nodo"), "nombre")

            ' The first child whose name equals txt_buscado supplies its id_estructura. A result
            ' of -1 means no child matched.
            If nombre_nodo = txt_buscado Then
                id_estructura = fila("id_estructura")
                Exit For
            End If

        Next fila

        Return id_estructura

    End Function


    Public Function Buscador_nodo_dentro_de_nodo(ByVal txt_buscar As String, ByVal dentro_de_nodo As String, trw As TreeView) As TreeNode

        ' Only txt_buscar is lower-cased. dentro_de_nodo is compared as given against lower-cased
        ' node text, so it must already be lower case to match.
        txt_buscar = LCase(txt_buscar)

        Dim nodo_a_devolver As TreeNode

        If txt_buscar <> "" Then

            Dim nodoSeleccionado As New TreeNode
            Dim nodos_seleccionados As List(Of TreeNode) = FlattenBreadth(trw.SelectedNode)

            ' There is no Exit For, so the last node in the selected subtree with that text
            ' becomes the container. If none matches, nodoSeleccionado stays an empty new node.
            For Each nodo In nodos_seleccionados

                Dim name_nodo = nodo.Text
                name_nodo = LCase(name_nodo)

                If name_nodo = dentro_de_nodo Then
                    nodoSeleccionado = nodo
                End If

            Next nodo


            Dim nodosdentro As List(Of TreeNode) = FlattenBreadth(nodoSeleccionado)

            For Each n As TreeNode In nodosdentro


                Dim padre As TreeNode = n
                Dim texto_padre As String = padre.Text
                texto_padre = LCase(texto_padre)

                ' Compares whole text, ignoring case. Each non-match resets the result to a
                ' no_existe node, so the result is either the first match or no_existe. An empty
                ' txt_buscar returns Nothing.
                If texto_padre = txt_buscar Then
                    nodo_a_devolver = n
                    Exit For
                Else
                    Dim nodo_no_existe = New TreeNode
                    nodo_no_existe.Name = "no_existe"
                    nodo_a_devolver = nodo_no_existe
                End If
            Next
        End If

        Return nodo_a_devolver

    End Function

    Public Function nodo_padre_subacpitulo(n As TreeNode, trw As TreeView) As TreeNode

        Dim padre As TreeNode

        For Each n_trw As TreeNode In trw.Nodes
            If n_trw.Tag = 0 Then
                padre = n_trw
            End If
        Next

        Dim nodos As List(Of TreeNode) = FlattenBreadth(padre)

        Dim lista_nodos_padre As New ArrayList

        lista_nodos_padre = nodos_padre(n)

        ' Ancestor ids are tried in the order nodos_padre returns them. The first id that names a
        ' node with Tag 2 under the root is returned, and Nothing if none does.
        For Each id_padre In lista_nodos_padre
            For Each n_padre In nodos
                If n_padre.Name = id_padre And n_padre.Tag = 2 Then
                    Dim nodo_padre As New TreeNode
                    nodo_padre = n_padre
                    Return nodo_padre

                End If
            Next n_padre
        Next id_padre


        Return Nothing

    End Function
    Public Function nodo_padre_categoria(n As TreeNode, trw As TreeView) As TreeNode

        Dim padre As TreeNode

        For Each n_trw As TreeNode In trw.Nodes
            If n_trw.Tag = 0 Then
                padre = n_trw
            End If
        Next

        Dim nodos As List(Of TreeNode) = FlattenBreadth(padre)

        Dim lista_nodos_padre As New ArrayList

        lista_nodos_padre = nodos_padre(n)

        ' Works like nodo_padre_subacpitulo but looks for Tag 3.
        For Each id_padre In lista_nodos_padre
            For Each n_padre In nodos
                If n_padre.Name = id_padre And n_padre.Tag = 3 Then
                    Dim nodo_padre As New TreeNode
                    nodo_padre = n_padre
                    Return nodo_padre
                End If

            Next n_padre


        Next id_padre

        Return Nothing

    End Function

    Public Sub refrescar_arbol(sender As Object, e As EventArgs)

        Dim bt As New Button()
        ' sender must be a Button. The tree is rebuilt through CrearNodoPadre before the button
        ' colour is reset to the default control colour.
        bt = sender
        CrearNodoPadre()

        bt.BackColor = SystemColors.Control

    End Sub

    Public Function renombrar_variables(variable1 As String, variable2 As String, frm As Form) As Object
        ' Overwrites the two class fields and caches frm's split container named
        ' spc_gestion_principal in spc_unico. If that container is not found, spc_unico keeps its
        ' earlier value. The method always returns 1.
        nombre_empleado_estructura = variable1
        cod_empleado_estructura = variable2
        For Each spc_control As SplitContainer In ObtenerControles(Of SplitContainer)(frm)
            If spc_control.Name = "spc_gestion_principal" Then
                spc_unico = spc_control
                Exit For
            End If
        Next

        Return 1

    End Function

    Public Sub ver_datos_empleado(sender As TreeView, e As TreeNodeMouseClickEventArgs)

        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim treeview_origen As New TreeView
        treeview_origen = sender

        Dim nodo As New TreeNode
        nodo = e.Node

        ' Only nodes tagged 1000 are handled, and a click on any other node does nothing.
        If nodo.Tag = 1000 Then

            Dim id_nodo As Integer = nodo.Name

            Dim cod_empl As String = ""

            ' The employee code is padded with zeros on the left to six characters, so 4521
            ' becomes 004521. Longer codes are kept as they are.
            cod_empl = consultas.consulta_string("SELECT cod_empleado FROM cptcn_nodos as n LEFT JOIN cptcn_nodo_estructura as e on e.id_nodo=n.id_nodo WHERE e.id_estructura = " & id_nodo, "cod_empleado").PadLeft(6, "0"c)

            Dim formulario As New Form
            Dim spc As New SplitContainer
            spc = seleccinar_splitcontainer_activo()

            ' Looks for the empleados_para_proceso form hosted in Panel2. If it is absent,
            ' formulario stays a blank Form with no text box, and nothing is written.
            For Each frm As Form In ObtenerControles(Of Form)(spc.Panel2)
                If frm.Name = "empleados_para_proceso" Then
                    formulario = frm
                End If
            Next

            Dim caja_texto As TextBox

            For Each tb As TextBox In ObtenerControles(Of TextBox)(formulario)
                If tb.Name = "tb_buscar_empleado" Then
                    caja_texto = tb
                    Exit For

                End If
            Next

            ' Only the search box's text is set here; this method does not run a search itself.
            If Not IsNothing(caja_texto) Then caja_texto.Text = cod_empl

            Exit Sub


        End If

    End Sub

End Class
