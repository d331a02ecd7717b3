' Links employee nodes of the selection structure tree to rows of cptcn_listados, opens the
' employee listing form and exports a selection process's listings to Excel. Both tree handlers
' take the node's ancestors from nodos_padre and query cptcn_nodos for each ancestor's table and
' id_tabla. They gather these into a Hashtable keyed by kind (proceso_seleccion, categoria, turno
' and others), which is later handed to the Listado form. ventana_empleado_listado reads the form
' fields cod_empleado_estructura and nombre_empleado_estructura, which the tree handlers set
' beforehand; accion_empleado_listado sets only the code. The Excel routines take the process id
' from the active tab page name or from their argument.
Imports DataGridViewAutoFilter
Imports System.Runtime.InteropServices
Imports System.DirectoryServices

Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

    '################################## CREACION DOBLE CLICK LISTADO SOBRE EMPLEADO TREEVIEW ####################################
    Public Sub asignar_evento_dinamico_treeview(sender As System.Object, e As System.EventArgs)
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim tc As New TabControl
        Dim tp As New TabPage

        ' The tree is searched on the active tab page of the main tab control, not on the whole
        ' form.
        tc = seleccionar_tcinicio(spc_gestion_principal)

        tp = seleccionar_tabpage_activo(tc)

        Dim treeview As New TreeView
        For Each control As TreeView In Me.ObtenerControles(Of TreeView)(tp)
            treeview = control
        Next

        Dim rootNode As TreeNode

        For Each rootNode In treeview.Nodes
        Next

        Dim nombre_ventana As String = "ventana_empleado_listado"

        ' nodo_rightbutton supplies the employee name through its Text and the id_estructura
        ' through its Name. The id_tabla of that structure node is taken as the employee code.
        nombre_empleado_estructura = nodo_rightbutton.Text
        cod_empleado_estructura = consulta.consulta_string("SELECT n.id_tabla FROM cptcn_nodos as n LEFT JOIN cptcn_nodo_estructura as e on e.id_nodo=n.id_nodo WHERE n.f_eliminar IS NULL AND e.id_estructura = " & nodo_rightbutton.Name, "id_tabla")

        lista_nodos_padre_empleado.Clear()
        ' Each item of the returned list is used as an id_estructura in the query below.
        lista_nodos_padre_empleado = nodos_padre(nodo_rightbutton)

        Dim ht As Hashtable
        ht = New Hashtable

        ' Each ancestor contributes the tables and ids of its nodes, and tables not listed in the
        ' Select Case are ignored. Hashtable.Add throws ArgumentException on a repeated key, so
        ' two ancestors of the same kind stop the handler.
        For Each padre_ As Object In lista_nodos_padre_empleado
            Dim datatable_nodos_tablas As DataTable = New DataTable
            datatable_nodos_tablas = consulta.consulta_datatable("SELECT n.* FROM cptcn_nodos as n LEFT JOIN cptcn_nodo_estructura as e on e.id_nodo=n.id_nodo WHERE e.id_estructura = " & padre_)

            For Each row_nodos_tablas As Object In datatable_nodos_tablas.Rows
                Select Case row_nodos_tablas("tabla")
                    Case "cptcn_proceso_seleccion"
                        ht.Add("proceso_seleccion", row_nodos_tablas("id_tabla"))
                    Case "cptcn_2_elementos_estructura_listado"
                        ht.Add("elemento_estructura_listado", row_nodos_tablas("id_tabla"))
                    Case "cptcn_subcapitulos"
                        ht.Add("subcapitulo", row_nodos_tablas("id_tabla"))
                    Case "cptcn_categorias"
                        ht.Add("categoria", row_nodos_tablas("id_tabla"))
                    Case "cptcn_turnos"
                        ht.Add("turno", row_nodos_tablas("id_tabla"))
                End Select
            Next
        Next


        'recuperar codigo del listado
        Dim id_listado As Integer

        ' The listing is matched on both employee code and structure id, and the string result is
        ' converted to Integer.
        id_listado = consulta.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND cod_empleado = " & cod_empleado_estructura & " AND id_estructura = " & nodo_rightbutton.Name, "id_listado")

        ' CallByName reaches the member named in nombre_ventana (ventana_empleado_listado) with
        ' id_listado and ht as arguments.
        CallByName(Me, nombre_ventana, CallType.Get, id_listado, ht)

    End Sub

    ''' <summary>
    ''' Creates (accion = 1) or updates (accion = 2) the cptcn_listados row for nuevonodo after
    ''' checking that its ancestors give a category and a turno. id_estructura selects the existing
    ''' row on update. empleado_vacio = 1 skips the employee lookup, which keeps cod_empleado out of
    ''' the row.
    ''' </summary>
    Public Sub accion_empleado_listado(nuevonodo As TreeNode, accion As Integer, id_estructura As Integer, ventana As Integer, empleado_vacio As Integer)
        'ventana = 0, no abres ventana del listado empleado
        'ventana = 1, si abres ventana del listado empleado

        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        ' -1 marks a value not found among the ancestors, and such values get no column in the row
        ' sent to the database.
        Dim id_proceso_seleccion As Integer = -1
        Dim id_elemento_estructura_listado As Integer = -1
        Dim id_categoria As Integer = -1
        Dim id_turno As Integer = -1
        Dim id_subcapitulo As Integer = -1

        If empleado_vacio = 1 Then
            cod_empleado_estructura = -1
        Else
            cod_empleado_estructura = consulta.consulta_string("SELECT n.id_tabla FROM cptcn_nodos as n LEFT JOIN cptcn_nodo_estructura as e on e.id_nodo=n.id_nodo WHERE n.f_eliminar IS NULL AND e.id_estructura = " & nuevonodo.Name, "id_tabla")
        End If

        lista_nodos_padre_empleado.Clear()
        lista_nodos_padre_empleado = nodos_padre(nuevonodo)

        Dim ht As Hashtable
        ht = New Hashtable

        For Each padre_ As Object In lista_nodos_padre_empleado
            Dim datatable_nodos_tablas As DataTable = New DataTable
            datatable_nodos_tablas = consulta.consulta_datatable("SELECT n.* FROM cptcn_nodos as n LEFT JOIN cptcn_nodo_estructura as e on e.id_nodo=n.id_nodo WHERE e.id_estructura = " & padre_)

            ' Besides filling ht, the ids are kept in locals for the row built below. Employee
            ' nodes only add cod_empleado to ht.
            For Each row_nodos_tablas As Object In datatable_nodos_tablas.Rows
                Select Case row_nodos_tablas("tabla")
                    Case "cptcn_proceso_seleccion"
                        ht.Add("proceso_seleccion", row_nodos_tablas("id_tabla"))
                        id_proceso_seleccion = row_nodos_tablas("id_tabla")
                    Case "cptcn_2_elementos_estructura_listado"
                        ht.Add("elemento_estructura_listado", row_nodos_tablas("id_tabla"))
                        id_elemento_estructura_listado = row_nodos_tablas("id_tabla")
                    Case "cptcn_subcapitulos"
                        ht.Add("subcapitulo", row_nodos_tablas("id_tabla"))
                        id_subcapitulo = row_nodos_tablas("id_tabla")
                    Case "cptcn_categorias"
                        ht.Add("categoria", row_nodos_tablas("id_tabla"))
                        id_categoria = row_nodos_tablas("id_tabla")
                    Case "cptcn_turnos"
                        ht.Add("turno", row_nodos_tablas("id_tabla"))
                        id_turno = row_nodos_tablas("id_tabla")
                    Case "empleados"
                        ht.Add("cod_empleado", row_nodos_tablas("id_tabla"))
                    Case "cptcn_empleado_vacio"
                        ht.Add("cod_empleado", vbNull)
                End Select
            Next
        Next

        ' The keys are copied to a list only to test which kinds were found.
        Dim array_list_key As ArrayList = New ArrayList

        For Each ht_key As DictionaryEntry In ht
            array_list_key.Add(ht_key.Key)
        Next

        ' Nodes whose Tag is at least "1000" need both categoria and turno among their ancestors,
        ' except under elements 6 and 7. Example: a node under element 6 with no turno passes,
        ' while under element 3 it fails, is painted red and nothing is saved.
        If nuevonodo.Tag >= "1000" And ((array_list_key.Contains("categoria") = False Or array_list_key.Contains("turno") = False)) And Not (id_elemento_estructura_listado = 6 Or id_elemento_estructura_listado = 7) Then
            MsgBox("No ha seleccionado categoria o turno para el empleado seleccionado. Es obligatorio un turno y una categoria para cada empleado. Seleccione ambos y posteriormente podrá cambiarlos si es necesario.")
            nuevonodo.ForeColor = Color.Red


        Else

            ' Example: element 7 gives reserva 0 and baja 1, element 6 gives reserva 1 and baja 0,
            ' and any other value gives 0 for both.
            Dim reserva As Integer = IIf(id_elemento_estructura_listado = 6, 1, 0)
            Dim baja As Integer = IIf(id_elemento_estructura_listado = 7, 1, 0)
            Dim where As String = ""

            ' Columns are added only for known values, so the row holds only the fields to write.
            ' reserva, baja and the creating user and time are added in every case.
            Dim values_listado As DataTable = New DataTable
            Dim row_listado As DataRow = values_listado.NewRow

            If cod_empleado_estructura <> -1 Then
                values_listado.Columns.Add("cod_empleado")
                row_listado("cod_empleado") = cod_empleado_estructura
            End If

            If id_proceso_seleccion <> -1 Then
                values_listado.Columns.Add("id_proceso_seleccion")
                row_listado("id_proceso_seleccion") = id_proceso_seleccion
            End If

            If nuevonodo.Name <> -1 Then
                values_listado.Columns.Add("id_estructura")
                row_listado("id_estructura") = nuevonodo.Name
            End If

            If id_categoria <> -1 Then
                values_listado.Columns.Add("id_categoria")
                row_listado("id_categoria") = id_categoria
            End If

            If id_turno <> -1 Then
                values_listado.Columns.Add("id_turno")
                row_listado("id_turno") = id_turno
            End If

            If id_subcapitulo <> -1 Then
                values_listado.Columns.Add("id_subcapitulo")
                row_listado("id_subcapitulo") = id_subcapitulo
            End If


            If id_elemento_estructura_listado <> -1 Then
                values_listado.Columns.Add("id_elemento_estructura_listado")
                row_listado("id_elemento_estructura_listado") = id_elemento_estructura_listado
            End If


            values_listado.Columns.Add("reserva")
            row_listado("reserva") = reserva

            values_listado.Columns.Add("baja")
            row_listado("baja") = baja

            values_listado.Columns.Add("e_crear")
            row_listado("e_crear") = _auth_id

            values_listado.Columns.Add("f_crear")
            row_listado("f_crear") = Now

            values_listado.Rows.Add(row_listado)


            Dim id_listado As Integer

            ' accion 1 inserts the row and keeps its new id. accion 2 on a node with Tag at least
            ' "1000" finds the row by id_estructura and passes it to update_insert_select_tabla.
            ' In any other case nothing is saved and id_listado stays 0.
            If accion = 1 Then
                id_listado = consulta.insert_tabla(values_listado, "cptcn_listados")
                ' Black replaces the red mark left by a failed check.
                nuevonodo.ForeColor = Color.Black

            ElseIf accion = 2 And nuevonodo.Tag >= "1000" Then
                id_listado = consulta.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL /*AND cod_empleado = " & cod_empleado_estructura & "*/ AND id_estructura = " & id_estructura, "id_listado")

                id_listado = consulta.update_insert_select_tabla(values_listado, "cptcn_listados", "id_listado", id_listado)

                nuevonodo.ForeColor = Color.Black

            End If

            ' The listing form opens only for a node whose Tag equals "1000" and only when the
            ' caller passed ventana = 1.
            If nuevonodo.Tag = "1000" And ventana = 1 Then
                ventana_empleado_listado(id_listado, ht)
            End If


        End If

    End Sub

    '################################## CREACION DE VENTANA LISTADO EMPLEADO ####################################
    Public Sub ventana_empleado_listado(id_listado As Integer, ht As Hashtable)

        Dim nombre_submodulo As String
        nombre_submodulo = "Ficha listado"

        Dim formulario As New Panel_Inicio
        ' Permissions are loaded again on each call. Without the "Ficha listado" entry the form is
        ' not opened.
        _permisos_cptcn = formulario.recuperar_permisos_cptcn(_auth_id)

        If _permisos_cptcn.Contains(nombre_submodulo) = False Then
            MsgBox("No tiene acceso a " & nombre_submodulo)
            Exit Sub

        End If

        ' The Listado form receives the session ids, the employee fields set by the tree handlers
        ' and the ancestor Hashtable. formllamador gives it a reference back to this form.
        Dim nuevoform As New Listado

        nuevoform._auth_id = _auth_id
        nuevoform.empleado = nombre_empleado_estructura
        nuevoform.cod_empleado = cod_empleado_estructura
        nuevoform._permisos = _permisos
        nuevoform.id_listado = id_listado
        nuevoform.id_asunto_ = id_asunto_
        nuevoform.id_cliente_ = id_cliente_
        nuevoform.hsh = ht
        nuevoform.formllamador = Me
        nuevoform.Show()

    End Sub

    ''' <summary>
    ''' Exports the listings of the selection process shown in the active tab to an Excel file in
    ''' the Listados folder under _ruta.
    ''' </summary>
    Public Sub crear_listado_excel(sender As System.Windows.Forms.Button, e As System.EventArgs)
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim tc As New TabControl
        Dim tp As New TabPage

        tc = seleccionar_tcinicio(spc_gestion_principal)

        tp = seleccionar_tabpage_activo(tc)

        Dim nombre_documento As String()
        ' The process id is the part of the tab page name before the first '#'. Example: a page
        ' named "12#datos" gives id_proceso_seleccion 12.
        nombre_documento = tp.Name.Split("#")

        Dim id_proceso_seleccion As Integer = nombre_documento(0)
        ' The asunto is read from the process row rather than from the form's id_asunto_, and it
        ' feeds the full listing query.
        Dim id_asunto As Integer = consulta.consulta_string("SELECT id_asunto FROM cptcn_proceso_seleccion where f_eliminar IS NULL AND id_proceso_seleccion = " & id_proceso_seleccion, "id_asunto")

        Dim datatable As DataTable = New DataTable
        ' The full listing and three summaries, queried with "d", "t" and "i", are each wrapped in
        ' their own DataSet for excel_listados2.
        datatable = consulta.consulta_datatable(consulta.consulta_listado_excel_completo(id_proceso_seleccion, id_asunto))

        Dim ds As New DataSet
        ds.Tables.Add(datatable)


        'Obtener datatable resumen con descripcion

        Dim dt_resumen As DataTable = New DataTable
        dt_resumen = consulta.consulta_datatable(consulta.consulta_listado_excel_completo_resumen(id_proceso_seleccion, "d"))

        Dim ds_resumen As New DataSet
        ds_resumen.Tables.Add(dt_resumen)

        Dim dt_resumen2 As DataTable = New DataTable
        dt_resumen2 = consulta.consulta_datatable(consulta.consulta_listado_excel_completo_resumen(id_proceso_seleccion, "t"))

        Dim ds_resumen2 As New DataSet
        ds_resumen2.Tables.Add(dt_resumen2)

        Dim dt_resumen3 As DataTable = New DataTable
        dt_resumen3 = consulta.consulta_datatable(consulta.consulta_listado_excel_completo_resumen(id_proceso_seleccion, "i"))

        Dim ds_resumen3 As New DataSet
        ds_resumen3.Tables.Add(dt_resumen3)

        Dim proceso_seleccion As String
        ' The process code is passed to excel_listados2 with the folder path.
        proceso_seleccion = consulta.consulta_string("SELECT cod_proceso_seleccion FROM cptcn_proceso_seleccion WHERE f_eliminar IS NULL AND id_proceso_seleccion = " & id_proceso_seleccion, "cod_proceso_seleccion")
        ' The Listados folder is created on the first export, and later exports reuse it.
        If Not System.IO.Directory.Exists(_ruta & "Listados") Then
            System.IO.Directory.CreateDirectory(_ruta & "Listados")
        End If

        Dim excel As New ArchivosExcel(id_asunto_, _auth_id, id_cliente_)

        excel.excel_listados2(_ruta & "Listados\", proceso_seleccion, ds, ds_resumen, ds_resumen2, ds_resumen3)

    End Sub

    ''' <summary>
    ''' Fills lista_hsh_listado_excel with one Hashtable per root structure node (id_padre IS NULL)
    ''' of the process, each built by configurar_estructura_listado. The list is cleared first, so
    ''' repeated calls don't pile up entries. A process with no root nodes leaves the list empty.
    ''' </summary>
    Public Sub listado_excel(id_proceso_seleccion As Integer)

        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        lista_hsh_listado_excel.Clear()


        Dim hs_responsable As Hashtable
        hs_responsable = New Hashtable

        Dim datatable_hsh_responsables As DataTable = New DataTable
        datatable_hsh_responsables = consulta.consulta_datatable("SELECT * FROM cptcn_nodo_estructura WHERE id_padre IS NULL AND f_eliminar IS NULL AND id_proceso_seleccion = " & id_proceso_seleccion)

        For Each row_responsable As Object In datatable_hsh_responsables.Rows
            hs_responsable = configurar_estructura_listado(row_responsable("id_estructura"), id_proceso_seleccion)
            lista_hsh_listado_excel.Add(hs_responsable)
        Next


    End Sub

End Class
