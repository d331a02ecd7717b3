''' <summary>
''' Shows a DataTable in a grid one page at a time and adds navigation buttons, a rows-per-page box,
''' column sorting, a free-text search and a panel of per-column filters built at run time. Every
''' change ends in cargar_datos, which copies the given table into dt_copy, refills the sort combo,
''' recomputes the page count and binds the slice cut by paginar. Three tables share the state:
''' dt_original keeps the data as loaded, dt_copy holds what the grid currently shows, and
''' dt_filtrar is the set the text search selects from. The column filters live in nested
''' TableLayoutPanels and are applied by bt_añadir_Click against dt_original. Their result then also
''' becomes the base of the text search.
''' </summary>
Public Class dgv_paginado
    Public dt As New DataTable
    Public dt_original As New DataTable
    Public dt_filtrar As New DataTable
    Public dt_copy As New DataTable
    Public formato As Integer
    Public filtro As Integer
    Public formato_copy As Integer

    ''' buscador
    Dim registros_pagina As Integer = 300
    ''' <summary>
    ''' Zero-based index of the page on screen; lb_pagina shows it plus one, and the navigation
    ''' buttons read that label back.
    ''' </summary>
    Dim pagina As Integer = 0
    Dim total_paginas As Integer = 0
    ''' <summary>
    ''' Suffix appended to the sort column, " ASC" or " DESC"; it stays Nothing until a sort button
    ''' is pressed.
    ''' </summary>
    Private asc_desc As String

    Public Sub New(dt, formato, filtro)

        ' Llamada necesaria para el Diseñador.
        InitializeComponent()

        '// Add any initialization after the InitializeComponent() call.

        cargar_datos(dt, formato, filtro)
        ' cargar_datos must run first because it fills dt_copy, and both baselines are copied from
        ' it so that clearing filters or emptying the search can return to the loaded data.
        dt_original = dt_copy.Copy
        dt_filtrar = dt_copy.Copy
        AddHandler Me.bt_filtro.Click, AddressOf bt_añadir_filtro_Click
    End Sub

    Public Sub cargar_datos(ByVal dt1 As DataTable, ByVal formato As Integer, ByVal filtro As Integer)
        ' With filtro = 0 the filter editor is hidden and its row collapsed. The internal reloads
        ' pass 1, so this layout is applied only when the form is built.
        If filtro = 0 Then
            tlp_editar_filtros.Enabled = False
            tlp_editar_filtros.Visible = False

            tlp_principal.RowStyles.Clear()
            ' Row 0 gets zero height, row 1 takes the remaining space and row 2 a fixed 30 pixels;
            ' rows past the third get no style.
            For i = 0 To tlp_principal.RowCount - 1
                If i = 0 Then
                    tlp_principal.RowStyles.Add(New RowStyle(SizeType.Absolute, 0))
                ElseIf i = 1 Then
                    tlp_principal.RowStyles.Add(New RowStyle(SizeType.Percent, 1))
                ElseIf i = 2 Then
                    tlp_principal.RowStyles.Add(New RowStyle(SizeType.Absolute, 30))
                End If
            Next


        End If

        dt_copy = dt1.Copy
        formato_copy = formato

        cargar_cb_ordenar(cb_ordenar)

        ' Example: 650 rows at 300 per page give 2.17, rounded up to 3 pages; an empty table gives
        ' 0.
        total_paginas = Math.Ceiling(dt_copy.Rows.Count / registros_pagina)
        lb_total.Text = total_paginas
        lb_total_reg.Text = "Reg." & dt_copy.Rows.Count

        ' CopyToDataTable throws on a sequence with no rows, so an empty table is bound directly
        ' and paginar is skipped, which leaves lb_pagina at its previous value.
        If dt_copy.Rows.Count = 0 Then
            dgv_datos.DataSource = dt_copy
            Exit Sub
        Else
            dgv_datos.DataSource = paginar(dt_copy)
        End If


    End Sub
    ''' <summary>
    ''' Returns a new table holding page pagina of dt1. Example: with 300 per page and pagina = 2,
    ''' the rows at positions 600 to 899 of the sorted view are taken. The page must hold at least
    ''' one row, since an empty slice would make CopyToDataTable throw.
    ''' </summary>
    Public Function paginar(dt1 As DataTable) As DataTable
        lb_pagina.Text = pagina + 1

        ' Order by ColumnName1 DESC or ASC 
        If cb_ordenar.Text <> "" Then
            ' The sort is set on dt1's DefaultView and ToTable materialises the rows in that
            ' order. With asc_desc still Nothing the expression is just the column name, which
            ' sorts ascending.
            dt1.DefaultView.Sort = cb_ordenar.Text & asc_desc
        End If

        Return dt1.DefaultView.ToTable().Select().Skip(registros_pagina * pagina).Take(registros_pagina).CopyToDataTable()
    End Function

    Public Sub bt_primero_Click(sender As Object, e As EventArgs) Handles bt_primero.Click
        ' VB converts the label text to a number for this comparison, so the label, not pagina,
        ' decides whether the first page is already shown.
        If lb_pagina.Text = 1 Then
            Exit Sub
        Else
            pagina = 0
            dgv_datos.DataSource = paginar(dt_copy)
        End If

    End Sub

    Private Sub bt_previo_Click(sender As Object, e As EventArgs) Handles bt_previo.Click
        If lb_pagina.Text = 1 Then
            Exit Sub
        Else
            pagina -= 1
            dgv_datos.DataSource = paginar(dt_copy)
        End If
    End Sub

    Private Sub bt_siguiente_Click(sender As Object, e As EventArgs) Handles bt_siguiente.Click
        ' On the last page, or when there are zero pages, the click does nothing.
        If pagina + 1 >= total_paginas Then
            Exit Sub
        Else
            pagina += 1
            dgv_datos.DataSource = paginar(dt_copy)
        End If
    End Sub

    Private Sub bt_ultimo_Click(sender As Object, e As EventArgs) Handles bt_ultimo.Click
        If lb_pagina.Text = total_paginas Then
            Exit Sub
        Else
            ' Last page index; for example, 3 pages give pagina = 2.
            pagina = total_paginas - 1
            dgv_datos.DataSource = paginar(dt_copy)
        End If
    End Sub


    ''' <summary>
    ''' Called on every reload, so the list always reflects the columns of the current dt_copy.
    ''' </summary>
    Private Sub cargar_cb_ordenar(cb As ComboBox)
        cb.Items.Clear()
        For Each col As DataColumn In dt_copy.Columns
            cb.Items.Add(col.ColumnName)
        Next

    End Sub

    Private Sub tb_registros_pg_KeyPress(sender As TextBox, e As KeyPressEventArgs) Handles tb_registros_pg.KeyPress
        ' Control keys such as Backspace always pass. A digit is accepted only while the box holds
        ' at most three characters, so typing stops at four digits (9999).
        If Not Char.IsControl(e.KeyChar) AndAlso (Not IsNumeric(e.KeyChar) Or sender.TextLength > 3) Then

            e.Handled = True
        End If
    End Sub

    Private Sub tb_registros_pg_LostFocus(sender As Object, e As EventArgs) Handles tb_registros_pg.LostFocus

        ' An empty box or a zero falls back to the default of 300.
        If tb_registros_pg.TextLength = 0 OrElse Val(tb_registros_pg.Text) = 0 Then
            registros_pagina = 300

        Else
            ' The text converts implicitly to Integer.
            registros_pagina = tb_registros_pg.Text
        End If

        ' The old page index could lie past the last page of the new size, so paging restarts at
        ' the first page.
        pagina = 0

        cargar_datos(dt_copy, formato, 1)
    End Sub

    Private Sub bt_ordenar_asc_Click(sender As Object, e As EventArgs) Handles bt_ordenar_asc.Click
        ' The leading space separates the direction from the column name in the Sort expression,
        ' giving for example "Nombre ASC".
        asc_desc = " ASC"
        cargar_datos(dt_copy, formato, 1)

    End Sub

    Private Sub bt_ordenar_desc_Click(sender As Object, e As EventArgs) Handles bt_ordenar_desc.Click
        asc_desc = " DESC"
        cargar_datos(dt_copy, formato, 1)

    End Sub

    Private Sub tb_buscar_TextChanged(sender As TextBox, e As EventArgs) Handles tb_buscar.TextChanged

        ' The search can shrink the result, so paging restarts at the first page.
        pagina = 0

        ' The search result is shown here first; cargar_datos then pages it, or shows it empty
        ' when nothing matches.
        dgv_datos.DataSource = GetFiltroDatagrid(dt_copy, sender)

        cargar_datos(dt_copy, formato, 1)
    End Sub

    ''' <summary>
    ''' Escapes a search word for a LIKE in a DataTable expression: the characters [, ], * and % are
    ''' wrapped in brackets so they match literally, and a single quote is doubled so it cannot
    ''' close the string literal. Example: "50%" becomes "50[%]" and "O'Neil" becomes "O''Neil".
    ''' </summary>
    Private Function escapar_like(valor As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In valor
            Select Case c
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(c).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Builds one filter expression from the words in tb, selects the matching rows from
    ''' dt_filtrar, and stores the result in dt_copy before returning it.
    ''' </summary>
    Public Function GetFiltroDatagrid(ByVal dt As DataTable, ByVal tb As TextBox) As DataTable

        Dim ArrayString() As String

        ' The text is split on single spaces. Two consecutive spaces yield an empty word, and an
        ' empty box yields one empty word; either becomes '%%', which matches any non-null string.
        ArrayString = tb.Text.ToString.Split(" ")
        Dim n_palabras As Integer = ArrayString.Count

        Dim bloque_palabras As String = ""
        Dim bloque_colum As String = ""
        Dim x As Integer = 0

        Dim dt_resultado As DataTable
        Dim colum_temp As String = ""
        Dim dv_sql() As DataRow

        For x = 0 To n_palabras - 1
            If x = 0 Then
                Dim valor_temp As String = escapar_like(tb.Text.ToString.Split(" ")(x))
                Dim q_colums As Integer = 0

                For Each column As DataColumn In dt.Columns

                    colum_temp = column.ColumnName

                    ' Only string columns take part, so numeric and date values are never
                    ' searched.
                    If column.DataType = System.Type.GetType("System.String") Then
                        If q_colums = 0 Then
                            bloque_colum = "[" & colum_temp & "]" & " like '%" & valor_temp & "%'"
                        Else
                            bloque_colum = bloque_colum & " or [" & colum_temp & "]" & " like '%" & valor_temp & "%'"
                        End If
                        q_colums = q_colums + 1
                    End If
                Next


                bloque_palabras = "(" & bloque_colum & ")"


            Else
                Dim q_colums As Integer = 0
                Dim valor_temp As String = escapar_like(tb.Text.ToString.Split(" ")(x))
                For Each column As DataColumn In dt.Columns

                    colum_temp = column.ColumnName

                    If column.DataType = System.Type.GetType("System.String") Then
                        If q_colums = 0 Then
                            bloque_colum = "[" & colum_temp & "]" & " like '%" & valor_temp & "%'"
                        Else
                            bloque_colum = bloque_colum & " or [" & colum_temp & "]" & " like '%" & valor_temp & "%'"
                        End If
                        q_colums = q_colums + 1

                    End If
                Next


                ' Each word becomes a parenthesised OR over all string columns, and the words are
                ' joined with AND. Example with string columns Nombre and Ciudad and the text "ana
                ' 12": ([Nombre] like '%ana%' or [Ciudad] like '%ana%')and ([Nombre] like '%12%'
                ' or [Ciudad] like '%12%').
                bloque_palabras = bloque_palabras & "and (" & bloque_colum & ")"
            End If
        Next

        ' Clone gives an empty table with dt_copy's schema to receive the matches.
        dt_resultado = dt_copy.Clone

        ' The rows come from dt_filtrar, not from dt_copy, so each keystroke starts from the base
        ' set and deleting characters widens the result again. They are sorted by colum_temp,
        ' which holds the last column name seen in the loop.
        dv_sql = dt_filtrar.Select(bloque_palabras, colum_temp)

        For Each row In dv_sql
            dt_resultado.ImportRow(row)
        Next


        ' An empty search restores the base set. With no filter panel at column 1 of the editor,
        ' that base is the original data; otherwise the column filters are re-run through
        ' bt_añadir, which reassigns dt_copy and reloads the grid itself.
        If tb.Text = "" Then

            If IsNothing(tlp_editar_filtros.GetControlFromPosition(1, 0)) Then
                dt_copy = dt_original.Copy
            Else
                bt_añadir.PerformClick()
            End If


        Else
            dt_copy = dt_resultado.Copy

        End If


        ' Returns the dt_copy field itself, which the caller then hands to cargar_datos.
        Return dt_copy
    End Function

    ''' <summary>
    ''' Recursive, depth-first walk that collects every descendant of type T, including those inside
    ''' nested containers, but not contenedor itself. Callers get a separate list, so they can
    ''' remove controls from the form while iterating it.
    ''' </summary>
    Public Function ObtenerControles(Of T As Control)(contenedor As Control) As List(Of T)
        Dim lista As New List(Of T)()

        For Each ctrl As Control In contenedor.Controls
            If TypeOf ctrl Is T Then
                lista.Add(DirectCast(ctrl, T))
            End If

            lista.AddRange(ObtenerControles(Of T)(ctrl))
        Next

        Return lista
    End Function
    Public Function obtener_listado_campos(dt As DataTable) As ArrayList
        Dim arr As New ArrayList
        For Each col As DataColumn In dt.Columns
            arr.Add(col.ToString)
        Next

        Return arr

    End Function
    ''' <summary>
    ''' Returns a Hashtable holding "campo" and, when a column of that name has a listed type,
    ''' "tipo_dato" set to "string", "integer" or "fecha". Types are matched by their full name from
    ''' Type.ToString. Byte and Boolean count as text, and Decimal, Double and Single fall under
    ''' "integer". With no matching column or type, "tipo_dato" is absent.
    ''' </summary>
    Public Function obtener_tipo_campo(dt As DataTable, campo As String) As Hashtable
        Dim hsh As New Hashtable

        hsh.Add("campo", campo)

        For Each col As DataColumn In dt.Columns
            Dim tipodato As String
            If col.ColumnName = campo Then
                tipodato = col.DataType.ToString
                Select Case tipodato
                    Case "System.Byte"
                        hsh.Add("tipo_dato", "string")
                    Case "System.Short", "System.Int16"
                        hsh.Add("tipo_dato", "integer")
                    Case "System.Integer"
                        hsh.Add("tipo_dato", "integer")
                    Case "System.Int32"
                        hsh.Add("tipo_dato", "integer")
                    Case "System.Long", "System.Int64"
                        hsh.Add("tipo_dato", "integer")
                    Case "System.UInt16"
                        hsh.Add("tipo_dato", "integer")
                    Case "System.Decimal"
                        hsh.Add("tipo_dato", "integer")
                    Case "System.Double"
                        hsh.Add("tipo_dato", "integer")
                    Case "System.UInt32"
                        hsh.Add("tipo_dato", "integer")
                    Case "System.UInt64"
                        hsh.Add("tipo_dato", "integer")
                    Case "System.Single"
                        hsh.Add("tipo_dato", "integer")
                    Case "System.Boolean"
                        hsh.Add("tipo_dato", "string")
                    Case "System.Char"
                        hsh.Add("tipo_dato", "string")
                    Case "System.IntPtr"
                        hsh.Add("tipo_dato", "integer")
                    Case "System.UIntPtr"
                        hsh.Add("tipo_dato", "integer")
                    Case "System.String"
                        hsh.Add("tipo_dato", "string")
                    Case "System.Time" ' Aquí "Time" se almacenará como DateTime
                        hsh.Add("tipo_dato", "fecha")
                    Case "System.Date"
                        hsh.Add("tipo_dato", "fecha")
                    Case "System.DateTime"
                        hsh.Add("tipo_dato", "fecha")
                End Select
            End If
        Next
        Return hsh

    End Function
    ''' <summary>
    ''' These captions must match the Select Case in bt_añadir_Click exactly. Without a "tipo_dato"
    ''' entry the list is empty.
    ''' </summary>
    Public Function obtener_listado_operadores(hsh As Hashtable) As ArrayList
        Dim arr As New ArrayList


        For Each de As DictionaryEntry In hsh

            If de.Key = "tipo_dato" Then
                Select Case de.Value
                    Case "string"
                        arr.Add("Contiene")
                        arr.Add("No Contiene")
                    Case "integer"
                        arr.Add("Igual")
                        arr.Add("Mayor o Igual")
                        arr.Add("Menor o Igual")
                    Case "fecha"
                        arr.Add("Igual")
                        arr.Add("Mayor o Igual")
                        arr.Add("Menor o Igual")
                End Select
            End If

        Next

        Return arr

    End Function
    ''' <summary>
    ''' Returns a new, unparented value box: a TextBox for text and numbers, or a DateTimePicker for
    ''' dates. It stays a plain Object when the type is unknown, and the caller then adds nothing.
    ''' </summary>
    Public Function obtener_cuadro_herramientas(hsh As Hashtable)
        Dim cuadro_herramientas = New Object
        For Each de As DictionaryEntry In hsh
            If de.Key = "tipo_dato" Then
                Select Case de.Value
                    Case "string", "integer"
                        Dim tb_texto As New TextBox
                        tb_texto.Name = "tb_texto"
                        tb_texto.TextAlign = HorizontalAlignment.Center
                        tb_texto.Dock = DockStyle.Fill
                        tb_texto.Margin = New Padding(1)
                        tb_texto.Multiline = False

                        cuadro_herramientas = tb_texto
                    Case "fecha"

                        Dim dtp_filtro As New DateTimePicker
                        dtp_filtro.Name = "dtp_filtro"
                        dtp_filtro.Format = DateTimePickerFormat.Short
                        dtp_filtro.Dock = DockStyle.Fill
                        dtp_filtro.Tag = Me.Tag()

                        cuadro_herramientas = dtp_filtro
                End Select
            End If
        Next

        Return cuadro_herramientas

    End Function
    ''' <summary>
    ''' Attached to cb_campo.TextChanged, so it runs on every keystroke. A partial column name finds
    ''' no type, which empties the operator list and leaves the value cell blank.
    ''' </summary>
    Private Sub combo_SelectedIndexChanged(sender As Object, e As EventArgs)

        Dim cb As New ComboBox

        cb = CType(sender, ComboBox)

        If cb.Text = "" Then
            ' Panels are named "tlpfiltro_N"; N is the number of the panel being removed.
            Dim n_filtro As Integer = cb.Parent.Name.Split("_")(1)
            tlp_editar_filtros.Controls.Remove(cb.Parent)

            ' Later panels move down one number and one column. Example: removing tlpfiltro_1
            ' turns _2 and _3 into _1 and _2, so the next panel, named after Controls.Count, gets
            ' no duplicate name. Names whose second part is not numeric, such as
            ' tlp_botones_filtro, are skipped.
            For Each ctrl As Control In ObtenerControles(Of TableLayoutPanel)(tlp_editar_filtros)
                Dim tb As TableLayoutPanel = CType(ctrl, TableLayoutPanel)
                If IsNumeric(tb.Name.Split("_")(1)) = True Then
                    Dim numero_filtro As Integer = tb.Name.Split("_")(1)
                    If numero_filtro > n_filtro Then
                        tb.Name = tb.Name.Replace(numero_filtro, numero_filtro - 1)
                        tlp_editar_filtros.SetColumn(tb, numero_filtro - 1)
                    End If
                End If
            Next


        End If

        Dim hstable As New Hashtable
        hstable = obtener_tipo_campo(dt_copy, cb.Text)
        Dim arr As New ArrayList
        arr = obtener_listado_operadores(hstable)

        For Each ctrl As Control In ObtenerControles(Of ComboBox)(cb.Parent)
            If ctrl.Name = "cb_operador" Then
                Dim cb_op = CType(ctrl, ComboBox)

                ' The previous operator is cleared so that one valid for the old column type does
                ' not stay selected.
                cb_op.Items.Clear()
                cb_op.ResetText()

                For Each opc As String In arr
                    cb_op.Items.Add(opc)
                Next

            End If
        Next

        Dim tlp As New TableLayoutPanel

        tlp = CType(cb.Parent, TableLayoutPanel)
        If Not IsNothing(tlp.GetControlFromPosition(0, 2)) Then
            ' RemoveAt takes a Controls index, not a cell. RowCount - 1 = 2 relies on the value
            ' box being the third control added, after the two combos.
            tlp.Controls.RemoveAt(tlp.RowCount - 1)
        End If


        Dim cuadro_herramientas = New Object

        cuadro_herramientas = obtener_cuadro_herramientas(hstable)



        ' The value box goes into row 2. When there is no type nothing is added, and
        ' bt_añadir_Click then treats the panel as empty.
        For Each de As DictionaryEntry In hstable

            If de.Key = "tipo_dato" Then
                Select Case de.Value
                    Case "string", "integer"
                        Dim tb_texto As New TextBox
                        tb_texto = CType(cuadro_herramientas, TextBox)
                        tlp.Controls.Add(tb_texto, 0, 2)

                    Case "fecha"

                        Dim dtp As New DateTimePicker
                        dtp = CType(cuadro_herramientas, DateTimePicker)
                        tlp.Controls.Add(dtp, 0, 2)
                End Select
            End If
        Next

    End Sub
    ''' <summary>
    ''' Adds one filter panel with a column combo in row 0 and an operator combo in row 1; the value
    ''' box for row 2 appears once a column is chosen.
    ''' </summary>
    Private Sub bt_añadir_filtro_Click(sender As Object, e As EventArgs)

        Dim tlp_filtro As New TableLayoutPanel

        ' No panel is added once the editor already holds more than five controls, counting any
        ' that are not filter panels.
        If tlp_editar_filtros.Controls.Count > 5 Then
            Exit Sub
        End If

        ' The name suffix and the target column are both Controls.Count at insertion. The
        ' renumbering in combo_SelectedIndexChanged and the column-1 check in GetFiltroDatagrid
        ' depend on this.
        tlp_filtro.Name = "tlpfiltro_" & tlp_editar_filtros.Controls.Count
        tlp_filtro.ColumnCount = 1
        tlp_filtro.RowCount = 3

        tlp_filtro.AutoSize = True
        tlp_filtro.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i = 0 To tlp_filtro.ColumnCount - 1
            ' Percent sizes are relative to one another, so 1/n gives each row or column an equal
            ' share.
            tlp_filtro.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp_filtro.ColumnCount))
        Next


        For i = 0 To tlp_filtro.RowCount - 1

            tlp_filtro.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp_filtro.RowCount))

        Next

        tlp_filtro.Dock = DockStyle.Fill

        Dim cb_campo As New ComboBox

        cb_campo.Name = "cb_campo"
        cb_campo.Dock = DockStyle.Fill
        cb_campo.Margin = New Padding(1)
        cb_campo.DropDownStyle = ComboBoxStyle.DropDown
        cb_campo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        cb_campo.AutoCompleteSource = AutoCompleteSource.ListItems

        AddHandler cb_campo.TextChanged, AddressOf combo_SelectedIndexChanged


        Dim arr As New ArrayList

        arr = obtener_listado_campos(dt_copy)
        For Each opc As String In arr
            cb_campo.Items.Add(opc)
        Next

        tlp_filtro.Controls.Add(cb_campo, 0, 0)

        Dim cb_operador As New ComboBox

        cb_operador.Name = "cb_operador"
        cb_operador.Dock = DockStyle.Fill
        cb_operador.Margin = New Padding(1)
        cb_operador.DropDownStyle = ComboBoxStyle.DropDown
        cb_operador.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        cb_operador.AutoCompleteSource = AutoCompleteSource.ListItems

        tlp_filtro.Controls.Add(cb_operador, 0, 1)


        tlp_editar_filtros.Controls.Add(tlp_filtro, tlp_editar_filtros.Controls.Count, 0)

    End Sub

    ''' <summary>
    ''' Removes every filter panel except tlp_botones_filtro, strips any value box at row 2, and
    ''' reloads the grid from the original data. The removal is safe inside the loop because
    ''' ObtenerControles returns its own list.
    ''' </summary>
    Private Sub bt_limpiar_Click(sender As Object, e As EventArgs) Handles bt_limpiar.Click
        For Each ctrl As Control In ObtenerControles(Of TableLayoutPanel)(tlp_editar_filtros)
            Dim tb As TableLayoutPanel = CType(ctrl, TableLayoutPanel)
            If tb.Name <> "tlp_botones_filtro" Then
                tlp_editar_filtros.Controls.Remove(tb)


            End If
            If Not IsNothing(tb.GetControlFromPosition(0, 2)) Then
                tb.Controls.RemoveAt(tb.RowCount - 1)
            End If

        Next

        dt_copy = dt_original.Copy
        dt_filtrar = dt_original.Copy
        cargar_datos(dt_copy, formato, 1)

    End Sub
    ''' <summary>
    ''' Turns every filter panel into one AND-combined expression through Filtrar and selects the
    ''' matching rows from the original data.
    ''' </summary>
    Private Sub bt_añadir_Click(sender As Object, e As EventArgs) Handles bt_añadir.Click

        Dim objeto_Filtrar As New Filtrar(Filtrar.TipoOperacion.AND)
        Dim myfiltro As String
        Dim col_filtro As String = ""

        Dim tipo_filtro As Filtrar.TipoFiltro
        Dim texto_filtro As String

        ' dt_filtrar holds only the schema during this call; it is overwritten at the end or in
        ' the cancel path.
        dt_filtrar = dt_copy.Clone

        For Each ctrl As Control In ObtenerControles(Of TableLayoutPanel)(tlp_editar_filtros)

            Dim tb As TableLayoutPanel = CType(ctrl, TableLayoutPanel)
            If tb.Name <> "tlp_botones_filtro" Then

                ' A panel missing its column, operator or value cancels every filter and restores
                ' the original data.
                If IsNothing(tb.GetControlFromPosition(0, 0)) Or IsNothing(tb.GetControlFromPosition(0, 1)) Or IsNothing(tb.GetControlFromPosition(0, 2)) Then
                    MsgBox("Filtros vacios. Operacion cancelada")
                    dt_copy = dt_original.Copy
                    dt_filtrar = dt_copy.Copy
                    pagina = 0
                    cargar_datos(dt_copy, formato, 1)
                    Exit Sub
                End If


                col_filtro = tb.GetControlFromPosition(0, 0).Text
                ' Operator text that matches no case leaves tipo_filtro as set by an earlier
                ' panel.
                Select Case tb.GetControlFromPosition(0, 1).Text
                    Case "Contiene"
                        tipo_filtro = Filtrar.TipoFiltro.Contiene
                    Case "No Contiene"
                        tipo_filtro = Filtrar.TipoFiltro.NotContiene
                    Case "Igual"
                        tipo_filtro = Filtrar.TipoFiltro.Igual
                    Case "Mayor o Igual"
                        tipo_filtro = Filtrar.TipoFiltro.MayoroIgual
                    Case "Menor o Igual"
                        tipo_filtro = Filtrar.TipoFiltro.MenoroIgual

                End Select

                texto_filtro = tb.GetControlFromPosition(0, 2).Text

                ' For date filters the picker's value is formatted as yyyy-MM-dd in place of its
                ' short, culture-dependent text.
                For Each ctrl_hijo As Control In ObtenerControles(Of DateTimePicker)(tb)
                    Dim dp As DateTimePicker = CType(ctrl_hijo, DateTimePicker)

                    texto_filtro = dp.Value.ToString("yyyy-MM-dd")
                Next
                objeto_Filtrar.Anadir(tb.GetControlFromPosition(0, 0).Text, tipo_filtro, texto_filtro)
            End If
        Next

        myfiltro = objeto_Filtrar.DevolverFiltro()

        Dim dt_resultado As DataTable
        Dim dv_sql() As DataRow
        dt_resultado = dt_copy.Clone

        ' The selection runs on dt_original, so the column filters always start from the full data
        ' and ignore the current text search. The rows are sorted by the last panel's column.
        dv_sql = dt_original.Select(myfiltro, col_filtro)

        For Each row In dv_sql
            dt_resultado.ImportRow(row)
        Next

        dt_copy = dt_resultado.Copy
        ' dt_filtrar becomes the filtered set, so later text searches narrow within it.
        dt_filtrar = dt_copy.Copy

        pagina = 0
        cargar_datos(dt_copy, formato, 1)


    End Sub



End Class
