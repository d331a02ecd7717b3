' A form that, on load, puts a header row of three label and combo box pairs into tlp_formacion
' and makes sure a working folder exists. The header builder asks nuevo_objeto for each control by
' a numeric kind code. The SQL for each combo is stored in its Tag. cargar_combobox then runs that
' SQL through consulta_datatable and binds the rows by their nombre and codigo columns.
' ObtenerControles is a separate helper that collects controls of one type from a whole control
' tree.
Imports MySqlConnector

Public Class Vehiculos
    ''' <summary>
    ''' Empty until Load runs, and after that it holds the folder path ending in a backslash.
    ''' </summary>
    Public _ruta_vehiculos As String = ""

    Private Sub Vehiculos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Tblp_encabezado As New TableLayoutPanel
        Dim Tblp_iveco As New TableLayoutPanel
        Dim Tblp_maxus As New TableLayoutPanel
        Dim Tblp_DFSK As New TableLayoutPanel
        'Barra encabezado
        Tblp_encabezado = añadir_tlp_formacion_barra_encabezado(tlp_formacion, 8, 1)
        tlp_formacion.Controls.Add(Tblp_encabezado, 0, 0)

        _ruta_vehiculos = crear_directorio("C:\Solvirel_SeleccionPersonal\Vehiculos")
    End Sub

    Private Function crear_directorio(ByVal ruta_borrador As String) As String
        If IO.Directory.Exists(ruta_borrador) = False Then IO.Directory.CreateDirectory(ruta_borrador)
        ' The trailing backslash lets callers append a file name directly.
        Return ruta_borrador & "\"
    End Function

    Public Function añadir_tlp_formacion_barra_encabezado(obj As TableLayoutPanel, col As Integer, fila As Integer) As TableLayoutPanel
        Dim Tlp_nou As New TableLayoutPanel()
        Tlp_nou.Location = New Point(1, 1)
        Tlp_nou.Name = obj.Name & "_encabezado"
        Tlp_nou.ColumnCount = col
        Tlp_nou.RowCount = fila
        Tlp_nou.AutoSize = True
        Tlp_nou.AutoSizeMode = AutoSizeMode.GrowAndShrink

        'Creamos las columnas y filas predeterminadas
        For j = 0 To Tlp_nou.ColumnCount - 1
            ' Percent styles act as relative weights. With 8 columns, columns 3 and 5 get 2/10 =
            ' 0.2 and the rest get 1/8 = 0.125. That totals 1.15, so columns 3 and 5 take about
            ' 17.4% each and the others about 10.9%.
            If j = 3 Or j = 5 Then
                Tlp_nou.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 2 / (Tlp_nou.ColumnCount + 2)))
            Else
                Tlp_nou.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / Tlp_nou.ColumnCount))
            End If

        Next
        For j = 0 To Tlp_nou.RowCount - 1
            ' With one row, that row gets the whole height.
            Tlp_nou.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / Tlp_nou.RowCount))
        Next
        Tlp_nou.Dock = DockStyle.Fill

        'Ponemos el contenido que sea
        'Creamos los objetos que ns hagan falta
        Dim lb_asunto, lb_proceso, lb_cliente As New Label
        'Asunto
        lb_asunto = nuevo_objeto(4, "lb_asunto", "Asunto", "")
        lb_proceso = nuevo_objeto(4, "lb_proceso", "Proceso Sel", "")
        lb_cliente = nuevo_objeto(4, "lb_cliente", "Cliente", "")

        Dim cb_asunto, cb_proceso, cb_cliente As New ComboBox
        ' The Tag carries the query that cargar_combobox runs next. Each query must alias its
        ' columns as nombre and codigo, because the binding looks up those names.
        cb_asunto = nuevo_objeto(1, "cb_asunto", "", "SELECT asunto AS nombre, id_asunto AS codigo FROM asuntos WHERE estado_asunto_libro ='Abierto' or estado_asunto_libro ='Gastos Delegación' or estado_asunto_libro='Gastos Generales'")
        cargar_combobox(cb_asunto, cb_asunto.Tag)

        cb_proceso = nuevo_objeto(1, "cb_proceso", "", "SELECT cod_proceso_seleccion as nombre, id_proceso_seleccion as codigo FROM cptcn_proceso_seleccion WHERE f_eliminar IS NULL")
        cargar_combobox(cb_proceso, cb_proceso.Tag)

        cb_cliente = nuevo_objeto(1, "cb_cliente", "", "SELECT cliente as nombre, id_cliente as codigo FROM clientes")
        cargar_combobox(cb_cliente, cb_cliente.Tag)

        ' Only columns 0 to 5 are filled, so columns 6 and 7 stay empty.
        Tlp_nou.Controls.Add(lb_asunto, 0, 0)
        Tlp_nou.Controls.Add(cb_asunto, 1, 0)
        Tlp_nou.Controls.Add(lb_proceso, 2, 0)
        Tlp_nou.Controls.Add(cb_proceso, 3, 0)
        Tlp_nou.Controls.Add(lb_cliente, 4, 0)
        Tlp_nou.Controls.Add(cb_cliente, 5, 0)

        Return Tlp_nou

    End Function

    ''' <summary>
    ''' No return type is declared, so the result is Object. A code outside 1 to 7 reaches the end
    ''' and returns Nothing.
    ''' </summary>
    Private Function nuevo_objeto(id_cuadro_herramienta As Integer, nombre As String, texto As String, tag As String)
        '1-> Combobox
        '2-> TextBox
        '3-> DateTimePicker
        '4-> Label
        '5-> Button
        '6-> Checkbox
        '7-> Barra de herramientas
        If id_cuadro_herramienta = 1 Then
            Dim cbox As New ComboBox
            cbox.Name = nombre
            cbox.Dock = DockStyle.Fill
            cbox.Margin = New System.Windows.Forms.Padding(1)
            cbox.DropDownStyle = ComboBoxStyle.DropDown
            cbox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cbox.AutoCompleteSource = AutoCompleteSource.ListItems
            cbox.SelectedText = 0
            cbox.Tag = tag
            Return cbox

        ElseIf id_cuadro_herramienta = 2 Then
            Dim txt_box As New TextBox
            txt_box.Name = nombre
            txt_box.Text = texto
            txt_box.TextAlign = HorizontalAlignment.Center
            txt_box.Dock = DockStyle.Fill
            txt_box.Margin = New System.Windows.Forms.Padding(1)
            txt_box.Multiline = False
            txt_box.Tag = tag
            Return txt_box

        ElseIf id_cuadro_herramienta = 3 Then
            Dim txt_box As New DateTimePicker

            txt_box.Name = nombre
            txt_box.Format = DateTimePickerFormat.Short
            txt_box.Dock = DockStyle.Fill
            txt_box.Tag = tag
            Return txt_box

        ElseIf id_cuadro_herramienta = 4 Then
            Dim txt_lb As New Label
            txt_lb.Name = nombre
            txt_lb.Text = texto
            txt_lb.Dock = DockStyle.Fill
            txt_lb.Margin = New System.Windows.Forms.Padding(1)
            txt_lb.TextAlign = ContentAlignment.MiddleCenter
            txt_lb.Tag = tag
            Return txt_lb
        ElseIf id_cuadro_herramienta = 5 Then
            Dim boton As New Button
            boton.Name = nombre
            boton.Text = texto
            boton.Tag = tag
            boton.Dock = DockStyle.Fill
            boton.Margin = New System.Windows.Forms.Padding(1)
            boton.FlatStyle = FlatStyle.Flat
            boton.FlatAppearance.MouseOverBackColor = Color.PaleGreen
            boton.FlatAppearance.BorderSize = 1
            boton.FlatAppearance.BorderColor = Color.DarkGray
            boton.BackColor = Color.Transparent
            boton.TextAlign = ContentAlignment.MiddleCenter
            Return boton

        ElseIf id_cuadro_herramienta = 6 Then
            Dim chbox As New CheckBox
            chbox.Name = nombre
            chbox.Text = texto
            chbox.Dock = DockStyle.Fill
            chbox.Margin = New System.Windows.Forms.Padding(1)
            chbox.TextAlign = ContentAlignment.MiddleCenter
            chbox.Tag = tag
            chbox.Checked = False
            Return chbox

        ElseIf id_cuadro_herramienta = 7 Then
            Dim barra As New ToolStrip
            barra.Name = nombre
            barra.Dock = DockStyle.Fill
            barra.Margin = New System.Windows.Forms.Padding(1)
            barra.Tag = tag
            Return barra

        End If
    End Function

    Public Function cargar_combobox(ByVal cb As ComboBox, ByVal consulta As String)
        Dim dt As New DataTable
        dt = consulta_datatable(consulta)

        ' DataSource is set first, then the display and value columns are named. SelectedValue
        ' therefore yields codigo while the list shows nombre.
        cb.DataSource = dt
        cb.DisplayMember = "nombre"
        cb.ValueMember = "codigo"
        ' Clears the text shown after binding.
        cb.ResetText()
        cb.SelectedText = 0
    End Function

    ''' <summary>
    ''' Each call opens its own Conexion if it is not already open and closes it in Finally, even
    ''' when Fill throws. A query with no rows returns an empty table.
    ''' </summary>
    Public Function consulta_datatable(ByVal sql As String) As DataTable
        Dim tabla = New DataTable()
        Dim conn As Conexion = New Conexion
        If Not conn.isOpen Then conn.abrirConexion()
        Try
            Using da As New MySqlDataAdapter(sql, conn.conexion)
                tabla.Clear()
                da.Fill(tabla)
            End Using
        Finally
            conn.cerrarConexion()
        End Try
        Return tabla
    End Function

    ''' <summary>
    ''' Depth first: each matching control is added before the matches among its children. The
    ''' starting container itself is never included, so a ComboBox inside a TableLayoutPanel inside
    ''' the form is still found from the form.
    ''' </summary>
    Public Function ObtenerControles(Of T As Control)(contenedor As Control) As List(Of T)
        Dim lista As New List(Of T)
        For Each c As Control In contenedor.Controls
            If TypeOf c Is T Then lista.Add(DirectCast(c, T))
            lista.AddRange(ObtenerControles(Of T)(c))
        Next
        Return lista
    End Function

End Class
