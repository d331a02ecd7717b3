''' <summary>
''' Builds a Windows Forms screen in code at load time for creating and editing course records,
''' browsing the course table, and listing the employees who hold a course or a generic set of
''' courses. Load checks the form's name against the user's permission list. It then fills
''' gb_datos_principales with the data-entry grid, gb_relacion_cursos with the course grid and
''' gb_botones with the action bar. The handlers later find those controls again by Name, so control
''' names are the contract between the builders and the handlers. The course query result is copied
''' into three shared tables (dt_copy, dt_filtrar, dt_original), which the text and validity filters
''' read and replace. Insert and update handlers turn the entry fields into a one-row DataTable
''' through datos_curso and then rebuild the course grid. The employee buttons replace whatever
''' panel sits in gb_otros_datos, and the Excel button exports that panel's grid.
''' </summary>
Public Class Configurador_cursos
    ''' <summary>
    ''' Identity of the signed-in user; this class never assigns it, so it must be set before Load.
    ''' It is passed to every ConsultasCaptador, stored as creator and editor in the rows
    ''' datos_curso builds, and concatenated unquoted into the log insert in excel_empleados_curso.
    ''' </summary>
    Public _auth_id As String
    ''' <summary>
    ''' _permisos is only handed to Formatos_dtg. _permisos_cptcn is filled in Load and is both the
    ''' gate for opening this screen and the list that boton_visible receives for each action
    ''' control.
    ''' </summary>
    Public _permisos, _permisos_cptcn As ArrayList
    ''' <summary>
    ''' Context ids passed unchanged to every ConsultasCaptador, Empleado and ArchivosExcel created
    ''' here; nothing in this class assigns them.
    ''' </summary>
    Public id_asunto_, id_cliente_ As Integer
    ''' <summary>
    ''' Export folder with a trailing backslash, set at the end of Load; it stays empty if Load
    ''' stops at the permission check.
    ''' </summary>
    Public _ruta_formacion As String = ""
    ''' <summary>
    ''' Full result of the last course query; both filters copy it back into dt_copy to undo a
    ''' filter.
    ''' </summary>
    Public dt_original As New DataTable
    ''' <summary>
    ''' Second copy of the same result that both filters select rows from, so each new filter starts
    ''' from the full table rather than narrowing the previous one.
    ''' </summary>
    Public dt_filtrar As New DataTable
    ''' <summary>
    ''' Working table: each filter overwrites it with its result and returns it for binding, and its
    ''' schema (through Clone) shapes the filtered tables.
    ''' </summary>
    Public dt_copy As New DataTable
    ''' <summary>
    ''' Builds the screen in a fixed order: permission check, data-entry area, course grid, action
    ''' bar, tooltips, export folder. Handlers created along the way look controls up by Name inside
    ''' gb_datos_principales, gb_relacion_cursos and gb_botones, so those containers must be filled
    ''' here before any handler can run.
    ''' </summary>
    Private Sub Configurador_cursos_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim formulario As String = "Configurador_cursos"
        Dim p As New Panel_Inicio
        ' Permissions are fetched on every load and kept in the field so that anadir_tlp_botones,
        ' which runs later in this method, can set each control's visibility from them.
        _permisos_cptcn = p.recuperar_permisos_cptcn(_auth_id)

        ' The form's own name must appear in the permission list; otherwise the user is told and
        ' Load returns early, leaving every group box empty and _ruta_formacion unset.
        If _permisos_cptcn.Contains(formulario) = False Then
            MsgBox("No tiene acceso a " & formulario)
            Exit Sub
        End If

        Dim tlp_datos_principales As New TableLayoutPanel
        ' 10 columns by 8 rows; the placements in anadir_tlp_datos_principales use column indexes
        ' 0 to 9 and row indexes 0 to 7 and assume exactly this size.
        tlp_datos_principales = anadir_tlp_datos_principales(10, 8) 'Columnas, filas
        gb_datos_principales.Controls.Add(tlp_datos_principales)
        ' Arial 10 is set on the direct children of each group box returned for the data area;
        ' where that child is a layout panel, its own children inherit the font through the
        ' ambient Font property unless they set one themselves.
        For Each groupbox As GroupBox In c.ObtenerControles(Of GroupBox)(gb_datos_principales)
            Dim gb As New GroupBox
            gb = groupbox
            For Each control As Control In gb.Controls
                control.Font = New Font("arial", 10, FontStyle.Regular)
            Next
        Next

        ' gb_relacion_cursos
        Dim dgv As New DataGridView
        ' The same query text is used for every reload of the grid after an insert or update, so
        ' the columns the filters search always match these.
        Dim consulta_cur = consulta_cursos()

        ' dgv_relacion_cursos also resets dt_copy, dt_filtrar and dt_original from the fresh
        ' result, so this first call is what makes the search and validity filters usable.
        dgv = dgv_relacion_cursos(consulta_cur)
        gb_relacion_cursos.Controls.Add(dgv)

        Dim tlp_botones As New TableLayoutPanel
        ' 10 columns by 3 rows for the action bar; anadir_tlp_botones places controls up to column
        ' 9 and row 2.
        tlp_botones = anadir_tlp_botones(10, 3)
        gb_botones.Controls.Add(tlp_botones)




        ' nuevo_objeto stores its fourth argument in Tag, so each button and check box in the
        ' action bar shows, as its tooltip, the description text passed when it was created.
        Dim toolTip1 As New ToolTip()
        For Each boton As Button In c.ObtenerControles(Of Button)(gb_botones)
            Dim bt As New Button
            bt = boton
            toolTip1.SetToolTip(bt, bt.Tag)
        Next
        For Each box As CheckBox In c.ObtenerControles(Of CheckBox)(gb_botones)
            Dim chb As New CheckBox
            chb = box
            toolTip1.SetToolTip(chb, chb.Tag)
        Next

        ' Creates the export folder if needed and keeps the path with a trailing backslash, so
        ' excel_empleados_curso can put file names straight after it.
        _ruta_formacion = crear_directorio("C:\Solvirel_SeleccionPersonal\Formacion")

    End Sub
    ''' <summary>
    ''' Directory.CreateDirectory also creates any missing parent folders; the returned path ends in
    ''' a backslash so callers can append a file name directly.
    ''' </summary>
    Private Function crear_directorio(ByVal ruta As String) As String
        If Not System.IO.Directory.Exists(ruta) Then
            System.IO.Directory.CreateDirectory(ruta)
        End If
        Return ruta & "\"
    End Function
    ''' <summary>
    ''' Builds the data-entry grid: one group box per course field, each holding a text box, a date
    ''' picker or a text-box-plus-list pair, placed on a col x fila grid. Every input gets a fixed
    ''' Name (tb_curso, dtp_f_inicio_vigencia and so on) that datos_curso, limpiar_datos and the
    ''' update handlers search for, so a renamed control simply stops being read or cleared.
    ''' </summary>
    Public Function anadir_tlp_datos_principales(col As Integer, fila As Integer) As TableLayoutPanel
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim n As New Formatos_dtg(_permisos, _auth_id)

        Dim tlp_datos_principales As New TableLayoutPanel
        tlp_datos_principales.Location = New Point(1, 1)
        tlp_datos_principales.Name = "tlp_datos_principales"
        tlp_datos_principales.ColumnCount = col
        tlp_datos_principales.RowCount = fila
        tlp_datos_principales.AutoSize = True
        tlp_datos_principales.AutoSizeMode = AutoSizeMode.GrowAndShrink
        For i = 0 To tlp_datos_principales.ColumnCount - 1
            ' Percent styles are weights relative to their sum, so 1/col per column gives equal
            ' widths: with col = 10 each column gets 0.1 of a total of 1.0, a tenth of the width.
            ' Rows follow the same rule with 1/fila, which is 0.125 each for 8 rows.
            tlp_datos_principales.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, (1 / tlp_datos_principales.ColumnCount)))
        Next
        For i = 0 To tlp_datos_principales.RowCount - 1
            tlp_datos_principales.RowStyles.Add(New RowStyle(SizeType.Percent, (1 / tlp_datos_principales.RowCount)))
        Next
        tlp_datos_principales.Dock = DockStyle.Fill

        Dim gb_id_curso As New GroupBox
        Dim gb_curso As New GroupBox
        Dim gb_descripcion As New GroupBox
        Dim gb_delegacion As New GroupBox
        Dim gb_clientes As New GroupBox
        Dim gb_siglas As New GroupBox
        Dim gb_periodo_validez As New GroupBox
        Dim gb_curso_remplaza As New GroupBox
        Dim gb_horas_duracion As New GroupBox
        Dim gb_f_inicio_vigencia As New GroupBox
        Dim gb_f_fin_vigencia As New GroupBox
        Dim gb_nombre_mostar As New GroupBox
        Dim gb_tipo_curso As New GroupBox
        Dim gb_observaciones As New GroupBox

        ' crear_gb only supplies the captioned frame; the input control added to each frame below
        ' carries the Name the rest of the class searches for.
        gb_id_curso = n.crear_gb("gb_id_curso", "Id Curso", "1")
        gb_curso = n.crear_gb("gb_curso", "Curso", "1")
        gb_descripcion = n.crear_gb("gb_descripcion", "Descripción", "2")
        gb_delegacion = n.crear_gb("gb_delegacion", "Delegacion", "3")
        gb_clientes = n.crear_gb("gb_clientes", "Clientes", "4")
        gb_siglas = n.crear_gb("gb_siglas", "Siglas", "5")
        gb_periodo_validez = n.crear_gb("gb_periodo_validez", "Periodos Validez", "6")
        gb_curso_remplaza = n.crear_gb("gb_curso_remplaza", "Curso que lo Remplaza", "7")
        gb_horas_duracion = n.crear_gb("gb_horas_duracion", "Horas Duración", "8")
        gb_f_inicio_vigencia = n.crear_gb("gb_f_inicio_vigencia", "Fecha Inicio Vigencia", "9")
        gb_f_fin_vigencia = n.crear_gb("gb_f_fin_vigencia", "Fecha Fin Vigencia", "10")
        gb_nombre_mostar = n.crear_gb("gb_nombre_mostar", "Nombre Mostrar en Listados", "11")
        gb_tipo_curso = n.crear_gb("gb_tipo_curso", "Tipo de Curso", "12")
        gb_observaciones = n.crear_gb("gb_observaciones", "Observaciones", "12")

        Dim tb_id_curso As New TextBox
        Dim tb_curso As New TextBox
        Dim tb_descripcion As New TextBox
        Dim tb_siglas As New TextBox
        Dim tb_horas_duracion As New TextBox
        Dim tb_nombre_mostar As New TextBox
        Dim tb_observaciones As New TextBox

        ' Code 2 in nuevo_objeto yields a centred, single-line TextBox docked to fill its frame.
        ' The id box is disabled so the user cannot type into it; the update, end-date, export and
        ' employee handlers all read the course id from its Text.
        tb_id_curso = nuevo_objeto(2, "tb_id_curso")
        tb_id_curso.Enabled = False
        tb_curso = nuevo_objeto(2, "tb_curso")
        tb_descripcion = nuevo_objeto(2, "tb_descripcion")
        ' Multiline must be set after the call, because nuevo_objeto creates every text box with
        ' Multiline = False.
        tb_descripcion.Multiline = True
        tb_observaciones = nuevo_objeto(2, "tb_observaciones")
        tb_observaciones.Multiline = True
        tb_siglas = nuevo_objeto(2, "tb_siglas")
        tb_horas_duracion = nuevo_objeto(2, "tb_horas_duracion")
        tb_nombre_mostar = nuevo_objeto(2, "tb_nombre_mostar")

        gb_id_curso.Controls.Add(tb_id_curso)
        gb_curso.Controls.Add(tb_curso)
        gb_descripcion.Controls.Add(tb_descripcion)
        gb_siglas.Controls.Add(tb_siglas)
        gb_horas_duracion.Controls.Add(tb_horas_duracion)
        gb_nombre_mostar.Controls.Add(tb_nombre_mostar)
        gb_observaciones.Controls.Add(tb_observaciones)

        Dim dtp_f_inicio_vigencia As New DateTimePicker
        dtp_f_inicio_vigencia = nuevo_objeto(3, "dtp_f_inicio_vigencia")

        gb_f_inicio_vigencia.Controls.Add(dtp_f_inicio_vigencia)

        Dim dtp_f_fin_vigencia As New DateTimePicker
        Dim ck_f_fin_vigencia As New CheckBox

        ' The end date is optional: a check box sits beside the picker in a two-column panel, and
        ' datos_curso sends the picker's date only while that box is checked.
        Dim tlp_f_fin_vigencia As New TableLayoutPanel
        tlp_f_fin_vigencia.Location = New Point(0, 0)
        tlp_f_fin_vigencia.Name = "tlp_f_fin_vigencia"
        tlp_f_fin_vigencia.ColumnCount = 2
        tlp_f_fin_vigencia.RowCount = 1
        tlp_f_fin_vigencia.AutoSize = True
        tlp_f_fin_vigencia.Dock = DockStyle.Fill
        tlp_f_fin_vigencia.AutoSizeMode = AutoSizeMode.GrowAndShrink
        For i = 0 To tlp_datos_principales.ColumnCount - 1
            If i = 0 Then
                tlp_f_fin_vigencia.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.15))
            Else
                tlp_f_fin_vigencia.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.85))
            End If
        Next

        ' Code 6 yields a CheckBox; the integer 1 passed as tag becomes the text "1" through the
        ' String parameter.
        ck_f_fin_vigencia = nuevo_objeto(6, "ck_f_fin_vigencia", "", 1)
        ck_f_fin_vigencia.Checked = False
        ' Click drives the picker's visibility. The handler finds the picker through the check
        ' box's Parent, so both controls must stay together in tlp_f_fin_vigencia.
        AddHandler ck_f_fin_vigencia.Click, AddressOf chceked_f_fin_vigencia

        dtp_f_fin_vigencia = nuevo_objeto(3, "dtp_f_fin_vigencia")
        dtp_f_fin_vigencia.Margin = New Padding(0)
        ' Hidden until the check box is clicked; datos_curso ignores the picker's value while the
        ' box is unchecked, whatever the picker shows.
        dtp_f_fin_vigencia.Visible = False

        tlp_f_fin_vigencia.Controls.Add(ck_f_fin_vigencia, 0, 0)
        tlp_f_fin_vigencia.Controls.Add(dtp_f_fin_vigencia, 1, 0)

        gb_f_fin_vigencia.Controls.Add(tlp_f_fin_vigencia)

        '---------------------ZONA DELEGACION 
        Dim tlp_delegaciones As New TableLayoutPanel
        tlp_delegaciones.Location = New Point(1, 1)
        tlp_delegaciones.Name = "tlp_delegaciones"
        tlp_delegaciones.ColumnCount = 1
        tlp_delegaciones.RowCount = 2
        tlp_delegaciones.AutoSize = True
        tlp_delegaciones.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i = 0 To tlp_datos_principales.RowCount - 1
            If i = 0 Then
                tlp_delegaciones.RowStyles.Add(New RowStyle(SizeType.Percent, 0.25))
            Else
                tlp_delegaciones.RowStyles.Add(New RowStyle(SizeType.Percent, 0.75))
            End If
        Next
        tlp_delegaciones.Dock = DockStyle.Fill

        Dim tb_delegaciones As New TextBox
        Dim lbx_delegaciones As New ListBox
        ' The box is named tb_delegacion (singular) although the variable is plural; datos_curso
        ' and limpiar_datos look it up by that singular name.
        tb_delegaciones = nuevo_objeto(2, "tb_delegacion")
        ' Code 9 yields a ListBox. It starts hidden, and its KeyUp goes to the Empleado instance
        ' created below.
        lbx_delegaciones = nuevo_objeto(9, "lbx_delegacion")
        lbx_delegaciones.Visible = False

        tlp_delegaciones.Controls.Add(tb_delegaciones, 0, 0)
        tlp_delegaciones.Controls.Add(lbx_delegaciones, 0, 1)
        gb_delegacion.Controls.Add(tlp_delegaciones)

        'Genero mi item para autocompletar
        Dim consulta_delegacion As String = "SELECT id_delegacion as id, delegacion as cod FROM delegaciones -- WHERE id_empresa = 1;"
        ' consulta_lista_string turns the id/cod rows of the query into the list given to the
        ' Empleado instance; datos_curso later hands whatever text the box holds to id_dato, and
        ' stores the result as id_delegacion.
        Dim lista_busqueda_dlg As List(Of String) = c.consulta_lista_string(consulta_delegacion)

        ' One Empleado per field, each built with its own list, so the delegation, client,
        ' validity-period, replacement-course and course-type boxes each work from the rows of
        ' their own table.
        Dim neb_empleado_dlg As New Empleado(id_asunto_, _auth_id, lista_busqueda_dlg)

        ' Typing in the box, clicking it and pressing keys in its list are all routed to that
        ' instance; because the methods are wired with AddressOf, their signatures must stay
        ' compatible with these events.
        AddHandler tb_delegaciones.TextChanged, AddressOf neb_empleado_dlg.tb_TextChanged
        AddHandler tb_delegaciones.Click, AddressOf neb_empleado_dlg.input_Click
        AddHandler lbx_delegaciones.KeyUp, AddressOf neb_empleado_dlg.lista_autocomplete_KeyUp

        '-----------------------------ZONA CLIENTES 
        Dim tlp_clientes As New TableLayoutPanel
        tlp_clientes.Location = New Point(1, 1)
        tlp_clientes.Name = "tlp_clientes"
        tlp_clientes.ColumnCount = 1
        tlp_clientes.RowCount = 2
        tlp_clientes.AutoSize = True
        tlp_clientes.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i = 0 To tlp_clientes.RowCount - 1
            If i = 0 Then
                tlp_clientes.RowStyles.Add(New RowStyle(SizeType.Percent, 0.25))
            Else
                tlp_clientes.RowStyles.Add(New RowStyle(SizeType.Percent, 0.75))
            End If
        Next
        tlp_clientes.Dock = DockStyle.Fill

        Dim tb_clientes As New TextBox
        Dim lbx_clientes As New ListBox
        tb_clientes = nuevo_objeto(2, "tb_clientes")
        lbx_clientes = nuevo_objeto(9, "lbx_clientes")
        lbx_clientes.Visible = False

        tlp_clientes.Controls.Add(tb_clientes, 0, 0)
        tlp_clientes.Controls.Add(lbx_clientes, 0, 1)
        gb_clientes.Controls.Add(tlp_clientes)

        'Genero mi item para autocompletar
        Dim consulta_clientes As String = "SELECT id_cliente as id, cliente as cod FROM clientes;"
        ' The chosen client text becomes the course's id_cliente through id_dato in datos_curso;
        ' it is separate from the id_cliente_ field, which is only the context passed to
        ' constructors.
        Dim lista_busqueda_clientes As List(Of String) = c.consulta_lista_string(consulta_clientes)

        Dim neb_empleado_clientes As New Empleado(id_asunto_, _auth_id, lista_busqueda_clientes)

        AddHandler tb_clientes.TextChanged, AddressOf neb_empleado_clientes.tb_TextChanged
        AddHandler tb_clientes.Click, AddressOf neb_empleado_clientes.input_Click
        AddHandler lbx_clientes.KeyUp, AddressOf neb_empleado_clientes.lista_autocomplete_KeyUp


        '-------------------------ZONA PERIODO VALIDEZ 
        Dim tlp_periodo_validez As New TableLayoutPanel
        tlp_periodo_validez.Location = New Point(1, 1)
        tlp_periodo_validez.Name = "tlp_periodo_validez"
        tlp_periodo_validez.ColumnCount = 1
        tlp_periodo_validez.RowCount = 2
        tlp_periodo_validez.AutoSize = True
        tlp_periodo_validez.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i = 0 To tlp_datos_principales.RowCount - 1
            If i = 0 Then
                tlp_periodo_validez.RowStyles.Add(New RowStyle(SizeType.Percent, 0.25))
            Else
                tlp_periodo_validez.RowStyles.Add(New RowStyle(SizeType.Percent, 0.75))
            End If
        Next
        tlp_periodo_validez.Dock = DockStyle.Fill

        Dim tb_periodo_validez As New TextBox
        Dim lbx_periodo_validez As New ListBox
        tb_periodo_validez = nuevo_objeto(2, "tb_periodo_validez")
        lbx_periodo_validez = nuevo_objeto(9, "lbx_periodo_validez")
        lbx_periodo_validez.Visible = False

        tlp_periodo_validez.Controls.Add(tb_periodo_validez, 0, 0)
        tlp_periodo_validez.Controls.Add(lbx_periodo_validez, 0, 1)
        gb_periodo_validez.Controls.Add(tlp_periodo_validez)

        'Genero mi item para autocompletar
        Dim consulta_periodo_validez As String = "SELECT id_periodo_validez as id, periodo_validez as cod FROM periodos_validez;"
        ' The validity period chosen here is stored on the course, and its int_dias later sets the
        ' expiry date computed in both employee queries.
        Dim lista_busqueda_periodos_validez As List(Of String) = c.consulta_lista_string(consulta_periodo_validez)

        Dim neb_empleado_periodo_validez As New Empleado(id_asunto_, _auth_id, lista_busqueda_periodos_validez)

        AddHandler tb_periodo_validez.TextChanged, AddressOf neb_empleado_periodo_validez.tb_TextChanged
        AddHandler tb_periodo_validez.Click, AddressOf neb_empleado_periodo_validez.input_Click
        AddHandler lbx_periodo_validez.KeyUp, AddressOf neb_empleado_periodo_validez.lista_autocomplete_KeyUp

        '-------------------ZONA CURSOS QUE REMPLAZA


        Dim tlp_curso_remplaza As New TableLayoutPanel
        tlp_curso_remplaza.Location = New Point(1, 1)
        tlp_curso_remplaza.Name = "tlp_curso_remplaza"
        tlp_curso_remplaza.ColumnCount = 1
        tlp_curso_remplaza.RowCount = 2
        tlp_curso_remplaza.AutoSize = True
        tlp_curso_remplaza.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i = 0 To tlp_datos_principales.RowCount - 1
            If i = 0 Then
                tlp_curso_remplaza.RowStyles.Add(New RowStyle(SizeType.Percent, 0.25))
            Else
                tlp_curso_remplaza.RowStyles.Add(New RowStyle(SizeType.Percent, 0.75))
            End If
        Next
        tlp_curso_remplaza.Dock = DockStyle.Fill

        Dim tb_curso_remplaza As New TextBox
        Dim lbx_curso_remplaza As New ListBox
        tb_curso_remplaza = nuevo_objeto(2, "tb_curso_remplaza")
        lbx_curso_remplaza = nuevo_objeto(9, "lbx_curso_remplaza")
        lbx_curso_remplaza.Visible = False

        tlp_curso_remplaza.Controls.Add(tb_curso_remplaza, 0, 0)
        tlp_curso_remplaza.Controls.Add(lbx_curso_remplaza, 0, 1)
        gb_curso_remplaza.Controls.Add(tlp_curso_remplaza)

        'Genero mi item para autocompletar
        Dim sql_remplaza As String = "SELECT id_curso as id, curso as cod FROM cursos;"
        ' The list is the whole cursos table, so any course can be picked as the replacement,
        ' including the one being edited.
        Dim lista_busqueda_remplaza As List(Of String) = c.consulta_lista_string(sql_remplaza)

        Dim neb_curso_remplaza As New Empleado(id_asunto_, _auth_id, lista_busqueda_remplaza)

        AddHandler tb_curso_remplaza.TextChanged, AddressOf neb_curso_remplaza.tb_TextChanged
        AddHandler tb_curso_remplaza.Click, AddressOf neb_curso_remplaza.input_Click
        AddHandler lbx_curso_remplaza.KeyUp, AddressOf neb_curso_remplaza.lista_autocomplete_KeyUp

        'ZONA TIPO DE CURSO----------------------
        Dim tlp_tipo_curso As New TableLayoutPanel
        tlp_tipo_curso.Location = New Point(1, 1)
        tlp_tipo_curso.Name = "tlp_tipo_curso"
        tlp_tipo_curso.ColumnCount = 1
        tlp_tipo_curso.RowCount = 2
        tlp_tipo_curso.AutoSize = True
        tlp_tipo_curso.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i = 0 To tlp_datos_principales.RowCount - 1
            If i = 0 Then
                tlp_tipo_curso.RowStyles.Add(New RowStyle(SizeType.Percent, 0.25))
            Else
                tlp_tipo_curso.RowStyles.Add(New RowStyle(SizeType.Percent, 0.75))
            End If
        Next
        tlp_tipo_curso.Dock = DockStyle.Fill

        Dim tb_tipo_curso As New TextBox
        Dim lbx_tipo_curso As New ListBox
        tb_tipo_curso = nuevo_objeto(2, "tb_tipo_curso")
        lbx_tipo_curso = nuevo_objeto(9, "lbx_tipo_curso")
        lbx_tipo_curso.Visible = False

        tlp_tipo_curso.Controls.Add(tb_tipo_curso, 0, 0)
        tlp_tipo_curso.Controls.Add(lbx_tipo_curso, 0, 1)
        gb_tipo_curso.Controls.Add(tlp_tipo_curso)

        'Genero mi item para autocompletar

        Dim sql_tipo_curso As String = "SELECT id_tipo_curso as id, tipo_curso as cod FROM tipos_cursos;"
        Dim lista_busqueda_tipo_curso As List(Of String) = c.consulta_lista_string(sql_tipo_curso)

        Dim nebtipocurso As New Empleado(id_asunto_, _auth_id, lista_busqueda_tipo_curso)

        AddHandler tb_tipo_curso.TextChanged, AddressOf nebtipocurso.tb_TextChanged
        AddHandler tb_tipo_curso.Click, AddressOf nebtipocurso.input_Click
        AddHandler lbx_tipo_curso.KeyUp, AddressOf nebtipocurso.lista_autocomplete_KeyUp


        ' Placement on the 10 x 8 grid as (column, row, column span, row span): id (0,0,1,1), name
        ' (1,0,4,1), initials (5,0,2,1), hours (7,0,2,1). Description covers columns 0 to 5 over
        ' rows 1 and 2, start date is (6,1,2,1), end date is (8,1,2,1) and the list name is
        ' (6,2,4,1).
        tlp_datos_principales.Controls.Add(gb_id_curso, 0, 0)
        tlp_datos_principales.SetColumnSpan(gb_id_curso, 1)
        tlp_datos_principales.SetRowSpan(gb_id_curso, 1)
        tlp_datos_principales.Controls.Add(gb_curso, 1, 0)
        tlp_datos_principales.SetColumnSpan(gb_curso, 4)
        tlp_datos_principales.SetRowSpan(gb_curso, 1)
        tlp_datos_principales.Controls.Add(gb_siglas, 5, 0)
        tlp_datos_principales.SetColumnSpan(gb_siglas, 2)
        tlp_datos_principales.SetRowSpan(gb_siglas, 1)
        tlp_datos_principales.Controls.Add(gb_horas_duracion, 7, 0)
        tlp_datos_principales.SetColumnSpan(gb_horas_duracion, 2)
        tlp_datos_principales.SetRowSpan(gb_horas_duracion, 1)

        tlp_datos_principales.Controls.Add(gb_descripcion, 0, 1)
        tlp_datos_principales.SetColumnSpan(gb_descripcion, 6)
        tlp_datos_principales.SetRowSpan(gb_descripcion, 2)
        tlp_datos_principales.Controls.Add(gb_f_inicio_vigencia, 6, 1)
        tlp_datos_principales.SetColumnSpan(gb_f_inicio_vigencia, 2)
        tlp_datos_principales.SetRowSpan(gb_f_inicio_vigencia, 1)
        tlp_datos_principales.Controls.Add(gb_f_fin_vigencia, 8, 1)
        tlp_datos_principales.SetColumnSpan(gb_f_fin_vigencia, 2)
        tlp_datos_principales.SetRowSpan(gb_f_fin_vigencia, 1)
        tlp_datos_principales.Controls.Add(gb_nombre_mostar, 6, 2)
        tlp_datos_principales.SetColumnSpan(gb_nombre_mostar, 4)
        tlp_datos_principales.SetRowSpan(gb_nombre_mostar, 1)


        ' Observations span all 10 columns of row 3. Delegation and clients split rows 4 and 5
        ' into columns 0 to 4 and 5 to 9. The bottom band (rows 6 and 7) holds the validity period
        ' at columns 0 and 1, the replacement course from column 2 spanning 4, and the course type
        ' from column 5 spanning 2.
        tlp_datos_principales.Controls.Add(gb_observaciones, 0, 3)
        tlp_datos_principales.SetColumnSpan(gb_observaciones, 10)
        tlp_datos_principales.SetRowSpan(gb_observaciones, 1)

        tlp_datos_principales.Controls.Add(gb_delegacion, 0, 4)
        tlp_datos_principales.SetColumnSpan(gb_delegacion, 5)
        tlp_datos_principales.SetRowSpan(gb_delegacion, 2)

        tlp_datos_principales.Controls.Add(gb_clientes, 5, 4)
        tlp_datos_principales.SetColumnSpan(gb_clientes, 5)
        tlp_datos_principales.SetRowSpan(gb_clientes, 2)

        tlp_datos_principales.Controls.Add(gb_periodo_validez, 0, 6)
        tlp_datos_principales.SetColumnSpan(gb_periodo_validez, 2)
        tlp_datos_principales.SetRowSpan(gb_periodo_validez, 2)

        tlp_datos_principales.Controls.Add(gb_curso_remplaza, 2, 6)
        tlp_datos_principales.SetColumnSpan(gb_curso_remplaza, 4)
        tlp_datos_principales.SetRowSpan(gb_curso_remplaza, 2)

        tlp_datos_principales.Controls.Add(gb_tipo_curso, 5, 6)
        tlp_datos_principales.SetColumnSpan(gb_tipo_curso, 2)
        tlp_datos_principales.SetRowSpan(gb_tipo_curso, 2)


        Return tlp_datos_principales
    End Function
    ''' <summary>
    ''' Creates a fresh course grid from the given query and, as a side effect, resets the three
    ''' shared tables. It clears gb_relacion_cursos itself, but the caller must still add the
    ''' returned grid to it.
    ''' </summary>
    Public Function dgv_relacion_cursos(ByVal consulta As String) As DataGridView
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        ' Removes the previous grid so that the search handlers, which take the grid found in
        ' gb_relacion_cursos, reach only the new one.
        gb_relacion_cursos.Controls.Clear()
        Dim dgv_cursos As New DataGridView
        dgv_cursos = c.crear_dtg("dtg_relacion_cursos")

        Dim dt_relacion_cursos As New DataTable
        dt_relacion_cursos = c.consulta_datatable(consulta)

        dgv_cursos.DataSource = Nothing

        ' Three independent copies: dt_copy is the working table the filters overwrite, dt_filtrar
        ' is the fixed source they select from, and dt_original is the undo copy. The grid itself
        ' is bound to dt_relacion_cursos, so the grid never edits any of the three.
        dt_copy = dt_relacion_cursos.Copy()
        dt_filtrar = dt_copy.Copy()
        dt_original = dt_copy.Copy()

        ' Both handlers are attached before DataSource is set, so they run for this first binding
        ' too. They belong to this local ConsultasCaptador instance, which the grid's event
        ' subscriptions keep reachable after the method returns.
        AddHandler dgv_cursos.DataBindingComplete, AddressOf c.dgv_DataBindingComplete_cursos_no_vigentes

        AddHandler dgv_cursos.CellEnter, AddressOf c.dgv_Datos_completos_curso


        ' The filter handlers later replace DataSource with a new BindingSource over a filtered
        ' table, leaving this one and dt_relacion_cursos untouched.
        Dim bs_curso As New BindingSource
        bs_curso.DataSource = dt_relacion_cursos
        dgv_cursos.DataSource = bs_curso

        Return dgv_cursos

    End Function

    ''' <summary>
    ''' Shows the end-date picker while its check box is checked and hides it otherwise. sender must
    ''' be a CheckBox whose Parent also holds the picker.
    ''' </summary>
    Public Sub chceked_f_fin_vigencia(sender As CheckBox, e As EventArgs)

        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim chkb As New CheckBox
        chkb = sender

        Dim dtp As New DateTimePicker
        ' If the parent holds several pickers, the last one returned wins; tlp_f_fin_vigencia
        ' holds only dtp_f_fin_vigencia. If none is found, the new placeholder picker is toggled
        ' and nothing visible changes.
        For Each control As Control In c.ObtenerControles(Of DateTimePicker)(chkb.Parent)
            dtp = control
        Next
        If chkb.Checked = True Then
            dtp.Visible = True
        Else
            dtp.Visible = False
        End If


    End Sub
    ''' <summary>
    ''' Builds the action bar on a col x fila grid: buttons for add, update, export, clear and
    ''' end-date change, plus the search box, the validity filter, the employee lists and the
    ''' generic-configuration picker. Controls gated by permission get their AccessibleName first
    ''' and then their Visible value from boton_visible, which receives the permission list and the
    ''' control.
    ''' </summary>
    Public Function anadir_tlp_botones(col As Integer, fila As Integer) As TableLayoutPanel
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim n As New Formatos_dtg(_permisos, _auth_id)

        Dim encabezado As New TableLayoutPanel
        encabezado.Location = New Point(1, 1)
        encabezado.Name = "encabezado"
        encabezado.ColumnCount = col
        encabezado.RowCount = fila
        encabezado.AutoSize = True
        encabezado.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i = 0 To encabezado.ColumnCount - 1
            encabezado.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, (1 / encabezado.ColumnCount)))
        Next
        For i = 0 To encabezado.RowCount - 1
            encabezado.RowStyles.Add(New RowStyle(SizeType.Percent, (1 / encabezado.RowCount)))
        Next
        encabezado.Dock = DockStyle.Fill


        Dim bt_añadir As New Button
        ' Code 5 yields a flat button with a pale green hover. Its text is empty, and the
        ' description goes to Tag, which Load turns into the tooltip.
        bt_añadir = nuevo_objeto(5, "bt_añadir", "", "Crea un nuevo curso")
        bt_añadir.AccessibleName = "Crear_Modificar_Cursos"
        ' Add, update, multiple selection, clear and end-date controls all carry the
        ' AccessibleName Crear_Modificar_Cursos, so each reaches boton_visible with that same
        ' name.
        bt_añadir.Visible = c.boton_visible(_permisos_cptcn, bt_añadir)
        Dim imagen As String = "mas1"
        ' GetObject looks the image up by resource name; a name with no matching resource yields
        ' Nothing, and the button shows no picture.
        bt_añadir.BackgroundImage = My.Resources.ResourceManager.GetObject(imagen)
        bt_añadir.BackgroundImageLayout = ImageLayout.Zoom
        bt_añadir.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_añadir.Click, AddressOf bt_añadir_curso

        Dim bt_actualizar As New Button
        bt_actualizar = nuevo_objeto(5, "bt_actualizar", "", "Modifica los datos del curso seleccionado. Si está clicado el tick de SELECCION MULTIPLE modifica todos los cursos seleccionados en la tabla")
        bt_actualizar.AccessibleName = "Crear_Modificar_Cursos"
        bt_actualizar.Visible = c.boton_visible(_permisos_cptcn, bt_actualizar)

        imagen = "actualizar1"
        bt_actualizar.BackgroundImage = My.Resources.ResourceManager.GetObject(imagen)
        bt_actualizar.BackgroundImageLayout = ImageLayout.Zoom
        bt_actualizar.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_actualizar.Click, AddressOf bt_actualizar_cursos


        Dim ck_seleccion_multiple As New CheckBox
        ck_seleccion_multiple = nuevo_objeto(6, "ck_seleccion_multiple", "Selección Multiple", "Si esta clicado los botones actuan sobre todos los cursos seleccionados en la tabla inferior")
        ck_seleccion_multiple.AccessibleName = "Crear_Modificar_Cursos"
        ck_seleccion_multiple.Visible = c.boton_visible(_permisos_cptcn, ck_seleccion_multiple)
        ck_seleccion_multiple.Enabled = False

        Dim bt_excel As New Button
        bt_excel = nuevo_objeto(5, "bt_excel", "", "Exporta la tabla de cursos a excel")
        bt_excel.AccessibleName = "Excel"
        bt_excel.Visible = c.boton_visible(_permisos_cptcn, bt_excel)
        imagen = "excel"
        bt_excel.BackgroundImage = My.Resources.ResourceManager.GetObject(imagen)
        bt_excel.BackgroundImageLayout = ImageLayout.Zoom
        bt_excel.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_excel.Click, AddressOf bt_imprimir_excel

        Dim bt_limpiar As New Button
        bt_limpiar = nuevo_objeto(5, "bt_limpiar", "", "Borra todos los datos del apartado datos principales")
        bt_limpiar.AccessibleName = "Crear_Modificar_Cursos"
        bt_limpiar.Visible = c.boton_visible(_permisos_cptcn, bt_limpiar)
        imagen = "limpiar"
        bt_limpiar.BackgroundImage = My.Resources.ResourceManager.GetObject(imagen)
        bt_limpiar.BackgroundImageLayout = ImageLayout.Zoom
        bt_limpiar.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_limpiar.Click, AddressOf limpiar_datos

        Dim bt_f_fin_vigencia As New Button
        bt_f_fin_vigencia = nuevo_objeto(5, "bt_f_fin_vigencia", "", "Modifica la fecha de fin de vigencia")
        bt_f_fin_vigencia.AccessibleName = "Crear_Modificar_Cursos"
        bt_f_fin_vigencia.Visible = c.boton_visible(_permisos_cptcn, bt_f_fin_vigencia)
        imagen = "checkverde"
        bt_f_fin_vigencia.BackgroundImage = My.Resources.ResourceManager.GetObject(imagen)
        bt_f_fin_vigencia.BackgroundImageLayout = ImageLayout.Zoom
        bt_f_fin_vigencia.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_f_fin_vigencia.Click, AddressOf bt_añadir_f_fin_vigencia


        Dim gb_solo_vigentes As New GroupBox
        gb_solo_vigentes = n.crear_gb("gb_solo_vigentes", "Ver Vigentes", "1")
        gb_solo_vigentes.AccessibleName = "Solo_Vigentes"
        gb_solo_vigentes.Visible = c.boton_visible(_permisos_cptcn, gb_solo_vigentes)
        Dim tlp_solo_vigentes_buscador As New TableLayoutPanel
        tlp_solo_vigentes_buscador.Location = New Point(1, 1)
        tlp_solo_vigentes_buscador.Name = "tlp_solo_vigentes_buscador"
        tlp_solo_vigentes_buscador.ColumnCount = 2
        tlp_solo_vigentes_buscador.RowCount = 1
        tlp_solo_vigentes_buscador.AutoSize = True
        tlp_solo_vigentes_buscador.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i = 0 To tlp_solo_vigentes_buscador.ColumnCount - 1
            tlp_solo_vigentes_buscador.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, (1 / tlp_solo_vigentes_buscador.ColumnCount)))
        Next
        For i = 0 To tlp_solo_vigentes_buscador.RowCount - 1
            tlp_solo_vigentes_buscador.RowStyles.Add(New RowStyle(SizeType.Percent, (1 / tlp_solo_vigentes_buscador.RowCount)))
        Next
        tlp_solo_vigentes_buscador.Dock = DockStyle.Fill

        Dim bt_ver_solo_vigentes As New Button
        bt_ver_solo_vigentes = nuevo_objeto(5, "bt_ver_solo_vigentes", "", "Filtra la tabla por los que están vigentes")
        imagen = "filtro"
        bt_ver_solo_vigentes.BackgroundImage = My.Resources.ResourceManager.GetObject(imagen)
        bt_ver_solo_vigentes.BackgroundImageLayout = ImageLayout.Zoom
        bt_ver_solo_vigentes.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_ver_solo_vigentes.Click, AddressOf bt_buscar_curso_por_vigencia

        Dim bt_ver_todos As New Button
        bt_ver_todos = nuevo_objeto(5, "bt_ver_todos", "", "Borra el filtro aplicado de vigentes, muestra todos")
        imagen = "x_cerrar"
        bt_ver_todos.BackgroundImage = My.Resources.ResourceManager.GetObject(imagen)
        bt_ver_todos.BackgroundImageLayout = ImageLayout.Zoom
        bt_ver_todos.TextImageRelation = TextImageRelation.ImageAboveText
        ' Both filter buttons share bt_buscar_curso_por_vigencia, which tells them apart by Name,
        ' so the names bt_ver_solo_vigentes and bt_ver_todos must not change.
        AddHandler bt_ver_todos.Click, AddressOf bt_buscar_curso_por_vigencia

        tlp_solo_vigentes_buscador.Controls.Add(bt_ver_solo_vigentes, 0, 0)
        tlp_solo_vigentes_buscador.Controls.Add(bt_ver_todos, 1, 0)

        gb_solo_vigentes.Controls.Add(tlp_solo_vigentes_buscador)

        Dim gb_buscador As New GroupBox
        gb_buscador = n.crear_gb("gb_buscador", "Buscar Curso", "2")
        gb_buscador.AccessibleName = "Buscar_Curso"
        gb_buscador.Visible = c.boton_visible(_permisos_cptcn, gb_buscador)
        Dim tlp_buscador_buscador As New TableLayoutPanel
        tlp_buscador_buscador.Location = New Point(1, 1)
        tlp_buscador_buscador.Name = "tlp_buscador_buscador"
        tlp_buscador_buscador.ColumnCount = 2
        tlp_buscador_buscador.RowCount = 1
        tlp_buscador_buscador.AutoSize = True
        tlp_buscador_buscador.AutoSizeMode = AutoSizeMode.GrowAndShrink

        ' Column weights: 0.85 for the text box and 0.15 for the clear button; i = 1 is the button
        ' column.
        For i = 0 To tlp_buscador_buscador.ColumnCount - 1
            If i = 1 Then
                tlp_buscador_buscador.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.15))
            Else
                tlp_buscador_buscador.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.85))
            End If
        Next

        For i = 0 To tlp_buscador_buscador.RowCount - 1
            tlp_buscador_buscador.RowStyles.Add(New RowStyle(SizeType.Percent, (1 / tlp_buscador_buscador.RowCount)))
        Next
        tlp_buscador_buscador.Dock = DockStyle.Fill

        Dim tb_buscar_curso As New TextBox
        tb_buscar_curso = nuevo_objeto(2, "tb_buscar_curso")
        tb_buscar_curso.Multiline = True
        ' The search runs on every text change, including the reset done by the clear button, so
        ' emptying the box restores the full table.
        AddHandler tb_buscar_curso.TextChanged, AddressOf bt_buscar_curso_por_texto

        Dim bt_limpiar_buscador As New Button
        bt_limpiar_buscador = nuevo_objeto(5, "bt_limpiar_buscador", "", "Borra el cuadro de texto de buscar cursos")
        imagen = "limpiar"
        bt_limpiar_buscador.BackgroundImage = My.Resources.ResourceManager.GetObject(imagen)
        bt_limpiar_buscador.BackgroundImageLayout = ImageLayout.Zoom
        bt_limpiar_buscador.TextImageRelation = TextImageRelation.ImageAboveText
        ' limpiar_datos_buscador resets every text box in the button's parent panel, and in this
        ' panel that is only tb_buscar_curso.
        AddHandler bt_limpiar_buscador.Click, AddressOf limpiar_datos_buscador

        tlp_buscador_buscador.Controls.Add(tb_buscar_curso, 0, 0)
        tlp_buscador_buscador.Controls.Add(bt_limpiar_buscador, 1, 0)
        gb_buscador.Controls.Add(tlp_buscador_buscador)


        Dim bt_empleados_curso As New Button
        bt_empleados_curso = nuevo_objeto(5, "bt_empleados_curso", "", "Abre formulario con todos los empleados que tienen el curso seleccionado")
        bt_empleados_curso.AccessibleName = "Empleados_Curso"
        bt_empleados_curso.Visible = c.boton_visible(_permisos_cptcn, bt_empleados_curso)
        imagen = "nuevo_empleado"
        bt_empleados_curso.BackgroundImage = My.Resources.ResourceManager.GetObject(imagen)
        bt_empleados_curso.BackgroundImageLayout = ImageLayout.Zoom
        bt_empleados_curso.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_empleados_curso.Click, AddressOf bt_empleados_curso_seleccionado

        Dim gb_configuraciones_genericas As New GroupBox
        gb_configuraciones_genericas = n.crear_gb("gb_configuraciones_genericas", "Configuraciones genericas", "")
        gb_configuraciones_genericas.AccessibleName = "Configuracion_Generica"
        gb_configuraciones_genericas.Visible = c.boton_visible(_permisos_cptcn, gb_configuraciones_genericas)

        Dim tlp_configuraciones_genericas As New TableLayoutPanel
        tlp_configuraciones_genericas.Location = New Point(1, 1)
        tlp_configuraciones_genericas.Name = "tlp_configuraciones_genericas"
        tlp_configuraciones_genericas.ColumnCount = 1
        tlp_configuraciones_genericas.RowCount = 2
        tlp_configuraciones_genericas.AutoSize = True
        tlp_configuraciones_genericas.AutoSizeMode = AutoSizeMode.GrowAndShrink
        For i = 0 To encabezado.RowCount - 1
            If i = 0 Then
                tlp_configuraciones_genericas.RowStyles.Add(New RowStyle(SizeType.Percent, 0.25))
            Else
                tlp_configuraciones_genericas.RowStyles.Add(New RowStyle(SizeType.Percent, 0.75))
            End If
        Next
        tlp_configuraciones_genericas.Dock = DockStyle.Fill

        Dim tb_configuraciones_genericas As New TextBox
        Dim lbx_configuraciones_genericas As New ListBox
        ' Named tb_configuraciones_genericas; the generic-configuration handler finds it by this
        ' name inside gb_botones.
        tb_configuraciones_genericas = nuevo_objeto(2, "tb_configuraciones_genericas")
        lbx_configuraciones_genericas = nuevo_objeto(9, "lbx_configuraciones_genericas")
        lbx_configuraciones_genericas.Visible = False

        tlp_configuraciones_genericas.Controls.Add(tb_configuraciones_genericas, 0, 0)
        tlp_configuraciones_genericas.Controls.Add(lbx_configuraciones_genericas, 0, 1)
        gb_configuraciones_genericas.Controls.Add(tlp_configuraciones_genericas)

        'Genero mi item para autocompletar
        Dim consulta_configuraciones_genericas As String = "SELECT id_formacion_configuracion_generica as id, cod_formacion_configuracion_generica as cod FROM cptcn_formacion_configuracion_generica WHERE f_eliminar IS NULL;"
        ' Only configurations whose f_eliminar is NULL are offered; the chosen text is later
        ' turned into an id by id_dato in bt_empleados_curso_configuraciones_genericas.
        Dim lista_busqueda_configuraciones_genericas As List(Of String) = c.consulta_lista_string(consulta_configuraciones_genericas)

        Dim neb_configuraciones_genericas As New Empleado(id_asunto_, _auth_id, lista_busqueda_configuraciones_genericas)

        AddHandler tb_configuraciones_genericas.TextChanged, AddressOf neb_configuraciones_genericas.tb_TextChanged
        AddHandler tb_configuraciones_genericas.Click, AddressOf neb_configuraciones_genericas.input_Click
        AddHandler lbx_configuraciones_genericas.KeyUp, AddressOf neb_configuraciones_genericas.lista_autocomplete_KeyUp

        Dim bt_empleados_curso_conf_genericas As New Button
        bt_empleados_curso_conf_genericas = nuevo_objeto(5, "bt_empleados_curso_conf_genericas", "", "Abre formulario con todos los empleados que tienen los cursos de la configuración genérica seleccionada")
        bt_empleados_curso_conf_genericas.AccessibleName = "Configuracion_Generica"
        bt_empleados_curso_conf_genericas.Visible = c.boton_visible(_permisos_cptcn, bt_empleados_curso_conf_genericas)
        imagen = "multiple"
        bt_empleados_curso_conf_genericas.BackgroundImage = My.Resources.ResourceManager.GetObject(imagen)
        bt_empleados_curso_conf_genericas.BackgroundImageLayout = ImageLayout.Zoom
        bt_empleados_curso_conf_genericas.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_empleados_curso_conf_genericas.Click, AddressOf bt_empleados_curso_configuraciones_genericas

        ' Action bar placement (column, row): add 0, update 1, export 2, clear 3 and end date 4 on
        ' row 0. Multiple selection spans columns 0 and 1 of row 1, and search spans columns 0 to
        ' 2 of row 2. The validity filter takes columns 5 and 6 of row 0, with employee list at 7
        ' and generic-configuration list at 8. The generic-configuration picker spans columns 7 to
        ' 9 over rows 1 and 2.
        encabezado.Controls.Add(bt_añadir, 0, 0)
        encabezado.Controls.Add(bt_actualizar, 1, 0)
        encabezado.Controls.Add(bt_excel, 2, 0)
        encabezado.Controls.Add(bt_limpiar, 3, 0)
        encabezado.Controls.Add(bt_f_fin_vigencia, 4, 0)

        encabezado.Controls.Add(ck_seleccion_multiple, 0, 1)
        encabezado.SetColumnSpan(ck_seleccion_multiple, 2)

        encabezado.Controls.Add(gb_buscador, 0, 2)
        encabezado.SetColumnSpan(gb_buscador, 3)

        encabezado.Controls.Add(gb_solo_vigentes, 5, 0)
        encabezado.SetColumnSpan(gb_solo_vigentes, 2)

        encabezado.Controls.Add(bt_empleados_curso, 7, 0)

        encabezado.Controls.Add(bt_empleados_curso_conf_genericas, 8, 0)
        encabezado.Controls.Add(gb_configuraciones_genericas, 7, 1)
        encabezado.SetColumnSpan(gb_configuraciones_genericas, 3)
        encabezado.SetRowSpan(gb_configuraciones_genericas, 2)

        Return encabezado
    End Function

    ''' <summary>
    ''' Factory for input controls keyed by a numeric code: 1 ComboBox, 2 TextBox, 3 DateTimePicker,
    ''' 4 Label, 5 Button, 6 CheckBox, 7 ToolStrip, 9 ListBox; any other code returns Nothing. The
    ''' result is typed Object and callers assign it to typed variables, so a code for the wrong
    ''' type fails at the caller's assignment, not here. texto is not used for codes 1, 3, 7 and 9.
    ''' </summary>
    Private Function nuevo_objeto(id_cuadro_herramienta As Integer, nombre As String, Optional texto As String = "", Optional tag As String = "") As Object
        Dim objeto As Object = Nothing


        If id_cuadro_herramienta = 1 Then
            'COMBO BOX
            Dim RadioButton As New ComboBox
            Dim texto_box = RadioButton
            texto_box.Name = nombre
            texto_box.Dock = DockStyle.Fill
            texto_box.Margin = New Padding(1)
            'desplegable automatico
            texto_box.DropDownStyle = ComboBoxStyle.DropDown
            texto_box.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            texto_box.AutoCompleteSource = AutoCompleteSource.ListItems


            texto_box.SelectedText = 0
            'los demás objetos de una tolbox tipo combo box
            texto_box.Tag = tag
            objeto = texto_box

        ElseIf id_cuadro_herramienta = 2 Then

            'TEXTBOXT
            Dim Textbox = New TextBox
            Textbox.Name = nombre
            'texto
            Textbox.Text = texto
            Textbox.TextAlign = HorizontalAlignment.Center
            Textbox.Dock = DockStyle.Fill

            Textbox.Margin = New Padding(1)
            Textbox.Multiline = False
            Textbox.Tag = tag 'sin valor
            objeto = Textbox

        ElseIf id_cuadro_herramienta = 3 Then

            'DATETIMEPICKER
            Dim Textbox = New DateTimePicker
            Textbox.Name = nombre
            Textbox.Format = DateTimePickerFormat.Short
            Textbox.Dock = DockStyle.Fill

            Textbox.Tag = tag 'sin valor
            objeto = Textbox

        ElseIf id_cuadro_herramienta = 4 Then

            'LABEL
            Dim Textbox = New Label
            Textbox.Name = nombre
            'texto
            Textbox.Text = texto
            Textbox.Dock = DockStyle.Fill
            Textbox.Margin = New Padding(1)
            Textbox.TextAlign = ContentAlignment.MiddleCenter
            Textbox.Tag = tag 'sin valor
            objeto = Textbox

        ElseIf id_cuadro_herramienta = 5 Then
            'buttom
            Dim Textbox = New Button
            Textbox.Name = nombre
            'texto
            Textbox.Text = texto
            Textbox.Tag = tag

            Textbox.Dock = DockStyle.Fill
            Textbox.Margin = New Padding(1)
            Textbox.FlatStyle = FlatStyle.Flat
            Textbox.FlatAppearance.MouseOverBackColor = Color.PaleGreen
            Textbox.FlatAppearance.BorderSize = 1
            Textbox.FlatAppearance.BorderColor = Color.DarkGray
            Textbox.BackColor = Color.Transparent
            Textbox.TextAlign = ContentAlignment.MiddleCenter
            objeto = Textbox

        ElseIf id_cuadro_herramienta = 6 Then
            'CHECKBOX
            Dim CheckBox = New CheckBox
            CheckBox.Name = nombre
            'texto
            CheckBox.Text = texto
            CheckBox.Dock = DockStyle.Fill
            CheckBox.Margin = New Padding(1)
            CheckBox.TextAlign = ContentAlignment.MiddleCenter
            CheckBox.Tag = tag 'sin valor
            CheckBox.Checked = False
            objeto = CheckBox

        ElseIf id_cuadro_herramienta = 7 Then
            'toolstrip
            Dim Textbox = New ToolStrip
            Textbox.Name = nombre
            Textbox.Dock = DockStyle.Fill
            Textbox.Margin = New Padding(1)

            Textbox.Tag = tag
            objeto = Textbox
        ElseIf id_cuadro_herramienta = 9 Then
            'ListBox
            Dim Textbox = New ListBox
            Textbox.Name = nombre
            Textbox.Dock = DockStyle.Fill
            Textbox.Margin = New Padding(1)
            Textbox.Tag = tag
            objeto = Textbox

        End If
        Return objeto
    End Function
    ''' <summary>
    ''' Inserts a new course from the entry fields; when insert_tabla reports a non-zero result, it
    ''' announces this and rebuilds the course grid. datos_curso(0) leaves out tb_id_curso, so a
    ''' course loaded into the form is inserted as a new row rather than overwritten.
    ''' </summary>
    Private Sub bt_añadir_curso(sender As Object, e As EventArgs)
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dt As New DataTable
        dt = datos_curso(0)


        Dim resultado As String = "0"

        resultado = c.insert_tabla(dt, "cursos")

        ' A zero result means no insert was reported: no message appears and the grid stays as it
        ' was.
        If resultado <> 0 Then

            MsgBox("Se ha añadido un nuevo curso")


            ' Rebuilding re-runs consulta_cursos and resets dt_copy, dt_filtrar and dt_original,
            ' so any active text or validity filter is dropped even though the search box keeps
            ' its text.
            gb_relacion_cursos.Controls.Clear()
            Dim dgv_cursos As New DataGridView
            Dim consulta = consulta_cursos()

            dgv_cursos = dgv_relacion_cursos(consulta)
            gb_relacion_cursos.Controls.Add(dgv_cursos)
        End If


    End Sub
    ''' <summary>
    ''' Filters the course grid by the words typed in the search box. The grid is found again inside
    ''' gb_relacion_cursos; if none is there, the placeholder grid receives the data and nothing on
    ''' screen changes. Errors from building or running the filter expression are shown in a message
    ''' box instead of escaping the event.
    ''' </summary>
    Private Sub bt_buscar_curso_por_texto(sender As Object, e As EventArgs)
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Try

            Dim dgv_relacion As New DataGridView
            For Each dgv As DataGridView In c.ObtenerControles(Of DataGridView)(gb_relacion_cursos)
                dgv_relacion = dgv
            Next

            Dim textboxActivo As New TextBox
            ' sender must be the search TextBox, because GetFiltroDatagrid reads its Text
            ' directly.
            textboxActivo = sender


            Dim dt_copy_filtrado As New DataTable
            dt_copy_filtrado = GetFiltroDatagrid(textboxActivo)

            Dim bs As New BindingSource
            bs.DataSource = dt_copy_filtrado

            dgv_relacion.DataSource = bs
        Catch ex As Exception
            MsgBox("No se puede realizar la búsqueda por: " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Shared handler for the two validity buttons, told apart by Name. bt_ver_todos restores the
    ''' full table; the date it passes plays no part, because opcion 0 discards the selection.
    ''' bt_ver_solo_vigentes keeps courses whose end date is today or later, or unset. Any other
    ''' sender leaves dt_copy_filtrado as an empty table, and the grid goes blank.
    ''' </summary>
    Private Sub bt_buscar_curso_por_vigencia(sender As Object, e As EventArgs)
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim boton_activo As New Button
        boton_activo = sender
        Try

            Dim dgv_relacion As New DataGridView
            For Each dgv As DataGridView In c.ObtenerControles(Of DataGridView)(gb_relacion_cursos)
                dgv_relacion = dgv
            Next

            Dim dt_copy_filtrado As New DataTable

            If boton_activo.Name = "bt_ver_todos" Then
                dt_copy_filtrado = GetFiltroVigentes("1970-01-01", 0)
            ElseIf boton_activo.Name = "bt_ver_solo_vigentes" Then
                ' Today's date is written into the filter expression as yyyy-MM-dd text.
                dt_copy_filtrado = GetFiltroVigentes(Now.ToString("yyyy-MM-dd"), 1)
            End If

            Dim bs As New BindingSource
            bs.DataSource = dt_copy_filtrado

            dgv_relacion.DataSource = bs
        Catch ex As Exception
            MsgBox("No se puede realizar la búsqueda por: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Updates the selected course with every entry field. The id read from tb_id_curso is the key
    ''' given to update_tabla; datos_curso(1) also sends the same id as an id_curso column.
    ''' </summary>
    Private Sub bt_actualizar_cursos(sender As Object, e As EventArgs)
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim tb_id_curso As New TextBox
        ' The loop stops at the first box named tb_id_curso; if none is found, the placeholder box
        ' has empty Text, and the empty-id check below cancels.
        For Each control As Control In c.ObtenerControles(Of TextBox)(gb_datos_principales)
            Dim tb = New TextBox
            tb = control
            Select Case tb.Name
                Case "tb_id_curso"
                    tb_id_curso = control
                    Exit For
            End Select
        Next
        'creo datatable con los datos del curso a actualizar
        Dim dt As New DataTable
        dt = datos_curso(1)

        Dim id_curso = tb_id_curso.Text
        ' An empty id box (no course chosen, e.g. after Limpiar) has no course to update.
        If id_curso = "" Then
            MsgBox("Seleccione primero un curso. Proceso cancelado")
            Exit Sub
        End If

        Dim resultado As String
        ' update_tabla receives the table, the key column and the key value separately. A non-zero
        ' result brings the message and the grid rebuild; zero leaves everything as it is.
        resultado = c.update_tabla(dt, "cursos", "id_curso", id_curso)

        If resultado <> 0 Then
            MsgBox("Se han modificado los datos del curso")
            gb_relacion_cursos.Controls.Clear()
            Dim dgv_cursos As New DataGridView
            Dim consulta = consulta_cursos()

            dgv_cursos = dgv_relacion_cursos(consulta)
            gb_relacion_cursos.Controls.Add(dgv_cursos)
        End If
    End Sub
    ''' <summary>
    ''' Changes only the end date of the selected course. It first requires every check box in the
    ''' data area to be checked; only ck_f_fin_vigencia exists there, and an unchecked box would
    ''' send an empty f_fin_vigencia.
    ''' </summary>
    Private Sub bt_añadir_f_fin_vigencia(sender As Object, e As EventArgs)


        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim tb_id_curso As New TextBox

        ' This check runs before the id lookup, so with the box unchecked the user sees the date
        ' message even when no course is selected.
        For Each control As Control In c.ObtenerControles(Of CheckBox)(gb_datos_principales)
            Dim ch = New CheckBox
            ch = control
            If ch.Checked = False Then
                MsgBox("No hay fecha que modificar. Proceso cancelado")
                Exit Sub
            End If

        Next
        For Each control As Control In c.ObtenerControles(Of TextBox)(gb_datos_principales)
            Dim tb = New TextBox
            tb = control

            Select Case tb.Name
                Case "tb_id_curso"
                    tb_id_curso = control
                    Exit For
            End Select
        Next
        'creo datatable con los datos del curso a actualizar
        Dim dt As New DataTable
        ' datos_curso(2) builds a four-column row of f_fin_vigencia, fh_ult_edicion,
        ' cod_empleado_edicion and id_curso; none of the other course fields is sent.
        dt = datos_curso(2)

        Dim id_curso = tb_id_curso.Text
        ' An empty id box (no course chosen, e.g. after Limpiar) has no course to update.
        If id_curso = "" Then
            MsgBox("Seleccione primero un curso. Proceso cancelado")
            Exit Sub
        End If

        Dim resultado As String
        resultado = c.update_tabla(dt, "cursos", "id_curso", id_curso)

        If resultado <> 0 Then
            MsgBox("Se ha modificado la fecha de fin de vigencia")
            gb_relacion_cursos.Controls.Clear()
            Dim dgv_cursos As New DataGridView
            Dim consulta = consulta_cursos()

            dgv_cursos = dgv_relacion_cursos(consulta)
            gb_relacion_cursos.Controls.Add(dgv_cursos)
        End If
    End Sub

    ''' <summary>
    ''' Reads the entry controls and returns a one-row DataTable shaped for the operation. opcion 0
    ''' is the insert (17 columns with creation and edit stamps), 1 is the full update (16 columns
    ''' ending in id_curso) and 2 is the end-date change (4 columns). Any other value returns a
    ''' table with no columns or rows. The column names are what insert_tabla and update_tabla
    ''' receive along with the table name cursos.
    ''' </summary>
    Public Function datos_curso(opcion As Integer) As DataTable


        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tb_id_curso As New TextBox
        Dim tb_curso As New TextBox
        Dim tb_descripcion As New TextBox
        Dim tb_delegacion As New TextBox
        Dim tb_clientes As New TextBox
        Dim tb_siglas As New TextBox
        Dim tb_periodo_validez As New TextBox
        Dim tb_curso_remplaza As New TextBox
        Dim tb_horas_duracion As New TextBox
        Dim dtp_f_inicio_vigencia As New DateTimePicker
        Dim dtp_f_fin_vigencia As New DateTimePicker
        Dim ck_f_fin_vigencia As New CheckBox
        Dim tb_nombre_mostar As New TextBox
        Dim tb_tipo_curso As New TextBox
        Dim tb_observaciones As New TextBox

        ' Controls are located through the open form named SeleccionPersonal, not through this
        ' form's own group box. If no open form has that name, the search runs over a new empty
        ' Form, every lookup below finds nothing, and the row is built from the blank placeholder
        ' controls.
        Dim formulario_principal As New Form
        For Each f As Form In Application.OpenForms
            If f.Name = "SeleccionPersonal" Then
                formulario_principal = f
                Exit For
            End If
        Next

        'Rellena los datos de la tabla
        Dim gb_datos_principales As New GroupBox
        For Each box As GroupBox In c.ObtenerControles(Of GroupBox)(formulario_principal)
            If box.Name = "gb_datos_principales" Then
                gb_datos_principales = box
                Exit For
            End If
        Next

        ' Lookups go by Name. A box missing from the results keeps its placeholder with empty
        ' Text, which turns into an empty string in the row rather than an error.
        For Each control As Control In c.ObtenerControles(Of TextBox)(gb_datos_principales)
            Dim tb = New TextBox
            tb = control
            Select Case tb.Name
                Case "tb_id_curso"
                    tb_id_curso = control
                Case "tb_curso"
                    tb_curso = control
                Case "tb_descripcion"
                    tb_descripcion = control
                Case "tb_siglas"
                    tb_siglas = control
                Case "tb_horas_duracion"
                    tb_horas_duracion = control
                Case "tb_nombre_mostar"
                    tb_nombre_mostar = control
                Case "tb_observaciones"
                    tb_observaciones = control
                Case "tb_delegacion"
                    tb_delegacion = control
                Case "tb_clientes"
                    tb_clientes = control
                Case "tb_periodo_validez"
                    tb_periodo_validez = control
                Case "tb_curso_remplaza"
                    tb_curso_remplaza = control
                Case "tb_tipo_curso"
                    tb_tipo_curso = control
            End Select
        Next
        For Each control As Control In c.ObtenerControles(Of DateTimePicker)(gb_datos_principales)
            Dim dtp = New DateTimePicker
            dtp = control
            Select Case dtp.Name
                Case "dtp_f_inicio_vigencia"
                    dtp_f_inicio_vigencia = control
                Case "dtp_f_fin_vigencia"
                    dtp_f_fin_vigencia = control


            End Select
        Next
        For Each control As Control In c.ObtenerControles(Of CheckBox)(gb_datos_principales)
            Dim chk = New CheckBox
            chk = control
            Select Case chk.Name
                Case "ck_f_fin_vigencia"
                    ck_f_fin_vigencia = control

            End Select
        Next


        ' IIf evaluates both branches, and for a text box either branch gives the same text, so an
        ' empty box yields the empty string.
        Dim col_id_curso As String = IIf(tb_id_curso.TextLength > 0, tb_id_curso.Text, "")
        Dim col_curso As String = IIf(tb_curso.TextLength > 0, tb_curso.Text, "")
        Dim col_descripcion As String = IIf(tb_descripcion.TextLength > 0, tb_descripcion.Text, "")
        Dim col_siglas As String = IIf(tb_siglas.TextLength > 0, tb_siglas.Text, "")
        Dim col_horas_duracion As String = IIf(tb_horas_duracion.TextLength > 0, tb_horas_duracion.Text, "")

        Dim col_nombre_mostrar As String = IIf(tb_nombre_mostar.TextLength > 0, tb_nombre_mostar.Text, "")
        Dim col_observaciones As String = IIf(tb_observaciones.TextLength > 0, tb_observaciones.Text, "")
        ' Dates are sent as yyyy-MM-dd text. The start date is always sent, taken from the picker
        ' even if the user never changed it.
        Dim col_f_inicio_vigencia As String = dtp_f_inicio_vigencia.Value.ToString("yyyy-MM-dd")
        Dim col_f_fin_vigencia As String = ""

        ' The end date is sent only when its check box is checked; otherwise col_f_fin_vigencia
        ' stays the empty string, whatever date the hidden picker holds.
        If ck_f_fin_vigencia.Checked = True Then
            col_f_fin_vigencia = dtp_f_fin_vigencia.Value.ToString("yyyy-MM-dd")
        End If

        ' id_dato converts each autocomplete box's text, and the result goes into the matching id
        ' column: delegation, client, validity period, replacement course and course type.
        Dim id_delegacion = c.id_dato(tb_delegacion.Text)
        Dim id_cliente = c.id_dato(tb_clientes.Text)
        Dim id_periodo_validez = c.id_dato(tb_periodo_validez.Text)
        Dim id_curso_remplaza = c.id_dato(tb_curso_remplaza.Text)
        Dim id_tipo_curso = c.id_dato(tb_tipo_curso.Text)


        Dim dt_curso As New DataTable
        Select Case opcion

            Case 0 'Insderta un nuevo curso        
                dt_curso.Columns.Add("curso")
                dt_curso.Columns.Add("descripcion")
                dt_curso.Columns.Add("siglas")
                dt_curso.Columns.Add("horas_duracion")
                dt_curso.Columns.Add("nombre_mostrar")
                dt_curso.Columns.Add("observaciones")
                dt_curso.Columns.Add("f_ini_vigencia")
                dt_curso.Columns.Add("f_fin_vigencia")
                dt_curso.Columns.Add("id_delegacion")
                dt_curso.Columns.Add("id_cliente")
                dt_curso.Columns.Add("id_periodo_validez")
                dt_curso.Columns.Add("id_curso_reemplaza")
                dt_curso.Columns.Add("id_tipo_curso")
                dt_curso.Columns.Add("fh_ult_edicion")
                dt_curso.Columns.Add("cod_empleado_edicion")
                dt_curso.Columns.Add("fh_creacion")
                dt_curso.Columns.Add("cod_empleado_creacion")

                ' Values are added by position, so this argument order must match the Columns.Add
                ' order above. Now and _auth_id fill both the edit stamps and the creation stamps.
                dt_curso.Rows.Add(col_curso, col_descripcion, col_siglas, col_horas_duracion, col_nombre_mostrar, col_observaciones, col_f_inicio_vigencia, col_f_fin_vigencia,
                                          id_delegacion, id_cliente, id_periodo_validez, id_curso_remplaza, id_tipo_curso, Now, _auth_id, Now, _auth_id)

            Case 1 'Actualiza los datos del curso seleccionado
                dt_curso.Columns.Add("curso")
                dt_curso.Columns.Add("descripcion")
                dt_curso.Columns.Add("siglas")
                dt_curso.Columns.Add("horas_duracion")
                dt_curso.Columns.Add("nombre_mostrar")
                dt_curso.Columns.Add("observaciones")
                dt_curso.Columns.Add("f_ini_vigencia")
                dt_curso.Columns.Add("f_fin_vigencia")
                dt_curso.Columns.Add("id_delegacion")
                dt_curso.Columns.Add("id_cliente")
                dt_curso.Columns.Add("id_periodo_validez")
                dt_curso.Columns.Add("id_curso_reemplaza")
                dt_curso.Columns.Add("id_tipo_curso")

                dt_curso.Columns.Add("fh_ult_edicion")
                dt_curso.Columns.Add("cod_empleado_edicion")
                dt_curso.Columns.Add("id_curso")

                ' Same order as the columns: the 13 field values, then the edit time and the
                ' editor, and finally col_id_curso.
                dt_curso.Rows.Add(col_curso, col_descripcion, col_siglas, col_horas_duracion, col_nombre_mostrar, col_observaciones, col_f_inicio_vigencia, col_f_fin_vigencia,
                                 id_delegacion, id_cliente, id_periodo_validez, id_curso_remplaza, id_tipo_curso, Now, _auth_id, col_id_curso)

            Case 2 'Actualiza la fecha de fin de vigencia

                dt_curso.Columns.Add("f_fin_vigencia")
                dt_curso.Columns.Add("fh_ult_edicion")
                dt_curso.Columns.Add("cod_empleado_edicion")
                dt_curso.Columns.Add("id_curso")

                ' When called from bt_añadir_f_fin_vigencia, f_fin_vigencia here is always a date,
                ' because that handler cancels while the check box is unchecked.
                dt_curso.Rows.Add(col_f_fin_vigencia, Now, _auth_id, col_id_curso)

        End Select
        Return dt_curso
    End Function
    ''' <summary>
    ''' Clears every entry field by resetting its Text. It finds the controls the same way
    ''' datos_curso does, through the open form named SeleccionPersonal, so the same cases apply: a
    ''' control that is not found is a placeholder, and the visible box keeps its text.
    ''' ck_f_fin_vigencia is located, but its Checked state is left as it is.
    ''' </summary>
    Public Sub limpiar_datos(sender As Object, e As EventArgs)

        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tb_id_curso As New TextBox
        Dim tb_curso As New TextBox
        Dim tb_descripcion As New TextBox
        Dim tb_delegacion As New TextBox
        Dim tb_clientes As New TextBox
        Dim tb_siglas As New TextBox
        Dim tb_periodo_validez As New TextBox
        Dim tb_curso_remplaza As New TextBox
        Dim tb_horas_duracion As New TextBox
        Dim dtp_f_inicio_vigencia As New DateTimePicker
        Dim dtp_f_fin_vigencia As New DateTimePicker
        Dim ck_f_fin_vigencia As New CheckBox
        Dim tb_nombre_mostar As New TextBox
        Dim tb_tipo_curso As New TextBox
        Dim tb_observaciones As New TextBox

        Dim formulario_principal As New Form
        For Each f As Form In Application.OpenForms
            If f.Name = "SeleccionPersonal" Then
                formulario_principal = f
                Exit For
            End If
        Next

        'Rellena los datos de la tabla
        Dim gb_datos_principales As New GroupBox
        For Each box As GroupBox In c.ObtenerControles(Of GroupBox)(formulario_principal)
            If box.Name = "gb_datos_principales" Then
                gb_datos_principales = box
                Exit For
            End If
        Next

        For Each control As Control In c.ObtenerControles(Of TextBox)(gb_datos_principales)
            Dim tb = New TextBox
            tb = control
            Select Case tb.Name
                Case "tb_id_curso"
                    tb_id_curso = control
                Case "tb_curso"
                    tb_curso = control
                Case "tb_descripcion"
                    tb_descripcion = control
                Case "tb_siglas"
                    tb_siglas = control
                Case "tb_horas_duracion"
                    tb_horas_duracion = control
                Case "tb_nombre_mostar"
                    tb_nombre_mostar = control
                Case "tb_observaciones"
                    tb_observaciones = control
                Case "tb_delegacion"
                    tb_delegacion = control
                Case "tb_clientes"
                    tb_clientes = control
                Case "tb_periodo_validez"
                    tb_periodo_validez = control
                Case "tb_curso_remplaza"
                    tb_curso_remplaza = control
                Case "tb_tipo_curso"
                    tb_tipo_curso = control
            End Select
        Next
        For Each control As Control In c.ObtenerControles(Of DateTimePicker)(gb_datos_principales)
            Dim dtp = New DateTimePicker
            dtp = control
            Select Case dtp.Name
                Case "dtp_f_inicio_vigencia"
                    dtp_f_inicio_vigencia = control
                Case "dtp_f_fin_vigencia"
                    dtp_f_fin_vigencia = control


            End Select
        Next
        For Each control As Control In c.ObtenerControles(Of CheckBox)(gb_datos_principales)
            Dim chk = New CheckBox
            chk = control
            Select Case chk.Name
                Case "ck_f_fin_vigencia"
                    ck_f_fin_vigencia = control

            End Select
        Next
        ' Emptying the id box means the update and end-date handlers cancel with their message,
        ' and the employee list queries with NULL and returns no rows.
        tb_id_curso.ResetText()
        tb_curso.ResetText()
        tb_descripcion.ResetText()
        tb_siglas.ResetText()
        tb_horas_duracion.ResetText()
        tb_nombre_mostar.ResetText()
        tb_observaciones.ResetText()
        dtp_f_inicio_vigencia.ResetText()
        dtp_f_fin_vigencia.ResetText()
        tb_delegacion.ResetText()
        tb_clientes.ResetText()
        tb_periodo_validez.ResetText()
        tb_curso_remplaza.ResetText()
        tb_tipo_curso.ResetText()

    End Sub
    ''' <summary>
    ''' Clears the search box by resetting every text box in the clicked button's parent panel. The
    ''' resulting TextChanged re-runs bt_buscar_curso_por_texto with empty text, which puts
    ''' dt_original back in the grid. sender must be a Button whose Parent is a TableLayoutPanel.
    ''' </summary>
    Public Sub limpiar_datos_buscador(sender As Object, e As EventArgs)
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim boton_activo As New Button
        boton_activo = sender

        Dim encabezado As New TableLayoutPanel
        encabezado = boton_activo.Parent
        For Each textbox As TextBox In c.ObtenerControles(Of TextBox)(encabezado)
            textbox.ResetText()
        Next

    End Sub

    ''' <summary>
    ''' Query behind the course grid: every course with the names of its delegation, client,
    ''' validity period and course type joined in. When the joined delegation or client name is
    ''' null, the text CC is shown instead, and curso_reemplaza is the raw id, not a name. Its text
    ''' columns are the ones GetFiltroDatagrid searches, and f_fin_vigencia is the column
    ''' GetFiltroVigentes compares.
    ''' </summary>
    Public Function consulta_cursos() As String

        Dim consulta As String

        consulta = "SELECT 
c.id_curso,
IF(ISNULL(d.delegacion), 'CC', d.delegacion) as delegacion,
IF(ISNULL(cl.cliente), 'CC', cl.cliente) as cliente,
c.siglas,
v.periodo_validez,
c.curso,
c.id_curso_reemplaza as curso_reemplaza,
c.horas_duracion,
c.descripcion,
t.tipo_curso,
c.observaciones,
c.f_ini_vigencia,
c.f_fin_vigencia
FROM cursos as c
LEFT JOIN periodos_validez as v on v.id_periodo_validez=c.id_periodo_validez
LEFT JOIN delegaciones as d on d.id_delegacion=c.id_delegacion
LEFT JOIN tipos_cursos as t on t.id_tipo_curso=c.id_tipo_curso
LEFT JOIN clientes as cl on cl.id_cliente=c.id_cliente;"

        Return consulta


    End Function


    ''' <summary>
    ''' Builds a DataTable filter from the search text and returns the matching rows of dt_filtrar,
    ''' also storing them in dt_copy. Each space-separated word must appear (LIKE '%word%') in at
    ''' least one String column, and every word must match. With String columns curso and siglas,
    ''' the text "prl altura" gives (curso like '%prl%' or siglas like '%prl%')and (curso like
    ''' '%altura%' or siglas like '%altura%').
    ''' </summary>
    Public Function GetFiltroDatagrid(tb As TextBox) As DataTable
        Dim filtrado As New DataTable

        filtrado = dt_copy.Copy()

        ' The split is on single spaces, so "a  b" gives three words with an empty one in the
        ' middle, and an empty word becomes like '%%', which matches every non-null string.
        Dim num_filtros As Integer = tb.Text.ToString.Split(" ").Count

        Dim consulta As String = ""
        Dim OR_filtros As String = ""
        Dim columna_nombre As String = ""

        For i = 0 To num_filtros - 1
            ' Quotes are doubled for the filter's string literal, and [, ], * and % are wrapped in
            ' brackets so they match literally. For example, the word o'50% becomes o''50[%].
            Dim filtrado_parcial As String = System.Text.RegularExpressions.Regex.Replace(tb.Text.ToString.Split(" ")(i).Replace("'", "''"), "[\[\]*%]", "[$0]")
            If i = 0 Then
                Dim col_num As Integer = 0
                ' columna_nombre is overwritten for every column, String or not, so after the loop
                ' it holds the last column's name, and Select below uses that name as the sort
                ' key.
                For Each column As DataColumn In filtrado.Columns
                    columna_nombre = column.ColumnName
                    ' Only String columns take part; numeric and date columns are never searched.
                    If column.DataType = System.Type.GetType("System.String") Then

                        If col_num = 0 Then
                            OR_filtros = columna_nombre & " like '%" & filtrado_parcial & "%'"
                        Else
                            OR_filtros = OR_filtros & " or " & columna_nombre & " like '%" & filtrado_parcial & "%'"
                        End If
                        col_num = col_num + 1
                    End If
                Next
                consulta = "(" & OR_filtros & ")"

            Else

                Dim col_num As Integer = 0
                For Each column As DataColumn In filtrado.Columns
                    columna_nombre = column.ColumnName
                    If column.DataType = System.Type.GetType("System.String") Then

                        If col_num = 0 Then
                            OR_filtros = columna_nombre & " like '%" & filtrado_parcial & "%'"
                        Else
                            OR_filtros = OR_filtros & " or " & columna_nombre & " like '%" & filtrado_parcial & "%'"
                        End If
                        col_num = col_num + 1
                    End If
                Next

                consulta = consulta & "and (" & OR_filtros & ")"
            End If

        Next

        Dim TablaFiltrada As DataTable = dt_copy.Clone

        ' Rows always come from dt_filtrar, the unfiltered load copy, so each keystroke filters
        ' the full table, and a validity filter applied earlier is not kept.
        Dim Rows() As DataRow = dt_filtrar.Select(consulta, columna_nombre)

        For Each Row As DataRow In Rows
            TablaFiltrada.ImportRow(Row)
        Next

        ' Empty text returns a copy of dt_original instead of the selection, so all rows come back
        ' in their loaded order.
        If tb.Text = "" Then
            dt_copy = dt_original.Copy
        Else
            dt_copy = TablaFiltrada.Copy()
        End If


        Return dt_copy
    End Function

    ''' <summary>
    ''' Keeps courses whose f_fin_vigencia is on or after hoy, or null, sorted by that column.
    ''' opcion 1 stores and returns that selection. opcion 0 stores and returns a copy of
    ''' dt_original and discards the selection, so hoy plays no part there. Any other opcion leaves
    ''' dt_copy as it was.
    ''' </summary>
    Public Function GetFiltroVigentes(hoy As String, opcion As Integer) As DataTable
        Dim filtrado As New DataTable
        filtrado = dt_copy.Copy()

        Dim TablaFiltrada As DataTable = dt_copy.Clone

        ' The date is compared as a quoted yyyy-MM-dd literal inside the expression; rows come
        ' from dt_filtrar, so a text filter applied earlier is not kept.
        Dim Rows() As DataRow = dt_filtrar.Select(" f_fin_vigencia >= '" & hoy & "' or f_fin_vigencia IS NULL ", "f_fin_vigencia")


        For Each Row As DataRow In Rows
            TablaFiltrada.ImportRow(Row)
        Next

        If opcion = 0 Then
            dt_copy = dt_original.Copy()
        ElseIf opcion = 1 Then
            dt_copy = TablaFiltrada.Copy()
        End If


        Return dt_copy
    End Function

    ''' <summary>
    ''' Lists the employees who hold the course in tb_id_curso, or any course compatible with it,
    ''' together with counts, in a new panel in gb_otros_datos. Earlier panels there are removed
    ''' first, so one result panel shows at a time, and bt_imprimir_excel finds this grid.
    ''' </summary>
    Public Sub bt_empleados_curso_seleccionado(sender As Object, e As EventArgs)
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim n As New Formatos_dtg(_permisos, _auth_id)

        Dim boton_activo As New Button
        boton_activo = sender

        Dim id_curso As String
        Dim consulta_empleados_del_curso As String

        For Each panel As Control In c.ObtenerControles(Of TableLayoutPanel)(gb_otros_datos)
            Dim tlp As New TableLayoutPanel
            tlp = panel
            gb_otros_datos.Controls.Remove(tlp)
        Next

        Dim tb_id_curso As New TextBox

        For Each control As Control In c.ObtenerControles(Of TextBox)(gb_datos_principales)
            If control.Name = "tb_id_curso" Then
                tb_id_curso = control
                Exit For
            End If
        Next

        id_curso = tb_id_curso.Text
        Dim id_curso_num As Integer
        ' The id is parsed to an integer before it goes into the SQL text, and anything else
        ' becomes the SQL keyword NULL. For example, "12" gives SET @id_curso = 12, while an empty
        ' box gives SET @id_curso = NULL, which matches no course, so the grid comes back empty.
        If Integer.TryParse(id_curso, id_curso_num) Then
            id_curso = id_curso_num.ToString
        Else
            id_curso = "NULL"
        End If

        ' The text holds a SET of the @id_curso session variable, followed by the query that reads
        ' it. Compatible courses are those sharing the chosen course's concatenar value in
        ' cptcn_formacion_cursos_compatibles, plus the course itself, and only uploads with
        ' id_estado 3 count. There is one row per employee, with f_vencimiento equal to
        ' f_realizacion plus the course's int_dias.
        consulta_empleados_del_curso = "SET @id_curso = " & id_curso & ";
with d as (SELECT e.cod_empleado, e.cod_RRHH, REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(UCASE(e.apellidos), 'Á', 'A'), 'É','E'), 'Í', 'I'), 'Ó', 'O'), 'Ú','U') as apellidos, 
REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(UCASE(e.nombre), 'Á', 'A'), 'É','É'), 'Í', 'I'), 'Ó', 'O'), 'Ú','U') as nombre, e.nacionalidad,	e.permiso_residencia, e.sexo, e.id_estado_civil, 
e_c.estado_civil, e.num_seg_soc, e.dni, e.dni_num, e.dni_sf, DATE_FORMAT(e.f_caducidad_dni, '%d/%m/%Y') as f_caducidad_dni, DATE_FORMAT(e.f_nacimiento, '%d/%m/%Y') as f_nacimiento, 
e.email_personal, e.tlf_personal_1, e.tlf_personal_2, e.tlf_emergencia, e.dir_pais_residencia, e.dir_CP, REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(e.dir_municipio, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') as dir_municipio, 
REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(e.dir_localidad, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') as dir_localidad, 
REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(e.dir_provincia, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') as dir_provincia, e.observaciones, REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(e.delegacion_domicilio, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') as delegacion_domicilio, 
REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(dlg_cc.delegacion, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') As delegacion_cc, 
REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(dlg_g.delegacion, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') As delegacion_gestion, DATE_FORMAT(e.f_rm, '%d/%m/%Y') as f_rm, 
e.periodicidad_rm, e.tipo_rm, e.e_m, e.recomendado,
est.id_estudio, e.estudio, 
e.observaciones_laborales, l.num_largo, l.num_corto, ccc.cuenta_cotizacion, 
e.id_email, e_z.email, e.observaciones_empresa, If(hc.f_baja IS NULL, if(hc.f_alta > NOW(), 'Prevision de entrada', if(hc.f_alta <= NOW(),'Alta', 'Sin Histórico')),if(hc.f_baja < NOW(),'En Cartera', 'Alta (con Baja planificada)')) as estado_empleado, emp_cc.empresa, DATE_FORMAT(hc.f_alta,'%d/%m/%Y') as f_alta, DATE_FORMAT(hc.f_baja,'%d/%m/%Y') as f_baja, oe.origen, GROUP_CONCAT(DISTINCT estu.estudio) AS estudios_todos, puestos.categoria_n, puestos.oficio_n, puestos.profesion_n, puestos.especialidad_n, puestos.puesto_solvirel, hc.f_alta AS f_contrato, hc.id_contrato FROM empleados AS e LEFT JOIN historico_lineas_empleados AS hl ON e.cod_empleado = hl.id_empleado AND (hl.f_fin IS NULL OR hl.f_fin > NOW()) AND hl.f_inicio <= NOW() LEFT JOIN lineas_telefonicas AS l ON hl.id_linea = l.id_linea LEFT JOIN historico_contratos AS hc ON hc.cod_empleado = e.cod_empleado AND hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 WHERE hc2.cod_empleado = e.cod_empleado) LEFT JOIN empleados AS emp_mod ON e.cod_empleado_mod = emp_mod.cod_empleado LEFT JOIN empleados AS emp_cre ON e.cod_empleado_creacion = emp_cre.cod_empleado LEFT JOIN origenes_empleados AS oe ON oe.id_origen = e.id_origen LEFT JOIN tipo_vias AS t_v ON e.id_tipo_via = t_v.id_tipo_via LEFT JOIN estados_civiles AS e_c ON e.id_estado_civil = e_c.id_estado_civil LEFT JOIN emails_zimbra AS e_z ON e.id_email = e_z.id_email LEFT JOIN estudios AS est ON est.id_estudio = e.id_estudio LEFT JOIN empleados_uploads_estudios AS rel_e_e ON rel_e_e.id_empleado = e.cod_empleado LEFT JOIN estudios AS estu ON estu.id_estudio = rel_e_e.id_estudio LEFT JOIN centros_cotizacion AS cc On cc.id_centro_cotizacion = hc.id_centro_cotizacion LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cc.id_cuenta_cotizacion LEFT JOIN empresas AS emp_cc ON emp_cc.id_empresa = ccc.id_empresa LEFT JOIN delegaciones AS dlg_cc ON dlg_cc.id_delegacion = ccc.id_delegacion LEFT JOIN empleados_dlg_gestion_ult AS edlg_u ON edlg_u.id_empleado = e.cod_empleado LEFT JOIN empleados_dlg_gestion AS edlg ON edlg.id_empleado_dlg_gestion = edlg_u.ult_id_empleado_dlg_gestion LEFT JOIN delegaciones AS dlg_g ON dlg_g.id_delegacion = edlg.id_delegacion LEFT JOIN excel_empleados_categoria_superior AS puestos ON e.cod_empleado = puestos.id_empleado
LEFT JOIN cptcn_nodos as n on n.cod_empleado=e.cod_empleado LEFT JOIN cptcn_nodo_estructura as es on es.id_nodo=n.id_nodo WHERE e.cod_empleado IN (SELECT e.cod_empleado FROM empleados_uploads_cursos AS uc	
LEFT JOIN empleados AS e ON e.cod_empleado = uc.id_empleado 
LEFT JOIN uploads AS u ON u.id_upload=uc.id_upload 
WHERE uc.id_curso IN (SELECT DISTINCT id_curso FROM cptcn_formacion_cursos_compatibles WHERE concatenar = (SELECT DISTINCT concatenar FROM cptcn_formacion_cursos_compatibles WHERE id_curso=@id_curso) UNION SELECT @id_curso )  and u.id_estado = 3 
ORDER BY uc.f_realizacion DESC) GROUP BY e.cod_empleado)
SELECT uc.id_upload, d.cod_empleado, UPPER(CONCAT(d.apellidos, ', ', d.nombre)) as nombre_completo, d.estado_empleado, d.cuenta_cotizacion, d.puesto_solvirel, GROUP_CONCAT(DISTINCT uc.id_curso) as id_curso, uc.f_realizacion, ADDDATE(uc.f_realizacion, v.int_dias) as f_vencimiento 
FROM empleados_uploads_cursos AS uc
LEFT JOIN d ON d.cod_empleado=uc.id_empleado	
LEFT JOIN cursos AS c ON c.id_curso = uc.id_curso 
LEFT JOIN uploads AS u ON u.id_upload=uc.id_upload 
LEFT JOIN periodos_validez AS v ON v.id_periodo_validez=c.id_periodo_validez
WHERE uc.id_curso IN (SELECT DISTINCT id_curso FROM cptcn_formacion_cursos_compatibles WHERE concatenar = (SELECT DISTINCT concatenar FROM cptcn_formacion_cursos_compatibles WHERE id_curso=@id_curso) UNION SELECT @id_curso ) and u.id_estado = 3 
GROUP BY cod_empleado
ORDER BY uc.f_realizacion DESC"

        Dim tlp_otros_datos As New TableLayoutPanel
        tlp_otros_datos.Location = New Point(1, 1)
        tlp_otros_datos.Name = "tlp_otros_datos"
        tlp_otros_datos.ColumnCount = 10
        tlp_otros_datos.RowCount = 2
        tlp_otros_datos.AutoSize = True
        tlp_otros_datos.AutoSizeMode = AutoSizeMode.GrowAndShrink

        ' Row 0 is a fixed 35-pixel strip for the counters. Row 1 is the only percentage row, so
        ' it takes all the remaining height for the grid.
        For i = 0 To tlp_otros_datos.RowCount - 1
            If i = 0 Then
                tlp_otros_datos.RowStyles.Add(New RowStyle(SizeType.Absolute, 35))
            Else
                tlp_otros_datos.RowStyles.Add(New RowStyle(SizeType.Percent, 1))
            End If
        Next

        ' Ten equal column weights of 0.1; the counters use columns 0 to 3, and the grid spans all
        ' ten.
        For i = 0 To tlp_otros_datos.ColumnCount - 1
            tlp_otros_datos.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, (1 / tlp_otros_datos.ColumnCount)))
        Next
        tlp_otros_datos.Dock = DockStyle.Fill

        Dim dgv_empleados_curso As New DataGridView
        dgv_empleados_curso = c.crear_dtg("dtg_empleados_curso")
        ' The Formatos_dtg handler is attached before DataSource is set, so it runs when this
        ' binding completes.
        AddHandler dgv_empleados_curso.DataBindingComplete, AddressOf n.dgv_DataBindingComplete_empleados_curso_seleccionado

        Dim dt_empleados_curso As New DataTable
        dt_empleados_curso = c.consulta_datatable(consulta_empleados_del_curso)
        Dim bs_empleados_curso As New BindingSource
        bs_empleados_curso.DataSource = dt_empleados_curso
        dgv_empleados_curso.DataSource = bs_empleados_curso

        Dim lb_total_empleados_curso As New Label
        lb_total_empleados_curso = c.nuevo_objeto(4, "lb_total_empleados_curso", "Total Empleados", 1)

        Dim lb_total_empleados_curso_vigente As New Label
        lb_total_empleados_curso_vigente = c.nuevo_objeto(4, "lb_total_empleados_curso_vigente", "Vigentes", 2)

        Dim tb_total_empleados_curso As New TextBox
        tb_total_empleados_curso = c.nuevo_objeto(2, "tb_total_empleados_curso", , 3)
        ' The total is the row count of the result, which holds one row per employee because the
        ' query groups by cod_empleado.
        tb_total_empleados_curso.Text = dt_empleados_curso.Rows.Count

        Dim tb_total_empleados_curso_vigente As New TextBox
        tb_total_empleados_curso_vigente = c.nuevo_objeto(2, "tb_total_empleados_curso_vigente", , 4)

        Dim dt_temporal As New DataTable
        dt_temporal = dt_empleados_curso.Clone
        ' The valid count keeps rows whose f_vencimiento is null or not earlier than the current
        ' moment, which is embedded in the expression as text.
        Dim Rows() As DataRow = dt_empleados_curso.Select("f_vencimiento >= '" & Now() & "' or f_vencimiento IS NULL")

        For Each Row As DataRow In Rows
            dt_temporal.ImportRow(Row)
        Next

        tb_total_empleados_curso_vigente.Text = dt_temporal.Rows.Count


        tlp_otros_datos.Controls.Add(lb_total_empleados_curso, 0, 0)
        tlp_otros_datos.SetColumnSpan(lb_total_empleados_curso, 1)

        tlp_otros_datos.Controls.Add(tb_total_empleados_curso, 1, 0)

        tlp_otros_datos.Controls.Add(lb_total_empleados_curso_vigente, 2, 0)
        tlp_otros_datos.SetColumnSpan(lb_total_empleados_curso_vigente, 1)
        tlp_otros_datos.Controls.Add(tb_total_empleados_curso_vigente, 3, 0)

        tlp_otros_datos.Controls.Add(dgv_empleados_curso, 0, 1)
        tlp_otros_datos.SetColumnSpan(dgv_empleados_curso, 10)

        gb_otros_datos.Controls.Add(tlp_otros_datos)

    End Sub

    ''' <summary>
    ''' Builds a matrix of active employees against the courses of the generic configuration chosen
    ''' in tb_configuraciones_genericas, with one column per course holding each employee's expiry
    ''' date, and shows it with a total in a new panel in gb_otros_datos. Existing panels are
    ''' removed before anything else, so an empty selection leaves gb_otros_datos empty.
    ''' </summary>
    Public Sub bt_empleados_curso_configuraciones_genericas(sender As Object, e As EventArgs)
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim n As New Formatos_dtg(_permisos, _auth_id)

        Dim boton_activo As New Button
        boton_activo = sender

        ' In the query text below, "" is the VB escape for one double quote, which delimits
        ' strings in the generated column code, and \' escapes a single quote inside the MySQL
        ' CONCAT literal.
        Dim query_conf_genericas As String


        Dim tb_configuraciones_genericas As New TextBox

        'Empiezo borrando los cuadros de otros datos publicada
        For Each Tablelayoutpanel As TableLayoutPanel In c.ObtenerControles(Of TableLayoutPanel)(gb_otros_datos)
            Dim tlp As New TableLayoutPanel
            tlp = Tablelayoutpanel
            gb_otros_datos.Controls.Remove(tlp)
        Next

        ' The box is looked up by Name inside gb_botones. An empty box ends the handler here,
        ' after the old panel is already gone.
        For Each control As Control In c.ObtenerControles(Of TextBox)(gb_botones)
            If control.Name = "tb_configuraciones_genericas" Then
                tb_configuraciones_genericas = control
                If tb_configuraciones_genericas.TextLength = 0 Then
                    Exit Sub
                End If
                Exit For
            End If
        Next
        ' empleados_activos is placed verbatim inside IN (...) in the query, so it must be a
        ' comma-separated list of employee codes.
        Dim empleados_activos As String = c.empleados_activos_10_años
        Dim id_configuracion_generica As String = c.id_dato(tb_configuraciones_genericas.Text)
        Dim id_conf_num As Integer
        ' Same guard as for the course id: only an integer reaches the SQL text. Anything else
        ' becomes NULL, which matches no configuration and leaves @sql NULL.
        If Integer.TryParse(id_configuracion_generica, id_conf_num) Then
            id_configuracion_generica = id_conf_num.ToString
        Else
            id_configuracion_generica = "NULL"
        End If
        ' Dynamic pivot run as a series of statements: GROUP_CONCAT builds one SUM(CASE ...)
        ' column per course of the configuration, named by nombre_mostrar or by the id when that
        ' is null. CONCAT wraps those columns into the full SELECT, and PREPARE and EXECUTE run
        ' it. Expiry is the latest realization date plus int_dias, or plus 50000 days when the
        ' course has no validity period. With no live courses, @sql stays NULL, CONCAT yields
        ' NULL, and there is no statement to prepare.
        query_conf_genericas = "SET @sql =NULL;
SET @id_formacion_configuracion_generica = " & id_configuracion_generica & ";
SELECT GROUP_CONCAT(DISTINCT CONCAT(' SUM(CASE WHEN b.id_curso = ""', a.id_curso, '"" THEN b.f_vencimiento ELSE NULL END) AS ""', a.id_curso, '""' )) INTO @sql 
FROM (SELECT DISTINCT IFNULL(c.nombre_mostrar, f.id_curso) as id_curso FROM cptcn_formacion_configuracion_generica_cursos as f LEFT JOIN cursos as c on c.id_curso=f.id_curso 
WHERE f.f_eliminar IS NULL AND f.id_formacion_configuracion_generica = @id_formacion_configuracion_generica ) as a;
	SET @sql = CONCAT( 'SELECT b.cod_empleado, b.nombre_completo, b.delegacion, b.estado, b.puesto_solvirel, b.cuenta_cotizacion, ', @sql, ' FROM 
(SELECT
	e.cod_empleado as cod_empleado,
	CONCAT(e.apellidos, \', \', e.nombre) as nombre_completo,
	e.dni,
	IFNULL(e.delegacion_gestion, IFNULL(e.delegacion_cc, e.delegacion_domicilio)) as delegacion,
	e.estado_empleado as estado,
	IFNULL(c.nombre_mostrar, uf.id_curso) as id_curso, 
	uf.f_realizacion,
	uf.f_vencimiento, 
	sum(if(DATEDIFF(uf.f_vencimiento, Now())>0, 1, 0)) as vigente,
    e.cuenta_cotizacion,  
    e.puesto_solvirel 
FROM
(SELECT e.cod_empleado, e.cod_RRHH, REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(UCASE(e.apellidos), \'Á\', \'A\'), \'É\',\'E\'), \'Í\', \'I\'), \'Ó\', \'O\'), \'Ú\',\'U\') as apellidos, 
REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(UCASE(e.nombre), \'Á\', \'A\'), \'É\',\'É\'), \'Í\', \'I\'), \'Ó\', \'O\'), \'Ú\',\'U\') as nombre, e.nacionalidad,	e.permiso_residencia, e.sexo, e.id_estado_civil, 
e_c.estado_civil, e.num_seg_soc, e.dni, e.dni_num, e.dni_sf, DATE_FORMAT(e.f_caducidad_dni, \'%d/%m/%Y\') as f_caducidad_dni, DATE_FORMAT(e.f_nacimiento, \'%d/%m/%Y\') as f_nacimiento, 
e.email_personal, e.tlf_personal_1, e.tlf_personal_2, e.tlf_emergencia, e.avisar_a, e.relacion_aa, e.id_tipo_via, t_v.tipo_via, e.dir_calle, e.dir_num, e.dir_piso, e.dir_pta, e.dir_bloque, 
e.dir_pais_residencia, e.dir_CP, REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(e.dir_municipio, \'á\', \'a\'), \'é\',\'e\'), \'í\', \'i\'), \'ó\', \'o\'), \'ú\',\'u\') as dir_municipio, 
REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(e.dir_localidad, \'á\', \'a\'), \'é\',\'e\'), \'í\', \'i\'), \'ó\', \'o\'), \'ú\',\'u\') as dir_localidad, 
REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(e.dir_provincia, \'á\', \'a\'), \'é\',\'e\'), \'í\', \'i\'), \'ó\', \'o\'), \'ú\',\'u\') as dir_provincia, e.observaciones, e.cc_banco, e.cc_iban, e.cc_entidad, 
e.cc_oficina, e.cc_dc, e.cc_cuenta, REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(e.delegacion_domicilio, \'á\', \'a\'), \'é\',\'e\'), \'í\', \'i\'), \'ó\', \'o\'), \'ú\',\'u\') as delegacion_domicilio, 
REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(dlg_cc.delegacion, \'á\', \'a\'), \'é\',\'e\'), \'í\', \'i\'), \'ó\', \'o\'), \'ú\',\'u\') As delegacion_cc, 
REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(dlg_g.delegacion, \'á\', \'a\'), \'é\',\'e\'), \'í\', \'i\'), \'ó\', \'o\'), \'ú\',\'u\') As delegacion_gestion, DATE_FORMAT(e.f_rm, \'%d/%m/%Y\') as f_rm, 
e.periodicidad_rm, e.tipo_rm, e.e_m, e.recomendado,
est.id_estudio, e.estudio, 
e.observaciones_laborales, l.num_largo, l.num_corto,
e.id_email, e_z.email, e.observaciones_empresa, If(hc.f_baja IS NULL, if(hc.f_alta > NOW(), \'Prevision de entrada\', if(hc.f_alta <= NOW(),\'Alta\', \'Sin Histórico\')),if(hc.f_baja < NOW(),\'En Cartera\', \'Alta (con Baja planificada)\')) as estado_empleado, 
emp_cc.empresa, DATE_FORMAT(hc.f_alta,\'%d/%m/%Y\') as f_alta, DATE_FORMAT(hc.f_baja,\'%d/%m/%Y\') as f_baja, oe.origen, GROUP_CONCAT(DISTINCT estu.estudio) AS estudios_todos, puestos.categoria_n, puestos.oficio_n, puestos.profesion_n, puestos.especialidad_n, puestos.puesto_solvirel, ccc.cuenta_cotizacion, 
DATE_FORMAT(e.updated_at, \'%Y/%m/%d %T\') as updated_at, DATE_FORMAT(e.created_at, \'%Y/%m/%d %T\') as created_at, emp_mod.nombre_completo AS cod_empleado_mod, emp_cre.nombre_completo AS cod_empleado_creacion, hc.f_alta AS f_contrato, hc.id_contrato, 1 AS tengo_permiso 
FROM empleados AS e LEFT JOIN historico_lineas_empleados AS hl ON e.cod_empleado = hl.id_empleado AND (hl.f_fin IS NULL OR hl.f_fin > NOW()) AND hl.f_inicio <= NOW() LEFT JOIN lineas_telefonicas AS l ON hl.id_linea = l.id_linea 
LEFT JOIN historico_contratos AS hc ON hc.cod_empleado = e.cod_empleado AND hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 WHERE hc2.cod_empleado = e.cod_empleado) LEFT JOIN empleados AS emp_mod ON e.cod_empleado_mod = emp_mod.cod_empleado LEFT JOIN empleados AS emp_cre ON e.cod_empleado_creacion = emp_cre.cod_empleado 
LEFT JOIN origenes_empleados AS oe ON oe.id_origen = e.id_origen LEFT JOIN tipo_vias AS t_v ON e.id_tipo_via = t_v.id_tipo_via LEFT JOIN estados_civiles AS e_c ON e.id_estado_civil = e_c.id_estado_civil LEFT JOIN emails_zimbra AS e_z ON e.id_email = e_z.id_email LEFT JOIN estudios AS est ON est.id_estudio = e.id_estudio 
LEFT JOIN empleados_uploads_estudios AS rel_e_e ON rel_e_e.id_empleado = e.cod_empleado LEFT JOIN estudios AS estu ON estu.id_estudio = rel_e_e.id_estudio LEFT JOIN centros_cotizacion AS cc On cc.id_centro_cotizacion = hc.id_centro_cotizacion LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cc.id_cuenta_cotizacion 
LEFT JOIN empresas AS emp_cc ON emp_cc.id_empresa = ccc.id_empresa LEFT JOIN delegaciones AS dlg_cc ON dlg_cc.id_delegacion = ccc.id_delegacion LEFT JOIN empleados_dlg_gestion_ult AS edlg_u ON edlg_u.id_empleado = e.cod_empleado LEFT JOIN empleados_dlg_gestion AS edlg ON edlg.id_empleado_dlg_gestion = edlg_u.ult_id_empleado_dlg_gestion 
LEFT JOIN delegaciones AS dlg_g ON dlg_g.id_delegacion = edlg.id_delegacion LEFT JOIN excel_empleados_categoria_superior AS puestos ON e.cod_empleado = puestos.id_empleado
WHERE e.cod_empleado IN (" & empleados_activos & ")  
GROUP BY e.cod_empleado
ORDER BY e.updated_at DESC) as e

	LEFT JOIN (SELECT u.id_empleado,  u.id_curso, max( u.f_realizacion ) AS f_realizacion,  ADDDATE(max(u.f_realizacion), IFNULL( v.int_dias, 50000 )) AS f_vencimiento 
	FROM empleados_uploads_cursos AS u  
LEFT JOIN cursos AS c ON c.id_curso = u.id_curso 
LEFT JOIN periodos_validez AS v ON v.id_periodo_validez = c.id_periodo_validez 
WHERE u.id_upload IS NOT NULL 
AND u.id_curso IN (SELECT DISTINCT id_curso FROM cptcn_formacion_cursos_compatibles WHERE concatenar IN (SELECT DISTINCT concatenar FROM cptcn_formacion_cursos_compatibles 
WHERE id_curso IN (SELECT id_curso FROM cptcn_formacion_configuracion_generica_cursos WHERE id_formacion_configuracion_generica = @id_formacion_configuracion_generica)) 
UNION SELECT id_curso FROM cptcn_formacion_configuracion_generica_cursos WHERE id_formacion_configuracion_generica = @id_formacion_configuracion_generica) GROUP BY u.id_empleado, id_curso ORDER BY u.id_empleado) AS uf on uf.id_empleado=e.cod_empleado 
    LEFT JOIN cursos as c on c.id_curso=uf.id_curso
GROUP BY
e.cod_empleado, uf.id_curso
HAVING cod_empleado > 10 AND nombre_completo IS NOT NULL) as b 
GROUP BY b.cod_empleado ORDER BY b.cod_empleado ASC');	
PREPARE stmt FROM @sql;
EXECUTE stmt;
DEALLOCATE PREPARE stmt;"

        ' Same two-row layout as the single-course panel, but with a total counter only, since
        ' each course has its own expiry column.
        Dim tlp_otros_datos As New TableLayoutPanel
        tlp_otros_datos.Location = New Point(1, 1)
        tlp_otros_datos.Name = "tlp_otros_datos"
        tlp_otros_datos.ColumnCount = 10
        tlp_otros_datos.RowCount = 2
        tlp_otros_datos.AutoSize = True
        tlp_otros_datos.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i = 0 To tlp_otros_datos.RowCount - 1
            If i = 0 Then
                tlp_otros_datos.RowStyles.Add(New RowStyle(SizeType.Absolute, 35))
            Else
                tlp_otros_datos.RowStyles.Add(New RowStyle(SizeType.Percent, 1))
            End If
        Next

        For i = 0 To tlp_otros_datos.ColumnCount - 1
            tlp_otros_datos.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, (1 / tlp_otros_datos.ColumnCount)))
        Next
        tlp_otros_datos.Dock = DockStyle.Fill

        Dim dgv_empleados_curso As New DataGridView
        dgv_empleados_curso = c.crear_dtg("dtg_empleados_curso")
        AddHandler dgv_empleados_curso.DataBindingComplete, AddressOf n.dgv_DataBindingComplete_empleados_configuraciones_genericas

        Dim dt_empleados_curso As New DataTable
        ' The HAVING clause leaves out employees with cod_empleado of 10 or less or with no name,
        ' so Total Empleados counts only the remaining rows.
        dt_empleados_curso = c.consulta_datatable(query_conf_genericas)
        Dim bs_empleados_curso As New BindingSource
        bs_empleados_curso.DataSource = dt_empleados_curso
        dgv_empleados_curso.DataSource = bs_empleados_curso

        Dim lb_total_empleados_curso As New Label
        lb_total_empleados_curso = c.nuevo_objeto(4, "lb_total_empleados_curso", "Total Empleados", 1)


        Dim tb_total_empleados_curso As New TextBox
        tb_total_empleados_curso = c.nuevo_objeto(2, "tb_total_empleados_curso", , 3)
        tb_total_empleados_curso.Text = dt_empleados_curso.Rows.Count


        tlp_otros_datos.Controls.Add(lb_total_empleados_curso, 0, 0)
        tlp_otros_datos.SetColumnSpan(lb_total_empleados_curso, 1)
        tlp_otros_datos.Controls.Add(tb_total_empleados_curso, 1, 0)


        tlp_otros_datos.Controls.Add(dgv_empleados_curso, 0, 1)
        tlp_otros_datos.SetColumnSpan(dgv_empleados_curso, 10)
        gb_otros_datos.Controls.Add(tlp_otros_datos)

    End Sub
    ''' <summary>
    ''' Exports the employee grid currently shown in gb_otros_datos to an Excel file named after the
    ''' selected course. The grid used is the last one found there. With no grid found, the
    ''' placeholder has no DataSource, and the user is told to run a search first.
    ''' </summary>
    Public Sub bt_imprimir_excel(sender As Object, e As EventArgs)

        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim n As New Formatos_dtg(_permisos, _auth_id)

        Dim boton_activo As New Button
        boton_activo = sender

        Dim dtg_empleados_curso As New DataGridView
        For Each dgv As DataGridView In c.ObtenerControles(Of DataGridView)(gb_otros_datos)
            dtg_empleados_curso = dgv
        Next

        Dim tb_id_curso As New TextBox
        For Each control As Control In c.ObtenerControles(Of TextBox)(gb_datos_principales)
            Dim tb = New TextBox
            tb = control
            Select Case tb.Name
                Case "tb_id_curso"
                    tb_id_curso = control
                    Exit For
            End Select
        Next
        Dim id_curso = tb_id_curso.Text
        ' Val turns an empty id box (no course chosen) into 0, so the check below still runs.
        Dim nombre_archivo As String = crear_fichero(Val(id_curso))


        ' The file name is built before this check and always comes from tb_id_curso, even for the
        ' generic-configuration grid; an empty id box gives 0 as the name prefix.
        If IsNothing(dtg_empleados_curso.DataSource) Then
            MsgBox("Busque primero los empleados del curso seleccionado. Proceso cancelado")
        Else
            Dim mensaje = excel_empleados_curso(dtg_empleados_curso, nombre_archivo)
        End If


    End Sub
    ''' <summary>
    ''' Builds the file name from the id, the display name and the date digits. For id 12 with
    ''' nombre_mostrar "Curso A.1" it gives 12_Curso A,1_ followed by the short date with its
    ''' slashes removed. Dots become commas so that no dot comes before the extension, and an empty
    ''' name drops both the name and its underscore. The date part follows the current culture's
    ''' short date format.
    ''' </summary>
    Public Function crear_fichero(id_curso As Integer) As String
        Dim c = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        ' id_curso is an Integer, so only digits reach the SQL text.
        Dim sql_nombre_curso As String = c.consulta_string("SELECT c.nombre_mostrar FROM cursos as c WHERE c.id_curso = " & id_curso, "nombre_mostrar")
        Dim hora As String = Now.ToShortDateString
        hora = hora.Replace("/", "")

        If sql_nombre_curso.Length = 0 Then
            sql_nombre_curso = ""
        Else
            sql_nombre_curso = sql_nombre_curso.Replace(".", ",") & "_"
        End If

        Dim nombre_archivo As String = id_curso & "_" & sql_nombre_curso & hora
        Return nombre_archivo
    End Function

    ''' <summary>
    ''' Copies the bound table into a DataSet and hands it to ArchivosExcel.excel_listados_curso
    ''' with the folder and the file name. It returns the .xlsx path it expects, or "Error - " plus
    ''' the message after logging the failure. dtg must be bound through a BindingSource over a
    ''' DataTable, as both employee grids are; any other binding makes the casts fail and lands in
    ''' the catch.
    ''' </summary>
    Public Function excel_empleados_curso(dtg As DataGridView, nombre_archivo As String) As String
        Dim c = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim seguimiento As String = ""
        Dim descripcion As String = ""
        Try

            Dim bs As BindingSource = New BindingSource
            Dim datatable As DataTable = New DataTable
            Dim DS As New DataSet
            bs = dtg.DataSource
            datatable = bs.DataSource
            ' Copy is needed because a DataTable can belong to only one DataSet; the grid's own
            ' table stays unattached.
            DS.Tables.Add(datatable.Copy())

            ' Checked again here because the folder may have been removed since Load created it.
            If Not System.IO.Directory.Exists(_ruta_formacion) Then
                System.IO.Directory.CreateDirectory(_ruta_formacion)
            End If
            Dim proceso As New System.Collections.Hashtable
            Dim Archivo As New ArchivosExcel(id_asunto_, _auth_id, id_cliente_)
            Archivo.excel_listados_curso(_ruta_formacion, nombre_archivo, DS)

            Return _ruta_formacion & nombre_archivo & ".xlsx"

        Catch ex As Exception
            MsgBox("Excepcion: " & ex.Message)
            ' Failures go to cptcn_log with single quotes replaced by double quotes so that the
            ' text fits inside the SQL string literals; _auth_id is inserted unquoted as the
            ' creator.
            Dim res = c.ejecutar_insert("INSERT INTO cptcn_log (descripcion, ex, e_crear, f_crear) VALUES ('" & descripcion.Replace("'", """") & "', '" & ex.Message.Replace("'", """") & "', " & _auth_id & ", Now())")
            Return "Error - " & ex.Message


        End Try

    End Function
End Class
