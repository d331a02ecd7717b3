Public Class Cierre_mensual
    Public _auth_id As String
    Public _permisos As ArrayList
    Public _permisos_cptcn As ArrayList
    Public id_asunto_ As Integer
    Public id_cliente_ As Integer
    Public _ruta_cierre_mensual As String = ""

    Private Sub Cierre_mensual_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Permisos
        Dim title_per As String = "Cierre_mensual"

        Dim permisos As New Panel_Inicio
        _permisos_cptcn = permisos.recuperar_permisos_cptcn(_auth_id)
        ' Without the permission the method leaves before the layout is built, so the form stays
        ' empty and the directory is not created.
        If Not _permisos_cptcn.Contains(title_per) Then
            MsgBox("No tiene acceso a " & title_per)
            Exit Sub
        End If

        'Creo un tlp fila inicial para opciones de desplazamientos cerrados
        Dim tlp_opciones_desplazados_encabezado As New TableLayoutPanel
        tlp_opciones_desplazados_encabezado = añadir_tlp_opciones_desplazados_encabezado(10, 1)
        ' The header buttons sit in column 1 of row 0. The date picker goes in column 0, and the
        ' grid later fills row 1 across both columns.
        tlp_cierre_mensual.Controls.Add(tlp_opciones_desplazados_encabezado, 1, 0)

        'Creo un tlp para buscador de fechas
        Dim tlp_datetimepicker As New TableLayoutPanel
        tlp_datetimepicker = añadir_tlp_datetimepicker(1, 1)
        tlp_cierre_mensual.Controls.Add(tlp_datetimepicker, 0, 0)


        'Compruebo que exista el directorio donde se guardan las puntuaciones
        _ruta_cierre_mensual = crear_directorio("C:\Solvirel_SeleccionPersonal\Puntuaciones")

    End Sub

    Private Function crear_directorio(ruta As String) As String
        ' CreateDirectory also creates any missing parent folders in the path.
        If Not IO.Directory.Exists(ruta) Then
            IO.Directory.CreateDirectory(ruta)
        End If
        ' The trailing backslash lets callers append a file name directly.
        Return ruta & "\"
    End Function

    Function añadir_tlp_datetimepicker(ByVal col As Integer, ByVal fila As Integer) As TableLayoutPanel

        Dim tlp_crear_dtp_firmantes As New TableLayoutPanel

        tlp_crear_dtp_firmantes.Location = New System.Drawing.Point(1, 1)
        tlp_crear_dtp_firmantes.Name = "tlp_datetimepicker"

        tlp_crear_dtp_firmantes.ColumnCount = col
        tlp_crear_dtp_firmantes.RowCount = fila
        tlp_crear_dtp_firmantes.AutoSize = True
        tlp_crear_dtp_firmantes.AutoSizeMode = AutoSizeMode.GrowAndShrink

        'Damos estilo a las filas y columnas
        For i As Integer = 0 To tlp_crear_dtp_firmantes.ColumnCount - 1
            ' Every column gets the same weight, 1/col. With col = 10 each column is 0.1, and the
            ' ten columns share the width equally.
            tlp_crear_dtp_firmantes.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp_crear_dtp_firmantes.ColumnCount))
        Next

        For i As Integer = 0 To tlp_crear_dtp_firmantes.RowCount - 1
            tlp_crear_dtp_firmantes.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp_crear_dtp_firmantes.RowCount))
        Next

        tlp_crear_dtp_firmantes.Dock = DockStyle.Fill


        Dim dtp_filtro_mensual As New DateTimePicker
        ' Type 3 returns a DateTimePicker, which replaces the one created on the line above.
        dtp_filtro_mensual = nuevo_objeto(3, "dtp_filtro_mensual", "", 5)
        ' The listing is built only from this handler. Load does not call it, so no grid shows
        ' until the date changes (ValueChanged: Mono's picker raises no TextChanged).
        AddHandler dtp_filtro_mensual.ValueChanged, AddressOf filtro_mensual_listado_reservas
        tlp_crear_dtp_firmantes.Controls.Add(dtp_filtro_mensual, 0, 0)

        Return tlp_crear_dtp_firmantes

    End Function

    ''' <summary>
    ''' This search is depth first, and each control comes before its own descendants. Callers that
    ''' keep the last match therefore get the deepest and latest-added one.
    ''' </summary>
    Function ObtenerControles(Of T As Control)(contenedor As Control) As List(Of T)
        Dim controles As New List(Of T)()

        For Each control As Control In contenedor.Controls

            If TypeOf control Is T Then
                controles.Add(control)
            End If

            controles.AddRange(ObtenerControles(Of T)(control))
        Next

        Return controles
    End Function

    Function añadir_tlp_opciones_desplazados_encabezado(ByVal col As Integer, ByVal fila As Integer) As TableLayoutPanel

        Dim tlp_opciones_desplazados_encabezado As New TableLayoutPanel

        tlp_opciones_desplazados_encabezado.Location = New System.Drawing.Point(1, 1)
        tlp_opciones_desplazados_encabezado.Name = "tlp_desplazados_mensuales"

        tlp_opciones_desplazados_encabezado.ColumnCount = col
        tlp_opciones_desplazados_encabezado.RowCount = fila
        tlp_opciones_desplazados_encabezado.AutoSize = True
        tlp_opciones_desplazados_encabezado.AutoSizeMode = AutoSizeMode.GrowAndShrink


        'Damos estilo a las filas y columnas
        For i As Integer = 0 To tlp_opciones_desplazados_encabezado.ColumnCount - 1
            tlp_opciones_desplazados_encabezado.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp_opciones_desplazados_encabezado.ColumnCount))
        Next

        For i As Integer = 0 To tlp_opciones_desplazados_encabezado.RowCount - 1
            tlp_opciones_desplazados_encabezado.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp_opciones_desplazados_encabezado.RowCount))
        Next

        tlp_opciones_desplazados_encabezado.Dock = DockStyle.Fill

        'Ahora creo buscadores, añado funcionalidad y los añado al tablero

        'ToolTip para los botones
        Dim toolTip3 As New ToolTip()
        ' creo los botones c
        Dim bt_define_locomocion As New Button
        '
        'propiedades del control button c
        '
        Dim resource As String
        resource = "locomotora"
        ' The Tag doubles as the option code that the click handlers read: 0 is travel and 4 is
        ' meals in bt_opciones, and 1, 2 and 3 go to the options form. The tag parameter is a
        ' String, so the Tag holds text such as "0".
        bt_define_locomocion = nuevo_objeto(5, "bt_locomocion", "", 0)
        bt_define_locomocion.BackgroundImage = My.Resources.ResourceManager.GetObject(resource)
        bt_define_locomocion.BackgroundImageLayout = ImageLayout.Zoom
        bt_define_locomocion.TextImageRelation = TextImageRelation.ImageAboveText

        toolTip3.SetToolTip(bt_define_locomocion, "Añadir locomoción a los empleados seleccionados")
        'cuadro de estado asociado al clic
        AddHandler bt_define_locomocion.Click, AddressOf bt_opciones
        'añado boton c
        tlp_opciones_desplazados_encabezado.Controls.Add(bt_define_locomocion, 0, 0)


        ' creo los botones c
        Dim bt_origen As New Button
        '
        'propiedades del control button c
        '
        resource = "origen1"
        bt_origen = nuevo_objeto(5, "bt_origen", "", 1)
        bt_origen.BackgroundImage = My.Resources.ResourceManager.GetObject(resource)
        bt_origen.BackgroundImageLayout = ImageLayout.Zoom
        bt_origen.TextImageRelation = TextImageRelation.ImageAboveText

        toolTip3.SetToolTip(bt_origen, "Abre un formulario para indicar el origen del desplazamiento a obra a los empleados seleccionados")
        'cuadro de estado asociado al clic
        AddHandler bt_origen.Click, AddressOf form_opciones_cierre_desplazamientos
        'añado boton c
        tlp_opciones_desplazados_encabezado.Controls.Add(bt_origen, 1, 0)


        ' creo los botones c
        Dim bt_salarios As New Button
        '
        'propiedades del control button c
        '
        resource = "salario"
        bt_salarios = nuevo_objeto(5, "bt_salarios", "", 2)
        bt_salarios.BackgroundImage = My.Resources.ResourceManager.GetObject(resource)
        bt_salarios.BackgroundImageLayout = ImageLayout.Zoom
        bt_salarios.TextImageRelation = TextImageRelation.ImageAboveText

        toolTip3.SetToolTip(bt_salarios, "Abre un formulario para indicar el salario para la obra seleccionada a los empleados seleccionados")
        'cuadro de estado asociado al clic
        AddHandler bt_salarios.Click, AddressOf form_opciones_cierre_desplazamientos
        'añado boton c
        tlp_opciones_desplazados_encabezado.Controls.Add(bt_salarios, 2, 0)


        ' creo los botones c
        Dim bt_notas As New Button
        '
        'propiedades del control button c
        '
        resource = "notas"
        ' Handlers tell the buttons apart by Tag, not by Name.
        bt_notas = nuevo_objeto(5, "bt_dietas", "", 3)
        bt_notas.BackgroundImage = My.Resources.ResourceManager.GetObject(resource)
        bt_notas.BackgroundImageLayout = ImageLayout.Zoom
        bt_notas.TextImageRelation = TextImageRelation.ImageAboveText

        toolTip3.SetToolTip(bt_notas, "Abre un formulario para indicar aclaraciones sobre el desplazamiento a obra a los empleados seleccionados")
        'cuadro de estado asociado al clic
        AddHandler bt_notas.Click, AddressOf form_opciones_cierre_desplazamientos
        'añado boton c
        tlp_opciones_desplazados_encabezado.Controls.Add(bt_notas, 3, 0)


        ' creo los botones c
        Dim bt_dietas As New Button
        '
        'propiedades del control button c
        '
        resource = "dietas2"
        bt_dietas = nuevo_objeto(5, "bt_dietas", "", 4)
        bt_dietas.BackgroundImage = My.Resources.ResourceManager.GetObject(resource)
        bt_dietas.BackgroundImageLayout = ImageLayout.Zoom
        bt_dietas.TextImageRelation = TextImageRelation.ImageAboveText

        toolTip3.SetToolTip(bt_dietas, "Añadir dietas a los empleados seleccionados")
        'cuadro de estado asociado al clic
        AddHandler bt_dietas.Click, AddressOf bt_opciones
        'añado boton c
        tlp_opciones_desplazados_encabezado.Controls.Add(bt_dietas, 4, 0)

        ' creo los botones c
        Dim bt_excel As New Button
        '
        'propiedades del control button c
        '
        resource = "excel"
        bt_excel = nuevo_objeto(5, "bt_excel", "", 5)
        bt_excel.BackgroundImage = My.Resources.ResourceManager.GetObject(resource)
        bt_excel.BackgroundImageLayout = ImageLayout.Zoom
        bt_excel.TextImageRelation = TextImageRelation.ImageAboveText

        'añado boton c
        tlp_opciones_desplazados_encabezado.Controls.Add(bt_excel, 5, 0)


        Return tlp_opciones_desplazados_encabezado

    End Function

    ''' <summary>
    ''' This returns Nothing for any id outside 1 to 7. Callers assign the result to typed
    ''' variables, so the id must match the expected control type.
    ''' </summary>
    Private Function nuevo_objeto(ByVal id_cuadro_herramienta As Integer, ByVal nombre As String, ByVal texto As String, ByVal tag As String) As Object
        Dim obj As Object = Nothing
        If id_cuadro_herramienta = 1 Then
            'combobox
            Dim obj_box As New ComboBox

            obj_box.Name = nombre
            obj_box.Dock = DockStyle.Fill
            obj_box.Margin = New System.Windows.Forms.Padding(1)
            obj_box.DropDownStyle = ComboBoxStyle.DropDown
            obj_box.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            obj_box.AutoCompleteSource = AutoCompleteSource.ListItems
            obj_box.SelectedText = 0
            obj_box.Tag = tag

            obj = obj_box

        ElseIf id_cuadro_herramienta = 2 Then
            'textbox
            Dim obj_box As New TextBox

            obj_box.Name = nombre
            obj_box.Text = texto
            obj_box.TextAlign = HorizontalAlignment.Center
            obj_box.Dock = DockStyle.Fill
            obj_box.Margin = New System.Windows.Forms.Padding(1)
            obj_box.Multiline = False
            obj_box.Tag = tag

            obj = obj_box
        ElseIf id_cuadro_herramienta = 3 Then
            'datetimepicker
            Dim obj_box As New DateTimePicker

            obj_box.Name = nombre
            obj_box.Format = DateTimePickerFormat.Short
            obj_box.Dock = DockStyle.Fill
            obj_box.Tag = tag

            obj = obj_box

        ElseIf id_cuadro_herramienta = 4 Then
            'Plantilla Label editable
            'label
            Dim obj_box As New Label

            obj_box.Name = nombre
            obj_box.Text = texto
            obj_box.Dock = DockStyle.Fill
            obj_box.Margin = New System.Windows.Forms.Padding(1)
            obj_box.TextAlign = Drawing.ContentAlignment.MiddleCenter
            obj_box.Tag = tag

            obj = obj_box

        ElseIf id_cuadro_herramienta = 5 Then
            'Plantilla button
            'button
            Dim obj_box As New Button

            obj_box.Name = nombre
            obj_box.Text = texto
            obj_box.Tag = tag
            obj_box.Dock = DockStyle.Fill
            obj_box.Margin = New System.Windows.Forms.Padding(1)

            obj_box.FlatStyle = FlatStyle.Flat
            obj_box.FlatAppearance.MouseOverBackColor = Color.PaleGreen
            obj_box.FlatAppearance.BorderSize = 1
            obj_box.FlatAppearance.BorderColor = Color.DarkGray

            obj_box.BackColor = Color.Transparent
            obj_box.TextAlign = Drawing.ContentAlignment.MiddleCenter

            obj = obj_box

        ElseIf id_cuadro_herramienta = 6 Then
            'checkbox
            Dim obj_box As New CheckBox

            obj_box.Name = nombre
            obj_box.Text = texto
            obj_box.Dock = DockStyle.Fill
            obj_box.Margin = New System.Windows.Forms.Padding(1)
            obj_box.TextAlign = Drawing.ContentAlignment.MiddleCenter
            obj_box.Tag = tag
            obj_box.Checked = False
            obj = obj_box

        ElseIf id_cuadro_herramienta = 7 Then

            'barra de herramientas
            Dim obj_box As New ToolStrip

            obj_box.Name = nombre
            obj_box.Dock = DockStyle.Fill
            obj_box.Margin = New System.Windows.Forms.Padding(1)
            obj_box.Tag = tag

            obj = obj_box
        End If

        Return obj

    End Function

    Sub filtro_mensual_listado_reservas(sender As DateTimePicker, e As System.EventArgs)

        'Instancio consultas
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        'Instancio mi datatable que almacenara los datos que me retornen en la consulta
        Dim dt As New DataTable
        'Instancio mi control sender enviado por parametro
        Dim dtp As New DateTimePicker
        dtp = sender

        'Obtenemos mes y año del control datetimepicker usando la clase DateAndTime
        Dim mes_int As Integer = DateAndTime.Month(dtp.Value)
        Dim year_int As Integer = DateAndTime.Year(dtp.Value)

        dt = consultas.GetEmpleados_Cierre_Mensual_Desplazamientos(mes_int, year_int)

        'Instancio mi tablelayoutpanel que contiene mi datetimepicker
        Dim tlp As New TableLayoutPanel

        ' This relies on the nesting built in Load. The picker's parent is tlp_datetimepicker, and
        ' that panel's parent is tlp_cierre_mensual, which receives the grid.
        tlp = CType(dtp.Parent.Parent, TableLayoutPanel)

        'Aqui añadimos el control dgv consultado dinamico previamente eliminamos el control ya que el control se añade dinamicamente
        'es decir cada vez que cambia de opcion en el menu lateral se llama al evento de navegación del menu y en consecuencia
        'volveria a añadir el control dinamicamente, si no lo eliminamos nunca terminaria de cargar el menu y nos tumbaria el sentencia
        'Comentario personal, se podria abreviar en una linea pero me perdería para la revisión de codigo, mejor lineas extensas.

        For Each cont As Control In tlp.Controls
            ' Earlier grids are removed so that each date change leaves one listing in row 1.
            If TypeOf (cont) Is dgv_paginado Then
                tlp.Controls.Remove(cont)
            End If
        Next

        Dim dgv_listado_reservas As New dgv_paginado(dt, 5, 0)

        dgv_listado_reservas.Dock = DockStyle.Fill
        dgv_listado_reservas.Location = New System.Drawing.Point(1, 1)
        'Como btg es un objteo dgv_paginado que hereda de tablelayoutpanel y no un objeto directo para limpiar hay que encontrarlo llamando al metodo de manera recursiva
        For Each cont As Control In dgv_listado_reservas.Controls

            'Como no me ha dejado llamar directamente al tlp de mi objeto dgv_paginado, he cogido todos los objeto y trato de encontrar el tlp que
            'es al que tengo asignado el dtg y lo ejecuto si ese objeto esta en el objeto dgv_listado_reservas
            If TypeOf (cont) Is TableLayoutPanel Then
                'Captamos el cont con todo su contenido en el control cont_tlp, empiezo recorriendo desde el
                Dim cont_tlp As TableLayoutPanel = CType(cont, TableLayoutPanel)
                ' This searches only one level into the panels inside dgv_paginado. A DataGridView
                ' nested deeper is not formatted.
                For Each cont_dvg As Control In cont_tlp.Controls
                    'Si el tipo del control es un DataGridView pues ya tenemos encontrado nuestro objeto que queriamos para la manipulación de
                    'los datos dinamicos, entonces lo identifico en el control cont_dvg y se lo pasamos al control dtg que usaremos por defecto
                    If TypeOf (cont_dvg) Is DataGridView Then
                        'Aqui te sale el objeto buscado parcheado con el efecto rappido y que puedo manipular sus caracteristicas ya que
                        'previamente hemos llamado al evento formato_dtg que es el que lo va a modificar
                        Dim dtg As DataGridView = CType(cont_dvg, DataGridView)
                        ' The row-colour handler is hooked while the grid is still being prepared,
                        ' before it is added to the form.
                        formato_dtg(1, dtg)

                    End If
                Next
            End If

        Next

        ' Column 0, row 1 with a span of 2 makes the grid cover the full width below the header.
        tlp.Controls.Add(dgv_listado_reservas, 0, 1)
        tlp.SetColumnSpan(dgv_listado_reservas, 2)

    End Sub

    Sub formato_dtg(ByVal id_ As Integer, ByVal dtg As DataGridView)

        Select Case id_
            Case 1
                'Dcomo es dinamico aplico un efecto y estilo personalizado
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_solo_alternar_color_filas
        End Select
    End Sub

    Sub dgv_DataBindingComplete_solo_alternar_color_filas(sender As DataGridView, e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs)
        ' Any exception while styling is swallowed, and the grid keeps whatever style was already
        ' applied.
        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            For Each fila As DataGridViewRow In sender.Rows
                ' Only the last digit of the index is tested, so a row is gray when its index is
                ' even. For example, index 12 ends in "2" and is LightGray, while index 13 is
                ' WhiteSmoke.
                If "0,2,4,6,8".Contains(fila.Index.ToString.Substring(fila.Index.ToString.Length - 1, 1)) Then
                    fila.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    fila.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub

    Private Sub form_opciones_cierre_desplazamientos(sender As Object, e As EventArgs)

        Dim dgv As New DataGridView
        ' The last DataGridView found in tree order is used. If the tree holds none, the empty
        ' placeholder created above is what reaches the form.
        For Each cont As Control In ObtenerControles(Of DataGridView)(tlp_cierre_mensual)
            dgv = cont
        Next

        Dim dtp As New DateTimePicker
        For Each cont As Control In ObtenerControles(Of DateTimePicker)(tlp_cierre_mensual)
            dtp = cont
        Next

        Dim bt As New Button
        bt = CType(sender, Button)

        Dim opciones_cierre_desplazamientos As New Opciones_cierre_desplazamientos
        opciones_cierre_desplazamientos = New Opciones_cierre_desplazamientos
        ' The Tag is "1", "2" or "3" for the origin, salary and notes buttons.
        opciones_cierre_desplazamientos.opcion = bt.Tag
        opciones_cierre_desplazamientos._auth_id = _auth_id
        opciones_cierre_desplazamientos._permisos_cptcn = _permisos_cptcn

        opciones_cierre_desplazamientos.id_asunto_ = id_asunto_
        opciones_cierre_desplazamientos.id_cliente_ = id_cliente_

        opciones_cierre_desplazamientos.dgv = dgv
        opciones_cierre_desplazamientos.dtp = dtp

        ' Show is modeless, so this form stays usable while the options form is open. That form
        ' holds the same grid and picker.
        opciones_cierre_desplazamientos.Show()
        opciones_cierre_desplazamientos.Focus()

    End Sub

    Sub bt_opciones(sender As System.Windows.Forms.Button, e As System.EventArgs)
        Dim bt As New Button
        bt = sender

        ' The Tag text is converted back to Integer here: "0" selects travel and "4" selects
        ' meals.
        Dim opcion As Integer = bt.Tag

        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim dgv As New DataGridView
        ' When no grid has been loaded yet, the placeholder has no selected rows, so the check
        ' below stops with a message.
        For Each cont As Control In ObtenerControles(Of DataGridView)(tlp_cierre_mensual)
            dgv = cont
        Next

        Dim dtp As New DateTimePicker
        For Each cont As Control In ObtenerControles(Of DateTimePicker)(tlp_cierre_mensual)
            dtp = cont
        Next

        If dgv.SelectedRows.Count = 0 Then
            MsgBox("Seleccione los empleados a modificar")
            Exit Sub
        End If

        Dim id_reserva As Integer
        Dim dt_locomocion As String = "1"
        Dim dt_dieta As String = "1"

        Dim dt As New DataTable

        ' Each selected row gets its own update and its own confirmation message.
        For Each row In dgv.SelectedRows
            dt = New DataTable

            ' The grid must have a "Numero" column. Its value is used as the id_hotel_reserva key.
            id_reserva = dgv.Rows(row.Index).Cells("Numero").Value
            Dim id_controlador As Integer = id_reserva

            'Creo el datatable que subiré a la base de datos
            If opcion = 0 Then
                dt.Columns.Add("locomocion")
                dt.Columns.Add("e_crear")
                dt.Columns.Add("f_crear")

                ' The flag is stored as "1", together with the current user and the current time
                ' as the creator stamp.
                dt.Rows.Add(dt_locomocion, _auth_id, Now)
            ElseIf opcion = 4 Then
                dt.Columns.Add("dieta")
                dt.Columns.Add("e_crear")
                dt.Columns.Add("f_crear")

                dt.Rows.Add(dt_dieta, _auth_id, Now)
            End If

            consultas.update_insert_select_tabla(dt, "cptcn_hotel_reservas", "id_hotel_reserva", id_controlador)
            MsgBox("Se han modificado los datos indicados")
        Next

        'Recargo la lista del mes con lo que acabo de subir a la BD, tras la última fila
        filtro_mensual_listado_reservas(dtp, e)

    End Sub

End Class
