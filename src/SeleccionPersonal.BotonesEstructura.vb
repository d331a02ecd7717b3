Imports System.ComponentModel
Imports System.Data.SqlTypes
Imports System.Drawing.Drawing2D
Imports System.Net.Sockets
Imports DataGridViewAutoFilter
Imports MySqlConnector
Imports Renci.SshNet
Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

#Region "ESTRUCTURA"
    ''' <summary>
    ''' Handles clicks on the structure toolbox buttons once the user holds the "Generar estructura"
    ''' permission. A right click renames a subchapter or inserts several empty employees; a left
    ''' click highlights the button and adds its node, first asking for the oficialia when a
    ''' category has more than one.
    ''' </summary>
    Private Sub seleccionar_boton_estructura(sender As Button, e As MouseEventArgs)
        Dim conector = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim nombre_funcionalidad As String = "Generar estructura"
        Dim inicio As New Panel_Inicio
        ' Permissions are reloaded on every click, so a change made elsewhere takes effect without
        ' reopening the form.
        _permisos_cptcn = inicio.recuperar_permisos_cptcn(CInt(_auth_id))
        If Not _permisos_cptcn.Contains(nombre_funcionalidad) Then
            MsgBox("No tiene acceso a " + nombre_funcionalidad)
            Exit Sub
        End If
        Dim boton As New Button
        boton = sender
        ' Only the right and left buttons do anything; other mouse buttons pass both branches and
        ' return without effect.
        If e.Button = MouseButtons.Right Then ''Cambiar titulo rapido Suvcapitulos
            Dim TC_inicio As New TabControl
            TC_inicio = seleccionar_tcinicio(spc_gestion_principal)
            Dim ptitemp As New TabPage
            ptitemp = seleccionar_tabpage_activo(TC_inicio)
            ' The text before the first '#' in the active tab's Name is converted to the process
            ' id; a Name without a numeric prefix makes this conversion throw.
            Dim id_proceso_seleccion As Integer = ptitemp.Name.Split("#")(0)
            Dim spc_interno As New SplitContainer
            spc_interno = seleccinar_splitcontainer_activo()
            ' Every button in the active panel is checked, and the clicked one is recognised by
            ' matching both Text and Name, not by reference.
            For Each b In ObtenerControles(Of Button)(spc_interno.Panel1)
                Dim boton_temp As Button = CType(b, Button)
                If boton_temp.Parent.Parent.Text = "SUBCAPITULOS" Then
                    If boton_temp.Text = boton.Text And boton_temp.Name = boton.Name Then
                        Dim nuevo_titulo As String = "" ''Nuevo nombreubcapitulo
                        ' The current title is offered as the default; an empty answer, which is
                        ' also what cancelling the input box returns, is rejected below before
                        ' anything is written.
                        nuevo_titulo = InputBox("Introduce un nombre válido para modificar", "SUBCAPITULO", boton_temp.Text)
                        Dim dt As New DataTable
                        'Actualizar el nombre en las listas relacionadas y en el treeview seleccionado
                        dt = conector.consulta_datatable("WITH sbc as (SELECT id_subcapitulo, cod_subcapitulo FROM cptcn_subcapitulos WHERE f_eliminar IS NULL AND id_proceso_seleccion = " & id_proceso_seleccion & ") SELECT e.id_estructura FROM cptcn_nodo_estructura as e INNER JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo INNER JOIN sbc on sbc.id_subcapitulo=n.id_tabla WHERE e.f_eliminar IS NULL AND e.id_proceso_seleccion = " & id_proceso_seleccion & " AND sbc.cod_subcapitulo = '" + boton_temp.Text.Replace("\", "\\").Replace("'", "''") + "'")
                        If nuevo_titulo = "" Then
                            MsgBox("El nombre introducido no es valido, proceso cancelado", 0, "SUBCAPITULO")
                            Exit Sub
                        End If
                        ' Backslashes and single quotes are doubled because the title is placed
                        ' inside quoted SQL text.
                        Dim titulo_sql As String = nuevo_titulo.Replace("\", "\\").Replace("'", "''")
                        ' The button's Name is used as the id_subcapitulo of the row being
                        ' renamed.
                        Dim id_actualizado As Integer = conector.ejecutar_update("UPDATE cptcn_subcapitulos SET cod_subcapitulo = '" + titulo_sql + "' WHERE f_eliminar IS NULL AND id_subcapitulo = " + boton_temp.Name)
                        Dim tv_estructura As New TreeView
                        ' If the panel holds several TreeViews, the last one found is searched.
                        For Each ctc In ObtenerControles(Of TreeView)(spc_interno)
                            tv_estructura = ctc
                        Next
                        Dim root As New TreeNode
                        For Each nodo As TreeNode In tv_estructura.Nodes
                            ' The root is the top-level node whose Tag is 0; if none matches, the
                            ' search runs over an empty new node.
                            If nodo.Tag = 0 Then
                                root = nodo
                            End If
                        Next
                        Dim DoublyLinkedList As List(Of TreeNode) = FlattenBreadth(root)
                        For Each nodo In DoublyLinkedList
                            ' Nodes are matched by their visible text against the old title, which
                            ' is why the button text is only changed afterwards; every node with
                            ' that text has its stored name updated.
                            If nodo.Text = boton_temp.Text Then
                                Dim id_estructura As Integer = CInt(nodo.Name)
                                ' Each matching node's Name holds its id_estructura, which is
                                ' mapped to the id_nodo whose nombre is rewritten.
                                Dim id_nodo As Integer = CInt(conector.consulta_string("SELECT id_nodo FROM cptcn_nodo_estructura WHERE id_estructura = " & id_estructura, "id_nodo"))
                                conector.ejecutar_update("UPDATE cptcn_nodos SET nombre = '" + titulo_sql + "' WHERE id_nodo = " & id_nodo)
                            End If
                        Next
                        boton_temp.Text = nuevo_titulo
                    End If
                ElseIf boton_temp.Parent.Parent.Text = "EMPLEADO_VACIO" And boton_temp.Text = boton.Text And boton_temp.Name = boton.Name Then
                    ' The toolbox panel's Tag holds the table and id column separated by '@'. For
                    ' example, a Tag "a@b" calls añadir_nodo with tabla "a" and campo_id "b", once
                    ' per requested employee.
                    Dim cant As String = InputBox("¿Cuantos empleados quiere insertar?", "INSERTAR EMPLEADOS VACIOS", "")
                    If IsNumeric(cant) Then 'Es un numero
                        Dim t As Integer = Integer.Parse(cant)
                        ' A count of zero or less runs no iterations, and each insertion goes
                        ' under the tree's currently selected node.
                        For i = 1 To t
                            añadir_nodo(boton, boton.Parent.Parent.Tag.split("@")(0), boton.Parent.Parent.Tag.split("@")(1)) 'Recorro el que toca
                        Next
                    End If
                    ' Stops after the first matching button, so one right click inserts only one
                    ' batch.
                    Exit Sub
                End If
            Next
        ElseIf e.Button = MouseButtons.Left Then
            Dim spc_interno As New SplitContainer
            spc_interno = seleccinar_splitcontainer_activo()
            For Each b In ObtenerControles(Of Button)(spc_interno.Panel1)
                Dim boton_temp As Button = CType(b, Button)
                ' The clicked button turns PaleGreen and every other toolbox button returns to the
                ' default colour, so only one stays highlighted.
                If boton_temp.Text = boton.Text And boton_temp.Name = boton.Name Then
                    boton_temp.BackColor = Color.PaleGreen
                    If boton_temp.Parent.Parent.Text = "CATEGORIA" Then
                        ''Buscar los diferentes niveles que tiene esta categoria, es decir, buscar las categorias
                        Dim dt As New DataTable
                        ' A category code can map to several rows, one for each oficialia and
                        ' description; when there are several, the user has to pick one.
                        dt = conector.consulta_datatable("SELECT id_categoria, oficialia, descripcion FROM cptcn_categorias WHERE cod_categoria = '" + boton.Text.Replace("\", "\\").Replace("'", "''") + "'")
                        ' With one or no matching row, no picker is shown and the node is added
                        ' directly below.
                        If dt.Rows.Count > 1 Then
                            ''PREGUNTAR POR LAS CATEGORIAS
                            For Each c In ObtenerControles(Of Panel)(boton_temp.Parent.Parent)
                                Dim pnl_oficialia As New Panel
                                pnl_oficialia = CType(c, Panel)
                                If pnl_oficialia.Name = "pnl_oficialia" Then
                                    boton_temp.Parent.Parent.Controls.Remove(pnl_oficialia)
                                    Exit For
                                End If
                            Next
                            Dim pnl_nuevo As New Panel
                            pnl_nuevo.Name = "pnl_oficialia"
                            pnl_nuevo.Width = 200
                            ' The picker allots 30 pixels per option, so three categories give a
                            ' 90-pixel panel.
                            pnl_nuevo.Height = 30 * dt.Rows.Count
                            pnl_nuevo.Location = New Point(boton_temp.Parent.Location.X, boton_temp.Parent.Location.Y)

                            Dim tlp_nuevo As New TableLayoutPanel
                            tlp_nuevo.Location = New Point(1, 1)
                            tlp_nuevo.Name = "tlp_oficialia"
                            tlp_nuevo.ColumnCount = 1
                            tlp_nuevo.RowCount = dt.Rows.Count
                            tlp_nuevo.AutoSizeMode = AutoSizeMode.GrowAndShrink
                            tlp_nuevo.AutoSize = AutoSize

                            For i As Integer = 0 To tlp_nuevo.RowCount - 1
                                ' Each row gets an equal percentage share of the height, 1/n of
                                ' the total, so n options split the panel evenly.
                                Dim rs As New RowStyle(SizeType.Percent, CSng(1 / tlp_nuevo.RowCount))
                                tlp_nuevo.RowStyles.Add(rs)
                            Next
                            Dim rindex As Integer = 0
                            For Each row In dt.Rows
                                Dim boton_ofi As New Button
                                boton_ofi = crear_cuadro_herramienta(5, row("id_categoria"), row("descripcion"), boton_temp.Parent.Parent.Tag, 1)
                                boton_ofi.BackColor = Color.PaleGoldenrod
                                ' Choosing an option goes to seleccionar_oficialia, which adds the
                                ' node and closes this picker.
                                AddHandler boton_ofi.Click, AddressOf seleccionar_oficialia
                                tlp_nuevo.Controls.Add(boton_ofi, 0, rindex)
                                rindex += 1
                            Next
                            tlp_nuevo.Dock = DockStyle.Fill

                            pnl_nuevo.Controls.Add(tlp_nuevo)
                            pnl_nuevo.Visible = True
                            boton_temp.Parent.Parent.Controls.Add(pnl_nuevo)
                            ' The panel takes focus so that its KeyDown handler receives Escape,
                            ' which dismisses it.
                            AddHandler pnl_nuevo.KeyDown, AddressOf borrar_oficialia
                            pnl_nuevo.BringToFront()
                            pnl_nuevo.Focus()
                            ' Returns without adding a node; the insertion happens only once an
                            ' oficialia is picked.
                            Exit Sub
                        End If
                    End If
                    añadir_nodo(boton, boton.Parent.Parent.Tag.split("@")(0), boton.Parent.Parent.Tag.split("@")(1))
                Else
                    boton_temp.BackColor = SystemColors.Control
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Takes the picked button's Tag as "id@descripcion", for example "7@x" giving id_categoria
    ''' "7", and passes the two parts to añadir_nodo as its tabla and campo_id.
    ''' </summary>
    Public Sub seleccionar_oficialia(sender As Button, e As EventArgs)
        Dim boton As New Button
        boton = sender
        Dim id_categoria As String = boton.Tag.split("@")(0)
        Dim descripcion As String = boton.Tag.split("@")(1)
        ' Setting the Tag to 3 gives the new node tag 3 in añadir_nodo, both for the blocking
        ' check and for the tree node itself.
        boton.Tag = 3
        añadir_nodo(boton, id_categoria, descripcion)
        ' The button sits in the layout panel, which sits in the picker, so Parent.Parent.Parent
        ' is the container the picker was added to.
        For Each c In ObtenerControles(Of Panel)(boton.Parent.Parent.Parent)
            Dim pnl_oficialia As New Panel
            pnl_oficialia = CType(c, Panel)
            If pnl_oficialia.Name = "pnl_oficialia" Then
                boton.Parent.Parent.Parent.Controls.Remove(pnl_oficialia)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Any key press resets every button beside the picker to the default colour, while only Escape
    ''' removes the picker itself.
    ''' </summary>
    Public Sub borrar_oficialia(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        Dim pnl_temp As New Panel
        pnl_temp = CType(sender, Panel)
        For Each cont In ObtenerControles(Of Button)(pnl_temp.Parent)
            Dim boton_temp As New Button
            boton_temp = CType(cont, Button)
            boton_temp.BackColor = SystemColors.Control
        Next
        If e.KeyCode = Keys.Escape Then
            pnl_temp.Parent.Controls.Remove(pnl_temp)
        End If
    End Sub
    ''' <summary>
    ''' Finds the SplitContainer on the tab page selected in the TCInicio control under spc_unico;
    ''' if none is found, an empty new SplitContainer is returned, and the callers search it without
    ''' finding anything.
    ''' </summary>
    Public Function seleccinar_splitcontainer_activo() As SplitContainer
        Dim TC_inicio As New TabControl
        TC_inicio = seleccionar_tcinicio(spc_unico)
        Dim spc_interno As New SplitContainer
        For Each pi As TabPage In TC_inicio.TabPages
            Dim pagi As TabPage = CType(pi, TabPage)
            ' A page is chosen by comparing its TabIndex with SelectedIndex, so each page's
            ' TabIndex must equal its position; the last SplitContainer directly on that page
            ' wins.
            If pagi.TabIndex = TC_inicio.SelectedIndex Then ''Recorro el tab control en la pestaña seleccionada
                For Each c_intro As Control In pagi.Controls
                    If TypeOf c_intro Is SplitContainer Then
                        spc_interno = CType(c_intro, SplitContainer)
                    End If
                Next
            End If
        Next
        Return spc_interno
    End Function
    ''' <summary>
    ''' The last TabControl named "TCInicio" inside Panel2 is returned; when there is none, an
    ''' unattached empty TabControl is returned instead of Nothing.
    ''' </summary>
    Public Function seleccionar_tcinicio(spc As SplitContainer) As TabControl
        Dim TC_inicio As New TabControl
        For Each c In ObtenerControles(Of TabControl)(spc.Panel2)
            If c.Name = "TCInicio" Then
                TC_inicio = CType(c, TabControl)
            End If
        Next
        Return TC_inicio
    End Function
    ''' <summary>
    ''' Applies the same TabIndex-equals-SelectedIndex rule, returning a new empty TabPage when no
    ''' page matches, whose empty Name then yields no process id.
    ''' </summary>
    Public Function seleccionar_tabpage_activo(tbc As TabControl) As TabPage
        Dim TC_inicio As TabControl = tbc
        Dim tp_temp As New TabPage
        For Each pi As TabPage In TC_inicio.TabPages
            Dim pagi As TabPage = pi
            If pagi.TabIndex = TC_inicio.SelectedIndex Then
                tp_temp = pagi
            End If
        Next
        Return tp_temp
    End Function
#End Region

#Region "DIVERSOS"
    ''' <summary>
    ''' Clone copies only the columns, and ImportRow copies each row that the DataTable.Select
    ''' filter expression picks. A filter matching nothing returns an empty table that keeps the
    ''' source's schema.
    ''' </summary>
    Function seleccionarDentroTabla(ByVal selectFilter As String, ByVal sourceDataTable As DataTable) As DataTable
        Dim newDataTable As DataTable = sourceDataTable.Clone
        For Each objCajaDeLista As DataRow In sourceDataTable.Select(selectFilter)
            newDataTable.ImportRow(objCajaDeLista)
        Next
        Return newDataTable
    End Function
    ''' <summary>
    ''' Styles a grid after binding; the grid must have est_fabricacion, est_activo and est_ensayo
    ''' columns, otherwise the lookup throws and the error is only shown in a message box.
    ''' </summary>
    Sub dgv_DataBindingComplete(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            Dim row As DataGridViewRow
            For Each row In sender.Rows ''Bucle que recorre cada fila y le añade el color de fondo como tema
                ' Alternates row colours by the last digit of the row index: row 12 ends in "2"
                ' and turns LightGray, while row 13 ends in "3" and turns WhiteSmoke.
                If "0,2,4,6,8".Contains(row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
                Dim est_fab As String = row.Cells("est_fabricacion").Value
                Dim est_activo As String = row.Cells("est_activo").Value
                Dim est_ensayo As String = row.Cells("est_ensayo").Value
                If est_fab = "prefabricacion" Then
                    row.Cells("est_fabricacion").Style.BackColor = Color.Gray
                ElseIf est_fab = "montad@" Then
                    row.Cells("est_fabricacion").Style.BackColor = Color.Orange
                ElseIf est_fab = "soldad@" Then
                    row.Cells("est_fabricacion").Style.BackColor = Color.Olive
                ElseIf est_fab = "cortad@" Then
                    row.Cells("est_fabricacion").Style.BackColor = Color.Red
                ElseIf est_fab = "trat_term" Then
                    row.Cells("est_fabricacion").Style.BackColor = Color.Salmon
                ElseIf Not String.IsNullOrEmpty(est_fab) AndAlso "pendiente pintura, enviado a pintura, en pintura, recogido de pintura, pintar en campo, pintad@".Contains(est_fab) Then
                    row.Cells("est_fabricacion").Style.BackColor = Color.Aqua
                ElseIf est_fab = "liberad@" Then
                    row.Cells("est_fabricacion").Style.BackColor = Color.PaleGreen
                ElseIf est_fab = "sin planificar" Then
                    '' No darle estilo
                End If
                If est_ensayo = "marcad@" Then
                    row.Cells("est_ensayo").Style.BackColor = Color.Gray
                ElseIf est_ensayo = "remes@" Then
                    row.Cells("est_ensayo").Style.BackColor = Color.Orange
                ElseIf est_ensayo = "ensayad@" Then
                    row.Cells("est_ensayo").Style.BackColor = Color.Olive
                ElseIf est_ensayo = "cortad@" Then
                    row.Cells("est_ensayo").Style.BackColor = Color.Red
                ElseIf est_ensayo = "rechazad@" Then
                    row.Cells("est_ensayo").Style.BackColor = Color.Salmon
                ElseIf est_ensayo = "liberad@" Then
                    row.Cells("est_ensayo").Style.BackColor = Color.Aqua
                End If
                If est_activo = "activo" Then
                    row.Cells("est_activo").Style.ForeColor = Color.DarkGreen
                    row.Cells("est_activo").Style.Font = New Font("Sylfaen", 12, FontStyle.Bold)
                ElseIf est_activo = "anulado" Then
                    ' An "anulado" row has its whole background set to Red, overriding the
                    ' alternating colour set above.
                    row.DefaultCellStyle.BackColor = Color.Red
                End If
            Next row
        Catch ex As Exception
            MsgBox("Error numero: " & Err.Number, MsgBoxStyle.OkOnly, Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the same alternating rows and then colours only the est_ddcc cell by its state;
    ''' values not listed keep the row colour.
    ''' </summary>
    Sub dgv_DataBindingComplete2(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Dim row As DataGridViewRow
            For Each row In sender.Rows
                If "0,2,4,6,8".Contains(row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
                Dim est_ddcc As String = row.Cells("est_ddcc").Value

                If est_ddcc = "pendiente" Then
                    row.Cells("est_ddcc").Style.BackColor = Color.Gray
                ElseIf est_ddcc = "autorizado_colocar" Then
                    row.Cells("est_ddcc").Style.BackColor = Color.Olive
                ElseIf est_ddcc = "colocado" Then
                    row.Cells("est_ddcc").Style.BackColor = Color.Salmon
                ElseIf est_ddcc = "autorizado_retirar" Then
                    row.Cells("est_ddcc").Style.BackColor = Color.Orange
                ElseIf est_ddcc = "retirado" Then
                    row.Cells("est_ddcc").Style.BackColor = Color.Aqua
                ElseIf est_ddcc = "liberado" Then
                    row.Cells("est_ddcc").Style.BackColor = Color.PaleGreen
                End If
            Next row
        Catch ex As Exception
            MsgBox("Error numero: " & Err.Number, MsgBoxStyle.OkOnly, Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Applies only the raised borders, centred text and alternating row colours, without reading
    ''' any column, so it suits any grid.
    ''' </summary>
    Sub dgv_DataBindingComplete_solo_alternar_color_filas(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            Dim row As DataGridViewRow
            For Each row In sender.Rows
                If "0,2,4,6,8".Contains(row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
            Next row
        Catch ex As Exception
            MsgBox("Error numero: " & Err.Number, MsgBoxStyle.OkOnly, Err.Description)
        End Try
    End Sub

#End Region

End Class
