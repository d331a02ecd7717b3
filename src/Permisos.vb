' Lets an authorised user pick an active employee and edit that employee's permissions as
' checkable trees, with one tree per top-level permission. On load the form checks that the
' logged-in user holds the "Permisos" code, then builds a table layout with a label and an
' employee combo box in its first row. Choosing an employee loads that employee's granted codes
' into a shared list, rebuilds the trees from cptcn_permisos, and checks each node whose code is
' in the list. Clicking a node saves that one permission's access flag for the employee, then
' reloads the list.
Imports System.Data
Imports System.IO
Imports System.Runtime.CompilerServices

Public Class Permisos
    ''' <summary>
    ''' Id of the logged-in user; it decides access on load, goes into every ConsultasCaptador, and
    ''' is stored as e_crear on each permission row written.
    ''' </summary>
    Public _auth_id As String
    Public _permisos As ArrayList
    ''' <summary>
    ''' Permission codes of the logged-in user, filled on load and searched for "Permisos".
    ''' </summary>
    Public _permisos_cptcn As ArrayList
    Public id_asunto_ As Integer
    Public id_cliente_ As Integer
    Public _ruta_permisos As String = ""

    Dim cnx As New Conexion
    Dim lect As MySqlConnector.MySqlDataReader
    ''' <summary>
    ''' One layout shared by all methods: row 0 holds the label and employee combo box, row 1 holds
    ''' one TreeView per top-level permission.
    ''' </summary>
    Dim tlp As New TableLayoutPanel

    ''' <summary>
    ''' Codes granted to the employee chosen in the combo box; recuperar_permisos_cptcn clears and
    ''' refills this same list, and node check states are read from it.
    ''' </summary>
    Private permisos_empl_seleccionado As New ArrayList


    Private Sub Permisos_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim cod_permiso = "Permisos"

        'comprueba si el usuario tiene asignado el permiso
        Dim pnl_inicio As New Panel_Inicio
        _permisos_cptcn = pnl_inicio.recuperar_permisos_cptcn(_auth_id)
        ' Without the code the form stays empty, with no layout, combo box or directory created.
        If Not _permisos_cptcn.Contains(cod_permiso) Then
            MsgBox("No tiene acceso a " & cod_permiso)
            Exit Sub
        End If

        Dim cnsl As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dt As New DataTable
        ' Top-level permissions have no parent and are not deleted; each becomes a column and
        ' later a TreeView in row 1. Unlike child permissions, these are not filtered on visible.
        dt = cnsl.consulta_Datatable("SELECT id_permiso, cod_permiso FROM cptcn_permisos WHERE id_padre IS NULL AND f_eliminar IS NULL")

        tlp.Location = New Point(1, 1)
        tlp.Name = "tlp_permisos"

        tlp.ColumnCount = dt.Rows.Count
        tlp.RowCount = 2


        tlp.AutoSize = True
        tlp.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink

        ' Percent sizes are relative, so equal shares give equal widths: with 4 root permissions
        ' each column gets 0.25.
        For i As Integer = 0 To tlp.ColumnCount - 1
            tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp.ColumnCount))
        Next

        ' Row 0 is fixed at 25 pixels for the employee selector, and row 1 takes the remaining
        ' height for the trees.
        For j As Integer = 0 To tlp.RowCount - 1
            If j = 0 Then
                tlp.RowStyles.Add(New RowStyle(SizeType.Absolute, 25))
            Else
                tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 1))
            End If
        Next

        tlp.Dock = DockStyle.Fill

        pnl_permisos.Controls.Add(tlp)

        Dim lb_empleado As New Label
        lb_empleado.Name = "lb_empleado"
        lb_empleado.Text = "Nombre Empleado"
        lb_empleado.Dock = DockStyle.Fill
        lb_empleado.Margin = New Padding(1)
        lb_empleado.TextAlign = ContentAlignment.MiddleRight
        lb_empleado.Tag = Me.Tag

        tlp.Controls.Add(lb_empleado, 0, 0)

        Dim cb_empleados As New ComboBox
        cb_empleados.Name = "cb_empleados"
        cb_empleados.Dock = DockStyle.Fill
        cb_empleados.Margin = New Padding(1)

        cb_empleados.DropDownStyle = ComboBoxStyle.DropDown
        cb_empleados.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        cb_empleados.AutoCompleteSource = AutoCompleteSource.ListItems

        ' The handler reaches SelectedIndexChanged_empleado through
        ' asignar_evento_dinamico_combobox.
        AddHandler cb_empleados.SelectedIndexChanged, AddressOf asignar_evento_dinamico_combobox

        Dim dt_empleados As New DataTable
        ' Only employees active on today's date, formatted yyyy-MM-dd, are offered.
        dt_empleados = cnsl.GetEmpleadosAlta(Now().ToString("yyyy-MM-dd"))
        cargar_combobox(cb_empleados, dt_empleados)

        tlp.Controls.Add(cb_empleados, 1, 0)
        tlp.SetColumnSpan(cb_empleados, 1)
        cb_empleados.Tag = Me.Tag

        _ruta_permisos = crear_directorio("C:\Solvirel_SeleccionPersonal\Permisos")

    End Sub

    Private Function crear_directorio(ruta As String) As String
        ' CreateDirectory is skipped when the folder exists; the returned path ends in a backslash
        ' so file names can be appended directly.
        If Not Directory.Exists(ruta) Then Directory.CreateDirectory(ruta)
        ruta = ruta & "\"
        Return ruta
    End Function

    ''' <summary>
    ''' Builds the branch below trn recursively and depth-first. A node's Name holds its id_permiso,
    ''' which is the id_padre searched for its children. Only visible, non-deleted children are
    ''' taken, in their orden. Check states come from the field permisos_empl_seleccionado, and a
    ''' node with no children ends the recursion.
    ''' </summary>
    Sub CrearNodoPermisos(trn As TreeNode, arrl_permisos As ArrayList)
        Dim cnsl As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dt As New DataTable
        dt = cnsl.consulta_Datatable("SELECT id_permiso, cod_permiso FROM cptcn_permisos WHERE f_eliminar IS NULL AND visible = 1 AND id_padre = " & trn.Name & " ORDER BY orden")

        If dt.Rows.Count = 0 Then Exit Sub

        For Each dr In dt.Rows
            Dim trn_hijo As New TreeNode
            trn_hijo.Name = dr("id_permiso")
            trn_hijo.Text = dr("cod_permiso")

            If permisos_empl_seleccionado.Contains(trn_hijo.Text) Then
                trn_hijo.Checked = True
            Else
                trn_hijo.Checked = False

            End If

            trn.Nodes.Add(trn_hijo)

            CrearNodoPermisos(trn_hijo, permisos_empl_seleccionado)
        Next
    End Sub

    Public Sub cargar_combobox(cb As ComboBox, dt As DataTable)
        ' Bindings are cleared first so a previous DataSource and its member names don't carry
        ' over; the new table must have nombre and codigo columns.
        cb.DataSource = Nothing
        cb.ValueMember = Nothing
        cb.DisplayMember = Nothing
        cb.SelectedValue = Nothing
        cb.Text = Nothing

        cb.DataSource = dt
        cb.DisplayMember = "nombre"
        cb.ValueMember = "codigo"
    End Sub

    Public Sub asignar_evento_dinamico_combobox(sender As Object, e As EventArgs)
        Dim etiqueta As String = DirectCast(sender, ComboBox).Tag
        ' Calls SelectedIndexChanged_empleado by name through late binding, passing the combo box
        ' and event arguments on.
        CallByName(Me, "SelectedIndexChanged_empleado", CallType.Get, sender, e)
    End Sub

    Public Sub asignar_evento_dinamico_nodo(sender As Object, e As EventArgs)
        Dim etiqueta As String = DirectCast(sender, TreeView).Tag
        ' Same late-bound dispatch for tree views, here to cheked_nodo.
        CallByName(Me, "cheked_nodo", CallType.Get, sender, e)
    End Sub

    Sub SelectedIndexChanged_empleado(sender As ComboBox, e As EventArgs)
        Dim cb As New ComboBox
        cb = sender

        Dim cnsl As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' SelectedValue holds the employee's codigo, the ValueMember set in cargar_combobox.
        permisos_empl_seleccionado = recuperar_permisos_cptcn(cb.SelectedValue)

        Dim dt2 As New DataTable
        dt2 = cnsl.consulta_Datatable("SELECT id_permiso, cod_permiso FROM cptcn_permisos WHERE id_padre IS NULL AND f_eliminar IS NULL")


        ' ObtenerControles returns a separate list, so removing and disposing trees while looping
        ' over it does not disturb tlp.Controls. The old trees must be removed before the new ones
        ' are placed in row 1.
        For Each ctrl As TreeView In ObtenerControles(Of TreeView)(tlp)
            tlp.Controls.Remove(ctrl)
            ctrl.Dispose()
        Next

        Dim x As Integer = 0

        For Each dr In dt2.Rows
            Dim tw_permisos As New TreeView
            tw_permisos.Name = dr("id_permiso")
            tw_permisos.Dock = DockStyle.Fill

            ' Clicks go straight to cheked_nodo, which saves the clicked node's state.
            AddHandler tw_permisos.NodeMouseClick, AddressOf cheked_nodo
            tw_permisos.CheckBoxes = True

            ' x counts the roots, so the first tree goes in column 0, the next in column 1, and so
            ' on.
            tlp.Controls.Add(tw_permisos, x, 1)

            Dim trn_permisos As New TreeNode
            trn_permisos.Name = dr("id_permiso")
            trn_permisos.Text = dr("cod_permiso")

            If permisos_empl_seleccionado.Contains(trn_permisos.Text) Then
                trn_permisos.Checked = True
            Else
                trn_permisos.Checked = False

            End If


            tw_permisos.Nodes.Add(trn_permisos)


            CrearNodoPermisos(trn_permisos, permisos_empl_seleccionado)

            tw_permisos.ExpandAll()

            x += 1
        Next

    End Sub

    ''' <summary>
    ''' Walks the control tree depth-first and returns every control of type T, each parent before
    ''' the matches nested inside it; a container with no children gives an empty list.
    ''' </summary>
    Public Function ObtenerControles(Of T As {Control})(ByVal contenedor As Control) As List(Of T)

        Dim lista As New List(Of T)

        For Each ctrl As Control In contenedor.Controls
            If TypeOf ctrl Is T Then
                lista.Add(ctrl)
            End If
            lista.AddRange(ObtenerControles(Of T)(ctrl))
        Next

        Return lista

    End Function

    Private Function recuperar_permisos_cptcn(cod_empleado As Integer) As ArrayList

        ' Only grants with acceso = '1' that aren't deleted count. The result holds cod_permiso
        ' values, which are matched against node Text.
        Dim sql As String = "SELECT n.cod_permiso FROM cptcn_permisos_empleado AS p LEFT JOIN cptcn_permisos as n on n.id_permiso=p.id_permiso
WHERE p.f_eliminar IS NULL AND p.acceso = '1' AND p.cod_empleado = " & cod_empleado

        ' The shared list is cleared and refilled in place, so the returned object is the field's
        ' own list.
        permisos_empl_seleccionado.Clear()

        lect = cnx.consulta(sql)


        While lect.Read
            permisos_empl_seleccionado.Add(lect("cod_permiso"))
        End While

        lect.Close()

        Return permisos_empl_seleccionado

    End Function


    Public Sub cheked_nodo(sender As TreeView, e As TreeNodeMouseClickEventArgs)

        Dim cnsl As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim tw = New TreeView
        tw = sender

        Dim nodo_cliqueado = New TreeNode
        nodo_cliqueado = e.Node

        Dim id_empleado As Integer

        ' The employee id comes from the combo box SelectedValue; the loop keeps the value of the
        ' last ComboBox found in tlp.
        For Each ctrl As ComboBox In ObtenerControles(Of ComboBox)(tlp)
            Dim cb As ComboBox = DirectCast(ctrl, ComboBox)
            id_empleado = cb.SelectedValue
        Next


        ' The node's Name holds its id_permiso, set when the trees were built.
        Dim id_permiso As Integer = nodo_cliqueado.Name

        Dim acceso As Integer = 0
        Dim bloq As Integer = 0

        ' acceso mirrors the node's check state when it is clicked: checked gives 1, unchecked
        ' gives 0.
        If nodo_cliqueado.Checked = True Then
            acceso = 1
        End If

        If acceso = 0 Then
            bloq = 1
        Else
            bloq = 0
        End If

        ' One-row table whose columns name the target fields; e_crear is the logged-in user and
        ' f_crear is the current time.
        Dim dt_ As New DataTable
        dt_.Columns.Add("id_permiso")
        dt_.Columns.Add("cod_empleado")
        dt_.Columns.Add("acceso")
        dt_.Columns.Add("e_crear")
        dt_.Columns.Add("f_crear")
        dt_.Rows.Add(id_permiso, id_empleado, acceso, _auth_id, Now())

        ' Looks for the live row of this employee and permission, whatever its access value. If one
        ' exists it is updated in place; otherwise a new row is inserted. This keeps one live row
        ' per employee and permission, also when the click lands on the text and not on the box.
        Dim id As String = cnsl.consulta_string("SELECT id_permiso_empleado FROM cptcn_permisos_empleado WHERE id_permiso = " & id_permiso & " 
AND cod_empleado = " & id_empleado & " AND f_eliminar IS NULL", "id_permiso_empleado")

        If id <> "" Then
            ' The id_permiso_empleado found above selects the row to update.
            cnsl.update_insert_select_tabla(dt_, "cptcn_permisos_empleado", "id_permiso_empleado", id)
        Else
            cnsl.insert_tabla(dt_, "cptcn_permisos_empleado")
        End If

        ' The list is reloaded so trees built afterwards reflect what was just saved.
        permisos_empl_seleccionado = recuperar_permisos_cptcn(id_empleado)
    End Sub

End Class
