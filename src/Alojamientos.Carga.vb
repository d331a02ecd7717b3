' Builds the accommodation booking screen when the form loads. It runs only if the user's
' permission list contains the form's name. It then creates four TableLayoutPanels and places them
' in tlp_alojamientos: a header with lookup combos and personnel buttons, a booking button bar, an
' employees panel and a paged hotel grid. Combo boxes are filled from database queries that skip
' soft-deleted rows (f_eliminar IS NULL). The load also makes sure a local folder exists and
' stores its path, ending in a backslash, in _ruta_alojamientos.
Imports System.IO
Partial Public Class Alojamientos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Everything after the permission check depends on _auth_id, id_asunto_ and id_cliente_
    ''' already being set on the form before Load fires.
    ''' </summary>
    Private Sub Hoteles_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim nombre_formulario As String = "Alojamientos"
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)


        '-------------------COMPORBACIÓN DE PERMISOS DE USUARIO -------------------------------------
        Dim panel_inicio As New Panel_Inicio
        ' Permissions are looked up for the logged-in user through Panel_Inicio and cached in
        ' _permisos_cptcn.
        _permisos_cptcn = panel_inicio.recuperar_permisos_cptcn(_auth_id)
        If Not _permisos_cptcn.Contains(nombre_formulario) Then
            MsgBox("No tiene acceso a " & nombre_formulario)
            ' Leaving here skips all layout and data loading, so the form opens empty and
            ' _ruta_alojamientos is never set.
            Exit Sub
        End If
        '-------------------------------------------------------------------------------------------

        tlp_encabezado = añadir_tlp_alojamientos_barra_encabezado(tlp_alojamientos, 10, 1)
        tlp_botonera = añadir_tlp_alojamientos_botonera(tlp_alojamientos, 10, 1)
        tlp_procesos = añadir_tlp_empleados(tlp_alojamientos, 2, 2)
        tlp_hoteles = añadir_tlp_hoteles(tlp_alojamientos, 2, 2)


        ' Header and button bar share row 0 (columns 0 and 1), the employees panel goes in row 1
        ' and the hotel panel in row 2.
        tlp_alojamientos.Controls.Add(tlp_botonera, 1, 0)
        tlp_alojamientos.Controls.Add(tlp_encabezado, 0, 0)

        tlp_alojamientos.Controls.Add(tlp_procesos, 0, 1)
        tlp_alojamientos.Controls.Add(tlp_hoteles, 0, 2)

        ' CInt forces _auth_id to a number before it is joined into the SQL text, so a non-numeric
        ' value throws here instead of reaching the query.
        tbGestionado_por.Text = consulta_string("SELECT nombre_completo FROM empleados WHERE cod_empleado = " & CInt(_auth_id), "nombre_completo")

        Dim dt_regimen As New DataTable
        ' Only regimes without a deletion date are listed, so soft-deleted regimes cannot be
        ' chosen for new bookings.
        dt_regimen = consulta_datatable("SELECT cod_regimen_alojamiento, id_regimen_alojamiento FROM cptcn_regimenes_alojamiento WHERE f_eliminar IS NULL;")
        cargar_combobox(cb_regimen, dt_regimen, "cod_regimen_alojamiento", "id_regimen_alojamiento")
        Dim dt_canal_reserva As New DataTable
        dt_canal_reserva = consulta_datatable("SELECT cod_canal_reserva, id_canal_reserva FROM cptcn_canales_reserva WHERE f_eliminar IS NULL;")
        cargar_combobox(cb_canal_reserva, dt_canal_reserva, "cod_canal_reserva", "id_canal_reserva")

        ' This overload takes the SQL directly; the codigo and nombre aliases give it the column
        ' names it reads.
        cargar_combobox(cbh_provincia, "SELECT cod_prov as codigo, provincia as nombre FROM provincias2")


        _ruta_alojamientos = crear_directorio("C:\Solvirel_SeleccionPersonal\Alojamientos")


    End Sub


    ''' <summary>
    ''' CreateDirectory also builds any missing parent folders. The trailing backslash added on
    ''' return lets callers append a file name directly.
    ''' </summary>
    Private Function crear_directorio(ruta As String) As String
        If Not Directory.Exists(ruta) Then
            Directory.CreateDirectory(ruta)
        End If

        Return ruta & "\"
    End Function


    Public Function añadir_tlp_alojamientos_barra_encabezado(obj As TableLayoutPanel, col As Integer, fila As Integer) As TableLayoutPanel
        Dim tlp_encabezado As New TableLayoutPanel
        tlp_encabezado.Location = New Point(1, 1)
        tlp_encabezado.Name = obj.Name & "_encabezado"

        tlp_encabezado.ColumnCount = col
        tlp_encabezado.RowCount = fila
        tlp_encabezado.AutoSize = True
        tlp_encabezado.AutoSizeMode = AutoSizeMode.GrowAndShrink


        For i = 0 To tlp_encabezado.ColumnCount - 1
            ' Columns 3 and 5 get a larger weight. With 10 columns they receive 2/12 ≈ 0.167 while
            ' the rest receive 1/10 = 0.1, so these two cells are about two thirds wider. Percent
            ' styles act as relative weights, so the total need not be 1.
            If i = 3 Or i = 5 Then
                tlp_encabezado.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 2 / (tlp_encabezado.ColumnCount + 2)))
            Else
                tlp_encabezado.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp_encabezado.ColumnCount))
            End If
        Next

        For i = 0 To tlp_encabezado.RowCount - 1
            ' With one row this is a single 1/1 = 100% row.
            tlp_encabezado.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp_encabezado.RowCount))
        Next

        tlp_encabezado.Dock = DockStyle.Fill

        Dim lb_asunto As New Label
        Dim lb_proceso As New Label
        Dim lb_cliente As New Label


        ' The Label instances created above are discarded and replaced by the controls that
        ' nuevo_objeto returns.
        lb_asunto = nuevo_objeto(4, "lb_asunto", "Asunto", "")
        lb_proceso = nuevo_objeto(4, "lb_proceso", "Proceso Sel", "")
        lb_cliente = nuevo_objeto(4, "lb_cliente", "Cliente", "")

        Dim cb_asunto As New ComboBox
        Dim cb_proceso As New ComboBox
        Dim cb_cliente As New ComboBox


        ' The SQL is kept in the combo's Tag and then passed to cargar_combobox. Only matters
        ' whose book status is Abierto, Gastos Delegación or Gastos Generales are offered.
        cb_asunto = nuevo_objeto(1, "cb_asunto", "", "SELECT asunto AS nombre, id_asunto AS codigo FROM asuntos WHERE estado_asunto_libro ='Abierto' or estado_asunto_libro ='Gastos Delegación' or estado_asunto_libro='Gastos Generales'")
        cargar_combobox(cb_asunto, cb_asunto.Tag)

        cb_proceso = nuevo_objeto(1, "cb_proceso", "", "SELECT cod_proceso_seleccion as nombre, id_proceso_seleccion as codigo FROM cptcn_proceso_seleccion WHERE f_eliminar IS NULL")
        cargar_combobox(cb_proceso, cb_proceso.Tag)

        cb_cliente = nuevo_objeto(1, "cb_cliente", "", "SELECT cliente as nombre, id_cliente as codigo FROM clientes")
        cargar_combobox(cb_cliente, cb_cliente.Tag)

        tlp_encabezado.Controls.Add(lb_asunto, 0, 0)
        tlp_encabezado.Controls.Add(cb_asunto, 1, 0)
        tlp_encabezado.Controls.Add(lb_proceso, 2, 0)
        tlp_encabezado.Controls.Add(cb_proceso, 3, 0)
        tlp_encabezado.Controls.Add(lb_cliente, 4, 0)
        tlp_encabezado.Controls.Add(cb_cliente, 5, 0)


        Dim bt_personal As New Button
        ' Each of the four personnel buttons overwrites its Tag with a distinct value from 1 to 4,
        ' and all four share the cambiar_grid_personal handler.
        bt_personal = nuevo_objeto(5, "bt_personal", "Empl Alta", 1)
        bt_personal.Tag = 1
        AddHandler bt_personal.Click, AddressOf cambiar_grid_personal
        tlp_encabezado.Controls.Add(bt_personal, 6, 0)

        Dim bt_pers_proceso As New Button
        bt_pers_proceso = nuevo_objeto(5, "bt_pers_proceso", "Listado Compl", 1)
        bt_pers_proceso.Tag = 2
        AddHandler bt_pers_proceso.Click, AddressOf cambiar_grid_personal
        tlp_encabezado.Controls.Add(bt_pers_proceso, 7, 0)

        Dim bt_directivos As New Button
        bt_directivos = nuevo_objeto(5, "bt_directivos", "Directivos", 1)
        bt_directivos.Tag = 3
        AddHandler bt_directivos.Click, AddressOf cambiar_grid_personal
        tlp_encabezado.Controls.Add(bt_directivos, 8, 0)

        Dim bt_empleados_portugal As New Button
        bt_empleados_portugal = nuevo_objeto(5, "bt_empleados_portugal", "Empl Portugal", 1)
        bt_empleados_portugal.Tag = 4
        AddHandler bt_empleados_portugal.Click, AddressOf cambiar_grid_personal
        tlp_encabezado.Controls.Add(bt_empleados_portugal, 9, 0)



        Return tlp_encabezado
    End Function

    Public Function añadir_tlp_alojamientos_botonera(obj As TableLayoutPanel, col As Integer, fila As Integer) As TableLayoutPanel
        Dim tlp_botonera As New TableLayoutPanel
        tlp_botonera.Location = New Point(1, 1)
        tlp_botonera.Name = obj.Name & "_botonera"

        tlp_botonera.ColumnCount = col
        tlp_botonera.RowCount = fila
        tlp_botonera.AutoSize = True
        tlp_botonera.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i = 0 To tlp_botonera.ColumnCount - 1
            tlp_botonera.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp_botonera.ColumnCount))
        Next

        For i = 0 To tlp_botonera.RowCount - 1
            tlp_botonera.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp_botonera.RowCount))
        Next

        tlp_botonera.Dock = DockStyle.Fill


        Dim bt_multiple As New Button
        ' The three booking buttons share seleccionar_alojamiento_multiple and get no
        ' distinguishing Tag, so only the sender's name or text tells them apart.
        bt_multiple = nuevo_objeto(5, "bt_multiple", "Reserva Multiple", 0)
        AddHandler bt_multiple.Click, AddressOf seleccionar_alojamiento_multiple
        tlp_botonera.Controls.Add(bt_multiple, 0, 0)

        Dim bt_compartido As New Button
        bt_compartido = nuevo_objeto(5, "bt_compartido", "Aloj. Compartido", 0)
        AddHandler bt_compartido.Click, AddressOf seleccionar_alojamiento_multiple
        tlp_botonera.Controls.Add(bt_compartido, 1, 0)

        Dim bt_individual As New Button
        bt_individual = nuevo_objeto(5, "bt_individual", "Individual", 0)
        AddHandler bt_individual.Click, AddressOf seleccionar_alojamiento_multiple
        tlp_botonera.Controls.Add(bt_individual, 2, 0)


        ' The PDF viewer panel is built with the same matter, user and client ids and fills the
        ' fourth cell of the button bar.
        Dim _vista As New Clase_VisorPDF(id_asunto_, _auth_id, id_cliente_)
        Dim tlp_botones_vista As New TableLayoutPanel
        tlp_botones_vista = _vista.botonera_Pdf(2)
        tlp_botonera.Controls.Add(tlp_botones_vista, 3, 0)

        Return tlp_botonera

    End Function


    Public Function añadir_tlp_hoteles(obj As TableLayoutPanel, col As Integer, fila As Integer) As TableLayoutPanel
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tlp_hoteles As New TableLayoutPanel
        tlp_hoteles.Location = New Point(1, 1)
        tlp_hoteles.Name = obj.Name & "_hoteles"

        tlp_hoteles.ColumnCount = col
        tlp_hoteles.RowCount = fila
        tlp_hoteles.AutoSize = True
        tlp_hoteles.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i = 0 To tlp_hoteles.ColumnCount - 1
            If i = 0 Then
                ' Column 0 gets 0.9 against 0.1 for column 1, so the title takes most of the width
                ' and Configurar sits in a narrow right-hand cell.
                tlp_hoteles.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.9))
            Else
                tlp_hoteles.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.1))
            End If
        Next

        For i = 0 To tlp_hoteles.RowCount - 1
            If i = 0 Then
                ' Row 0 (title and button) gets 0.2 against 0.8 for row 1 (the grid).
                tlp_hoteles.RowStyles.Add(New RowStyle(SizeType.Percent, 0.2))
            Else
                tlp_hoteles.RowStyles.Add(New RowStyle(SizeType.Percent, 0.8))
            End If
        Next

        tlp_hoteles.Dock = DockStyle.Fill

        Dim sql_hoteles As String = "SELECT id_hotel, cod_hotel, direccion, poblacion, codigo_postal, provincia, comunidad_autonoma, pais, destino, e_mail, telefono, contacto, observaciones, coordenadas " & vbCrLf &
                                    "FROM cptcn_hoteles WHERE f_eliminar IS NULL ORDER BY cod_hotel ASC"

        ' Hotels are loaded once, when the panel is built; rows added later will not appear until
        ' the panel is rebuilt.
        Dim dgv_hoteles As New dgv_paginado(consulta_datatable(sql_hoteles), 5, 0)
        dgv_hoteles.Dock = DockStyle.Fill
        dgv_hoteles.Location = New Point(1, 1)

        ' The paged control wraps its DataGridView inside TableLayoutPanels. This loop searches
        ' exactly one level into each of those panels and applies formato_dtg to every grid it
        ' finds.
        For Each ctr_dgv As Control In dgv_hoteles.Controls
            If TypeOf ctr_dgv Is TableLayoutPanel Then
                Dim ctr_tlp As TableLayoutPanel = ctr_dgv
                For Each ctr As Control In ctr_tlp.Controls
                    If TypeOf ctr Is DataGridView Then
                        Dim dtg1 As DataGridView = ctr
                        formato_dtg(2, dtg1)
                    End If
                Next
            End If
        Next

        ' The grid sits in row 1 and spans both columns, so it uses the full width under the title
        ' and button.
        tlp_hoteles.Controls.Add(dgv_hoteles, 0, 1)
        tlp_hoteles.SetColumnSpan(dgv_hoteles, 2)


        Dim bt_configurar As New Button
        bt_configurar = nuevo_objeto(5, "configurar", "Configurar", "")
        AddHandler bt_configurar.Click, AddressOf configurar_hoteles
        tlp_hoteles.Controls.Add(bt_configurar, 1, 0)

        Dim bt_titulo As New Button
        ' bt_titulo has no click handler; it serves only as the heading in cell (0,0).
        bt_titulo = nuevo_objeto(5, "bt_titulo", "Hoteles y alojamientos disponibles", "")
        tlp_hoteles.Controls.Add(bt_titulo, 0, 0)


        Return tlp_hoteles


    End Function


End Class
