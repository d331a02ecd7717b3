' Checks on load that the user holds the "Consultar Personal Disponible" permission, and only then
' builds a table holding a paged grid of available personnel fetched through ConsultasCaptador and
' makes sure an output folder exists. Grid colors are attached through formato_dtg as
' DataBindingComplete handlers, so they are reapplied every time a grid finishes binding. The
' other helpers build input controls by numeric kind, bind combo boxes to DataTables, run SQL
' through Conexion and collect controls of one type recursively. The public id fields must be set
' before the form loads, because the load path reads them.
Imports MySqlConnector
Public Class Consultas_reservas

    ''' <summary>
    ''' Must hold a numeric string before Load runs, since it goes through CInt for the permission
    ''' lookup and is also passed as text to ConsultasCaptador.
    ''' </summary>
    Public _auth_id As String
    Public _permisos As ArrayList
    ''' <summary>
    ''' Converted to text and handed to ConsultasCaptador along with _auth_id and id_cliente_ when
    ''' the grid table is built.
    ''' </summary>
    Public id_asunto_ As Integer
    Public _permisos_cptcn As ArrayList
    Public id_cliente_ As Integer
    ''' <summary>
    ''' Set to the folder path with a trailing backslash only after the permission check passes; it
    ''' stays empty when access is refused.
    ''' </summary>
    Public _ruta_consultas_llamadas As String = ""
    Dim tlp_encabezado As New TableLayoutPanel
    Dim tlp_reservas As New TableLayoutPanel

    Private Sub Consultas_reservas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim permisos As String = "Consultar Personal Disponible"
        Dim inicio As New Panel_Inicio
        _permisos_cptcn = inicio.recuperar_permisos_cptcn(CInt(_auth_id))
        ' Without the permission the form shows only the message: no grid is built and no folder
        ' is created.
        If Not _permisos_cptcn.Contains(permisos) Then
            MsgBox("No tiene acceso a " & permisos)
        Else
            ' Asks for two columns and one row, then places the result in column 0, row 1 of the
            ' outer panel, spanning both of its columns.
            tlp_reservas = añadir_tlp_reservas(tlp_consultas_reservas, 2, 1)
            tlp_consultas_reservas.Controls.Add(tlp_reservas, 0, 1)
            tlp_consultas_reservas.SetColumnSpan(tlp_reservas, 2)
            _ruta_consultas_llamadas = crear_directorio()
        End If
    End Sub

    Private Function crear_directorio() As String
        ' CreateDirectory also creates any missing parent folders, so one call covers the whole
        ' path.
        Dim ruta_destino As String = "C:\Solvirel_SeleccionPersonal\Consultar_personal_disponible"
        If Not IO.Directory.Exists(ruta_destino) Then
            IO.Directory.CreateDirectory(ruta_destino)
        End If
        ' The trailing backslash lets callers append a file name directly.
        Return ruta_destino & "\"
    End Function

    ''' <summary>
    ''' obj is used only to derive the new table's name; col and fila set the column and row counts.
    ''' The returned table holds the paged grid in cell (0,0), spanning both columns.
    ''' </summary>
    Function añadir_tlp_reservas(ByVal obj As TableLayoutPanel, ByVal col As Integer, ByVal fila As Integer) As TableLayoutPanel
        Dim cm As New ConsultasCaptador(CStr(id_asunto_), _auth_id, CStr(id_cliente_))
        Dim tabla As New TableLayoutPanel
        Dim column As Integer = col
        Dim row As Integer = fila
        tabla.Location = New Point(1, 1)
        tabla.Name = obj.Name & "_Consultas_personal_disponible"
        tabla.ColumnCount = column
        tabla.RowCount = row
        tabla.AutoSize = True
        tabla.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink
        For m = 0 To tabla.ColumnCount - 1
            If m = 0 Then
                ' Percent widths are shared in proportion, so 0.9 against 0.1 gives the first
                ' column nine times the second's share; the grid spans both anyway.
                tabla.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.9))
            Else
                tabla.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.1))
            End If
        Next
        tabla.RowStyles.Add(New RowStyle(SizeType.Percent, 1))
        tabla.Dock = DockStyle.Fill
        Dim dt_consulta_personal_disponible As New DataTable
        dt_consulta_personal_disponible = cm.Consulta_personal_pendiente_disponible_por_proceso_seleccion("")
        Dim dgv_consulta_personal_disponible As New dgv_paginado(dt_consulta_personal_disponible, 5, 0)
        dgv_consulta_personal_disponible.Dock = DockStyle.Fill
        dgv_consulta_personal_disponible.Location = New Point(1, 1)
        ' Searches only two levels: direct TableLayoutPanel children of the paged control, then
        ' their DataGridView children. Each grid found gets kind 1 formatting, alternating row
        ' colors.
        For Each dgv_ As Control In dgv_consulta_personal_disponible.Controls
            If TypeOf dgv_ Is TableLayoutPanel Then
                Dim blt_ As TableLayoutPanel = DirectCast(dgv_, TableLayoutPanel)
                For Each c_ As Control In blt_.Controls
                    If TypeOf c_ Is DataGridView Then
                        Dim dtg_ As DataGridView = CType(c_, DataGridView)
                        formato_dtg(1, dtg_)
                    End If
                Next
            End If
        Next
        tabla.Controls.Add(dgv_consulta_personal_disponible, 0, 0)
        tabla.SetColumnSpan(dgv_consulta_personal_disponible, 2)
        Return tabla
    End Function

    ''' <summary>
    ''' Returns a new control for kinds 1 to 7 (combo, text box, date picker, label, button, check
    ''' box, tool strip); any other kind returns Nothing, so callers must cast and check.
    ''' </summary>
    Private Function nuevo_objeto(id_cuadro_herramienta As Integer,
                                  nombre As String,
                                  texto As String, tag As String) As Object
        If id_cuadro_herramienta = 1 Then
            Dim cb = New ComboBox
            cb.Name = nombre
            cb.Dock = DockStyle.Fill
            cb.Margin = New Padding(1)
            cb.DropDownStyle = ComboBoxStyle.DropDown
            cb.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb.AutoCompleteSource = AutoCompleteSource.ListItems
            ' Puts the text "0" into the editable part of the combo before any items are bound.
            cb.SelectedText = CStr(0)
            cb.Tag = tag
            Return cb
        ElseIf id_cuadro_herramienta = 2 Then
            Dim txt = New TextBox
            txt.Name = nombre
            txt.Text = texto
            txt.TextAlign = HorizontalAlignment.Center
            txt.Dock = DockStyle.Fill
            txt.Margin = New Padding(1)
            txt.Multiline = False
            txt.Tag = tag
            Return txt
        ElseIf id_cuadro_herramienta = 3 Then
            Dim dtp = New DateTimePicker
            dtp.Name = nombre
            dtp.Format = DateTimePickerFormat.[Short]
            dtp.Dock = DockStyle.Fill
            dtp.Tag = tag
            Return dtp
        ElseIf id_cuadro_herramienta = 4 Then
            Dim lbl = New Label
            lbl.Name = nombre
            lbl.Text = texto
            lbl.Dock = DockStyle.Fill
            lbl.Margin = New Padding(1)
            lbl.TextAlign = ContentAlignment.MiddleCenter
            lbl.Tag = tag
            Return lbl
        ElseIf id_cuadro_herramienta = 5 Then
            Dim btn = New Button
            btn.Name = nombre
            btn.Text = texto
            btn.Tag = tag
            btn.Dock = DockStyle.Fill
            btn.Margin = New Padding(1)
            btn.FlatStyle = FlatStyle.Flat
            btn.FlatAppearance.MouseOverBackColor = Color.PaleGreen
            btn.FlatAppearance.BorderSize = 1
            btn.FlatAppearance.BorderColor = Color.DarkGray
            btn.BackColor = Color.Transparent
            btn.TextAlign = ContentAlignment.MiddleCenter
            Return btn
        ElseIf id_cuadro_herramienta = 6 Then
            Dim chk = New CheckBox
            chk.Name = nombre
            chk.Text = texto
            chk.Dock = DockStyle.Fill
            chk.Margin = New Padding(1)
            chk.TextAlign = ContentAlignment.MiddleCenter
            chk.Tag = tag
            chk.Checked = False
            Return chk
        ElseIf id_cuadro_herramienta = 7 Then
            Dim tlbr = New ToolStrip
            tlbr.Name = nombre
            tlbr.Dock = DockStyle.Fill
            tlbr.Margin = New Padding(1)
            tlbr.Tag = tag
            Return tlbr
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Both overloads always return Nothing; the result is the binding applied to cb. ResetText
    ''' clears the text shown once the DataSource is set.
    ''' </summary>
    Function cargar_combobox(ByVal cb As ComboBox, ByVal dt As DataTable, ByVal nombre As String, ByVal codigo As String) As Object
        cb.DataSource = dt
        cb.DisplayMember = nombre
        cb.ValueMember = codigo
        cb.ResetText()
        Return Nothing
    End Function

    ''' <summary>
    ''' The query must return columns named exactly nombre and codigo, because display and value
    ''' members are fixed to those names.
    ''' </summary>
    Function cargar_combobox(cb As ComboBox, consulta As String) As Object
        Dim dt As New DataTable()
        dt = consulta_datatable(consulta)
        cb.DataSource = dt
        cb.DisplayMember = "nombre"
        cb.ValueMember = "codigo"
        cb.ResetText()
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens the connection only if it is not already open; the Finally closes it even when Fill
    ''' throws, and the exception still reaches the caller.
    ''' </summary>
    Function consulta_datatable(sql As String) As DataTable
        Dim objeto_respuesta = New DataTable
        Dim objeto_conexion = New Conexion
        If objeto_conexion.isOpen() = False Then
            objeto_conexion.abrirConexion()
        End If
        Try
            Dim data_adapter = New MySqlDataAdapter(sql, objeto_conexion.conexion)
            objeto_respuesta.Clear()
            data_adapter.Fill(objeto_respuesta)
        Finally
            objeto_conexion.cerrarConexion()
        End Try
        Return objeto_respuesta
    End Function

    'Ver formularios y combobox dentro de panel o groupbox
    Public Function ObtenerControles(Of T As Control)(contenedor As Control) As List(Of T)
        ' Each child is tested and then searched in turn, so the list is depth-first with a parent
        ' before its descendants, and children of a matching control are searched too.
        Dim lista As New List(Of T)
        For Each ctrl As Control In contenedor.Controls
            If TypeOf ctrl Is T Then
                lista.Add(DirectCast(ctrl, T))
            End If
            lista.AddRange(ObtenerControles(Of T)(ctrl))
        Next
        Return lista
    End Function

    ''' <summary>
    ''' A left click toggles the button between PaleGreen with Tag 1 and SystemColors.Control with
    ''' Tag 0, so Tag mirrors the selection. A button from nuevo_objeto starts Transparent, so its
    ''' first click selects it.
    ''' </summary>
    Private Sub seleccionar_boton(sender As Button, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            If sender.BackColor = Color.PaleGreen Then
                sender.BackColor = SystemColors.Control
                sender.Tag = 0
            Else
                sender.BackColor = Color.PaleGreen
                sender.Tag = 1
            End If
        Else
            MsgBox("añadir caracteristica")
        End If
    End Sub

    ''' <summary>
    ''' Kinds 1 and 2 attach the same handler, and other ids attach nothing. Each call adds another
    ''' handler, so calling it twice on one grid runs the formatting twice per binding.
    ''' </summary>
    Sub formato_dtg(id_ As Integer, dtg As DataGridView)
        Select Case id_
            Case 1
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_solo_alternar_color_filas
            Case 2
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_solo_alternar_color_filas
            Case 3
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_alojamiento
            Case 4
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_listado_reservas
        End Select

    End Sub

    ''' <summary>
    ''' Stripes by the last digit of the row index: index 12 ends in "2", which the list holds, so
    ''' it becomes LightGray; index 13 ends in "3" and becomes WhiteSmoke. The empty Catch ends the
    ''' loop silently on any error, leaving later rows unstyled.
    ''' </summary>
    Sub dgv_DataBindingComplete_solo_alternar_color_filas(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Dim valor As String
            For Each row As DataGridViewRow In sender.Rows
                valor = "0,2,4,6,8"
                If valor.Contains(row.Index.ToString().Substring(row.Index.ToString().Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Sub dgv_DataBindingComplete_alojamiento(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            'Centrar columnas
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Dim valor As String
            'Alternar color de filas
            For Each row As DataGridViewRow In sender.Rows
                valor = "0,2,4,6,8"
                If valor.Contains(row.Index.ToString().Substring(row.Index.ToString().Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
                ' A null Aloj_confirmado counts as 0; a value of 1 overrides the stripe with
                ' PaleGreen. If the column does not exist, the lookup throws and the Catch stops
                ' formatting the remaining rows.
                Dim conf As Integer = CInt(IIf(IsDBNull(row.Cells("Aloj_confirmado").Value), 0, row.Cells("Aloj_confirmado").Value))
                'Sombrear solo aquellas que tengan el check activo
                If conf = 1 Then
                    row.DefaultCellStyle.BackColor = Color.PaleGreen
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Sub dgv_DataBindingComplete_listado_reservas(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            'Centrar columnas
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Dim valor As String
            'Alternar color de filas
            For Each row As DataGridViewRow In sender.Rows
                valor = "0,2,4,6,8"
                If valor.Contains(row.Index.ToString().Substring(row.Index.ToString().Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
                ' Colors are applied in order and each later one overrides the earlier: the
                ' stripe, then PaleGoldenrod when cod_proceso_seleccion is non-empty, then Red
                ' when f_anular has a value. A row that is both assigned and annulled therefore
                ' ends up red.
                Dim asig_ As String = CStr(IIf(IsDBNull(row.Cells("cod_proceso_seleccion").Value), "", row.Cells("cod_proceso_seleccion").Value))

                If asig_.Length > 0 Then
                    row.DefaultCellStyle.BackColor = Color.PaleGoldenrod
                End If

                If Not IsDBNull(row.Cells("f_anular").Value) Then
                    row.DefaultCellStyle.BackColor = Color.Red
                End If

                ' Only the identificador cell turns yellow when it is null; a cell style takes
                ' precedence over the row default, so it shows over any row color.
                If IsDBNull(row.Cells("identificador").Value) Then
                    row.Cells("identificador").Style.BackColor = Color.Yellow
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub


End Class
