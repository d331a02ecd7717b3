' Formats Windows Forms grids and builds small layout containers for the screens that call it. The
' DataBindingComplete handlers restyle a grid after each bind: raised borders, centred cells,
' alternating row colours, then grid-specific state colours, date formats, hidden columns and
' read-only columns. Other helpers build TableLayoutPanel and GroupBox containers, map a numeric
' tag to a field name, gather the checked employee nodes from the active tab's tree, and copy a
' clicked row's "Numero" into a text box in a sibling group box. The constructor stores _auth_id
' and _permisos, and the methods pass them to the ConsultasCaptador and SeleccionPersonal objects
' they create.
Imports System.ComponentModel
Imports System.DirectoryServices
Imports System.Net.Mail
Imports System.Net.Mime
Imports DataGridViewAutoFilter
Imports MySqlConnector

Public Class Formatos_dtg
    ''' <summary>
    ''' Passed to every ConsultasCaptador and SeleccionPersonal that this class creates.
    ''' </summary>
    Public _auth_id As String
    ''' <summary>
    ''' Used only by empleados_a_mover, which passes it to SeleccionPersonal.
    ''' </summary>
    Public _permisos As ArrayList
    Public Sub New(ByVal permisos As ArrayList, _auth_id As String)
        _permisos = permisos
        Me._auth_id = _auth_id
    End Sub

    ''' <summary>
    ''' Takes the DataBindingComplete arguments with the sender typed as DataGridView and ignores e.
    ''' Any exception ends the handler silently, so rows after the failing point keep their old
    ''' colour.
    ''' </summary>
    Public Sub dgv_DataBindingComplete_solo_alternar_color_filas(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            'Estilo del datagrid_esqueleto del sistema
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            'Colorear filas pares e impares
            For Each row As DataGridViewRow In sender.Rows
                ' Parity comes from the last digit of the index text. Row 12 gives "2" and turns
                ' LightGray; row 7 gives "7" and turns WhiteSmoke. This matches Index Mod 2 = 0.
                If "0,2,4,6,8".Contains(row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The new DataGridView is discarded at once, because temp becomes the sender grid itself.
    ''' Hidden columns keep their data, so code can still read those cells from a row.
    ''' </summary>
    Public Sub dgv_DataBindingComplete_ocultar_id(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Dim temp As New DataGridView
        temp = sender
        Try
            'Ocultar campos id
            For Each col As DataGridViewColumn In temp.Columns
                If col.Name = "cod_list_uid" Or col.Name = "hash_file" Then
                    col.Visible = False
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Each row and each column gets an equal Percent share. With fil = 4, each RowStyle is 0.25,
    ''' and the panel divides its height in proportion to these weights, so each row gets a quarter.
    ''' If col or fil is 0, its loop never runs and no style is added.
    ''' </summary>
    Public Function crear_tlp(ByVal nombre As String, ByVal col As Integer, ByVal fil As Integer, tag As String) As TableLayoutPanel

        Dim temp As New TableLayoutPanel
        temp.AutoScroll = True
        temp.Name = nombre
        temp.Tag = tag
        temp.ColumnCount = col
        temp.RowCount = fil
        temp.Dock = DockStyle.Fill

        Dim i As Integer
        For i = 0 To temp.RowCount - 1
            temp.RowStyles.Add(New RowStyle(SizeType.Percent, (1.0 / fil)))
        Next

        For j As Integer = 0 To temp.ColumnCount - 1
            temp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, (1.0 / col)))
        Next

        Return temp
    End Function
    Public Function crear_gb(ByVal nombre As String, ByVal texto As String, tag As String) As GroupBox
        Dim temp As New GroupBox
        temp.Name = nombre
        temp.Text = texto
        temp.Tag = tag
        temp.Dock = DockStyle.Fill
        ' Bold is derived from the box's current font. Controls added later inherit it unless they
        ' set their own font.
        temp.Font = New Font(temp.Font, FontStyle.Bold)
        Return temp
    End Function
    ''' <summary>
    ''' tag is a String compared with Integer cases, so VB converts it to a number first. "1" to "4"
    ''' each select one field name. Any other numeric value returns an empty Hashtable, which
    ''' callers must check before reading "campo".
    ''' </summary>
    Public Function datos_listado(tag As String, id As String) As Hashtable
        Dim hash As New Hashtable
        Select Case tag
            Case 1
                hash.Add("campo", "id_elemento_estructura_listado")
                hash.Add("tag", tag)
                hash.Add("id_tabla", id)
            Case 2
                hash.Add("campo", "id_subcapitulo")
                hash.Add("tag", tag)
                hash.Add("id_tabla", id)
            Case 3
                hash.Add("campo", "id_categoria")
                hash.Add("tag", tag)
                hash.Add("id_tabla", id)
            Case 4
                hash.Add("campo", "id_turno")
                hash.Add("tag", tag)
                hash.Add("id_tabla", id)
        End Select
        Return hash
    End Function
    ''' <summary>
    ''' Walks form, then split container, then active tab page, then tree, and returns the Name of
    ''' every checked employee node under the root node.
    ''' </summary>
    Public Function empleados_a_mover(formllamador As Form) As List(Of String)

        Dim usuario As Integer
        Dim proceso As Integer
        Dim co As New ConsultasCaptador(usuario, _auth_id, proceso)
        Dim sp As New SeleccionPersonal(usuario, _auth_id, proceso, _permisos)

        Dim spc As New SplitContainer
        ' If no split container has this name, spc stays a new empty container, and the lookups
        ' below run against it.
        For Each cnt As Control In sp.ObtenerControles(Of SplitContainer)(formllamador)
            If cnt.Name = "spc_gestion_principal" Then
                spc = cnt
                Exit For
            End If
        Next

        Dim tcinic As New TabControl
        tcinic = sp.seleccionar_tcinicio(spc)

        Dim tpact As New TabPage
        tpact = sp.seleccionar_tabpage_activo(tcinic)

        ' The tab page name, up to its first '#', is the name of the tree to use. A page named
        ' "lst_5#x" selects the TreeView named "lst_5".
        Dim cfil = tpact.Name.Split("#")(0)

        Dim trv_listados As New TreeView
        For Each trv As Control In sp.ObtenerControles(Of TreeView)(tpact)
            If trv.Name = cfil Then
                trv_listados = trv
                Exit For
            End If
        Next

        Dim pre_empleados_marcados As New List(Of TreeNode)
        Dim padre As TreeNode = Nothing
        ' The loop does not stop at the first match, so the last top-level node with Tag 0 becomes
        ' the root. If none matches, padre stays Nothing.
        For Each nod As TreeNode In trv_listados.Nodes
            If nod.Tag = 0 Then
                padre = nod
            End If
        Next

        Dim flattened = sp.FlattenBreadth(padre)

        For Each nod As TreeNode In flattened
            ' Only checked nodes tagged "1000" or "1001" count. Other checked nodes, such as
            ' grouping nodes, are skipped.
            If nod.Checked And (nod.Tag = "1000" Or nod.Tag = "1001") Then
                pre_empleados_marcados.Add(nod)
            End If
        Next

        Dim empleados_marcados As New List(Of String)
        ' Node names are returned in the order that FlattenBreadth yields them.
        For Each empleado In pre_empleados_marcados
            empleados_marcados.Add(empleado.Name)
        Next

        Return empleados_marcados

    End Function
    ''' <summary>
    ''' Styles the reservations grid. Edits are limited to the check-in, check-out and notes
    ''' columns.
    ''' </summary>
    Public Sub dgv_DataBindingComplete_listado_reservas(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            'Estilo del datagrid_esqueleto del sistema
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            'Colorear filas pares e impares
            For Each row As DataGridViewRow In sender.Rows
                If "0,2,4,6,8".Contains(row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
                'Filas pertenecientes a procesos de selección
                Dim t As String = IIf(IsDBNull(row.Cells("cod_proceso_seleccion").Value) Or IsNothing(row.Cells("cod_proceso_seleccion").Value), "", row.Cells("cod_proceso_seleccion").Value)
                If t.Length > 0 Then
                    row.DefaultCellStyle.BackColor = Color.PaleGoldenrod
                End If

                ' Only the Estado cell is recoloured, so other states keep the row colour.
                ' Comparing a DBNull Estado raises an exception, which ends the handler.
                If row.Cells("Estado").Value = "ANULADO" Then
                    row.Cells("Estado").Style.BackColor = Color.LightSkyBlue
                ElseIf row.Cells("Estado").Value = "CHECKOUT" Then
                    row.Cells("Estado").Style.BackColor = Color.Moccasin
                ElseIf row.Cells("Estado").Value = "CHECKIN" Then
                    row.Cells("Estado").Style.BackColor = Color.PaleGreen
                End If

            Next

            'Formato fecha columnas
            For Each col As DataGridViewColumn In sender.Columns
                ' The test is a substring search in the list text, not an exact name match. A
                ' column named "vuelta" gets date-only format, and "f_anular" gets date and time.
                If "ida,vuelta,f_solicitud".Contains(col.Name) Then
                    col.DefaultCellStyle.Format = "dd-MM-yyyy"
                ElseIf "fecha_tramita,f_anular".Contains(col.Name) Then
                    col.DefaultCellStyle.Format = "dd-MM-yyyy HH:mm"
                End If
            Next

            'Separar lectura escritura columnas
            For Each col As DataGridViewColumn In sender.Columns
                ' Every column not named here becomes read-only, including columns added to the
                ' grid later.
                If "checkin,checkout,observaciones".Contains(col.Name) Then
                    col.ReadOnly = False
                Else
                    col.ReadOnly = True
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Matches the reservations handler except in two ways: the Estado values coloured are ANULADO,
    ''' PTE VUELTA and PROGRAMADO, and the editable columns are ida, vuelta and observaciones.
    ''' </summary>
    Public Sub dgv_DataBindingComplete_listado_viajes(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            'Estilo del datagrid_esqueleto del sistema
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            'Colorear filas pares e impares
            For Each row As DataGridViewRow In sender.Rows
                If "0,2,4,6,8".Contains(row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
                'Filas pertenecientes a procesos de selección
                Dim t As String = IIf(IsDBNull(row.Cells("cod_proceso_seleccion").Value) Or IsNothing(row.Cells("cod_proceso_seleccion").Value), "", row.Cells("cod_proceso_seleccion").Value)
                If t.Length > 0 Then
                    row.DefaultCellStyle.BackColor = Color.PaleGoldenrod
                End If

                If row.Cells("Estado").Value = "ANULADO" Then
                    row.Cells("Estado").Style.BackColor = Color.LightSkyBlue
                ElseIf row.Cells("Estado").Value = "PTE VUELTA" Then
                    row.Cells("Estado").Style.BackColor = Color.Moccasin
                ElseIf row.Cells("Estado").Value = "PROGRAMADO" Then
                    row.Cells("Estado").Style.BackColor = Color.PaleGreen
                End If

            Next

            'Formato fecha columnas
            For Each col As DataGridViewColumn In sender.Columns
                If "ida,vuelta,f_solicitud".Contains(col.Name) Then
                    col.DefaultCellStyle.Format = "dd-MM-yyyy"
                ElseIf "fecha_tramita,f_anular".Contains(col.Name) Then
                    col.DefaultCellStyle.Format = "dd-MM-yyyy HH:mm"
                End If
            Next

            'Separar lectura escritura columnas
            For Each col As DataGridViewColumn In sender.Columns
                If "ida,vuelta,observaciones".Contains(col.Name) Then
                    col.ReadOnly = False
                Else
                    col.ReadOnly = True
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Cell event handler that copies the clicked row's reservation number into tb_num_reserva.
    ''' </summary>
    Public Sub recuperar_reserva(sender As DataGridView, e As DataGridViewCellEventArgs)
        Dim co As New ConsultasCaptador(-1, _auth_id, -1)
        Dim dtg As New DataGridView
        dtg = sender

        ' A header click has RowIndex -1, and this exit stops it before any row is read.
        If e.RowIndex < 0 Then Exit Sub
        ' The cell is converted to Integer, so an empty or non-numeric "Numero" throws here,
        ' because this method has no Try.
        Dim idr As Integer = dtg.Rows(e.RowIndex).Cells("Numero").Value

        Dim gb_padre As New GroupBox
        gb_padre = co.gb_padre(dtg)

        Dim gb_regimen_alojamiento As New GroupBox
        ' Searches the group boxes under the parent of gb_padre. If none is named
        ' gb_regimen_alojamiento, the empty box created above stays. The text box search then
        ' finds nothing, and the number is written to a detached TextBox with no visible effect.
        For Each gb As Control In co.ObtenerControles(Of GroupBox)(gb_padre.Parent)
            If gb.Name = "gb_regimen_alojamiento" Then
                gb_regimen_alojamiento = gb
                Exit For
            End If
        Next

        Dim tb_num_reserva As New TextBox
        For Each tb As Control In co.ObtenerControles(Of TextBox)(gb_regimen_alojamiento)
            If tb.Name = "tb_num_reserva" Then
                tb_num_reserva = tb
                Exit For
            End If
        Next

        ' The Integer is converted to text implicitly.
        tb_num_reserva.Text = idr
    End Sub
    ''' <summary>
    ''' Same lookup pattern as recuperar_reserva, but it writes to tb_num_viaje inside
    ''' gb_datos_transporte.
    ''' </summary>
    Public Sub recuperar_viaje(sender As DataGridView, e As DataGridViewCellEventArgs)
        Dim co As New ConsultasCaptador(-1, _auth_id, -1)
        Dim dtg As New DataGridView
        dtg = sender

        If e.RowIndex < 0 Then Exit Sub
        Dim idr As Integer = dtg.Rows(e.RowIndex).Cells("Numero").Value

        Dim gb_padre As New GroupBox
        gb_padre = co.gb_padre(dtg)

        Dim gb_datos_transporte As New GroupBox
        For Each gb As Control In co.ObtenerControles(Of GroupBox)(gb_padre.Parent)
            If gb.Name = "gb_datos_transporte" Then
                gb_datos_transporte = gb
                Exit For
            End If
        Next

        Dim tb_num_viaje As New TextBox
        For Each tb As Control In co.ObtenerControles(Of TextBox)(gb_datos_transporte)
            If tb.Name = "tb_num_viaje" Then
                tb_num_viaje = tb
                Exit For
            End If
        Next

        tb_num_viaje.Text = idr
    End Sub
    ''' <summary>
    ''' Styles the grid of employees for a selected course. It marks expired courses, hides the id
    ''' columns and makes every column read-only.
    ''' </summary>
    Public Sub dgv_DataBindingComplete_empleados_curso_seleccionado(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Dim temp As New DataGridView
        temp = sender
        Try

            'Estilo del datagrid_esqueleto del sistema
            temp.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            temp.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            'Colorear filas impares
            For Each row As DataGridViewRow In temp.Rows
                If "0,2,4,6,8".Contains(row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
                'Cursos cuya fecha de vencimiento ya ha pasado
                If Not IsDBNull(row.Cells("f_vencimiento").Value) Then
                    ' A date earlier than the current moment paints the whole row Yellow,
                    ' replacing the alternating colour. Null dates are skipped by the check above.
                    If row.Cells("f_vencimiento").Value < Now Then
                        row.DefaultCellStyle.BackColor = Color.Yellow
                    End If
                End If
            Next

            'Ocultar campos id
            For Each col As DataGridViewColumn In temp.Columns
                If col.Name = "id_upload" Or col.Name = "id_curso" Then
                    col.Visible = False
                End If

                ' Each column is reset to weight 100 and made read-only before the header checks.
                Dim indexColumn As Integer = temp.Columns.IndexOf(col)

                col.FillWeight = 100.0F
                temp.Columns(indexColumn).ReadOnly = True

                ' Matching uses HeaderText, not Name. The weights only size columns whose
                ' AutoSizeMode is Fill. With nombre_completo, cod_empleado and one other column,
                ' 300:75:100 gives about 63%, 16% and 21% of the fill width.
                Select Case col.HeaderText
                    Case "nombre_completo"
                        col.FillWeight = 300.0F
                    Case "cod_empleado"
                        col.FillWeight = 75.0F
                End Select
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same as the course handler, but without the expiry colouring and without hiding any column.
    ''' </summary>
    Public Sub dgv_DataBindingComplete_empleados_configuraciones_genericas(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Dim temp As New DataGridView
        temp = sender
        Try

            'Estilo del datagrid_esqueleto del sistema
            temp.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            temp.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            'Colorear filas impares
            For Each row As DataGridViewRow In temp.Rows
                If "0,2,4,6,8".Contains(row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
            Next

            For Each col As DataGridViewColumn In temp.Columns

                Dim indexColumn As Integer = temp.Columns.IndexOf(col)

                col.FillWeight = 100.0F
                temp.Columns(indexColumn).ReadOnly = True

                Select Case col.HeaderText
                    Case "nombre_completo"
                        col.FillWeight = 300.0F
                    Case "cod_empleado"
                        col.FillWeight = 75.0F
                End Select
            Next

        Catch ex As Exception

        End Try
    End Sub

    'Ajusta columnas y filas al contenido tras cada enlace de datos
    Public Sub dgv_autosize(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        ConsultasCaptador.redimensionar_grid(sender)
    End Sub

    'Filas alternas de la rejilla de procesos (formato 8)
    Public Sub dgv_proyecto_captacion_DataBindingComplete(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
        sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        For Each row As DataGridViewRow In sender.Rows
            ' Index Mod 2 gives the same colours as the last-digit test in the other handlers.
            row.DefaultCellStyle.BackColor = If(row.Index Mod 2 = 0, Color.LightGray, Color.WhiteSmoke)
        Next
        ' Sizing runs after the colours are set. This handler has no Try, so exceptions reach the
        ' caller.
        dgv_autosize(sender, e)
    End Sub

End Class
