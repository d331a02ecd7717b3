' A form that links categories and roles either to the courses of one selection process (aplica =
' 1) or to generic training configurations (aplica = 2), keeping each link as a row of
' cptcn_formacion_aplica_a. On Load it checks a permission, fills cb_aplica for the chosen mode,
' adds a "+" and a "-" button and builds two group boxes of toggle buttons read from the category
' and role tables. Each toggle button carries its database id in Name and its marked state in Tag
' (1 marked). Adding and removing walk those buttons and insert or soft-delete one link row per
' marked button. The caller must set _auth_id, aplica, id_proceso_seleccion and optionally
' id_aplica before the form loads, since Load reads them; every database helper opens its own
' Conexion and closes it before returning.
Imports MySqlConnector
Public Class Configuracion_generica_cursos
    ''' <summary>
    ''' User id kept as text: Load passes it to the permission lookup, and it is converted with CInt
    ''' into e_crear and e_eliminar, so a non-numeric value makes adding and removing throw.
    ''' </summary>
    Public _auth_id As String
    Public _permisos As ArrayList
    ''' <summary>
    ''' Filled by Load; access is granted only when the list holds the exact text "Gestionar aplica
    ''' a".
    ''' </summary>
    Public _permisos_cptcn As ArrayList
    Public id_asunto_ As Integer
    Public id_cliente_ As Integer
    ''' <summary>
    ''' Id to preselect in cb_aplica; Load uses it only when greater than 0, and it must match a
    ''' codigo value of the list loaded for the current mode.
    ''' </summary>
    Public id_aplica As Integer
    ''' <summary>
    ''' Mode switch: 1 lists the process's required courses, 2 lists generic configurations; it also
    ''' picks the link column written by anadir_aplica_a and eliminar_aplica_a.
    ''' </summary>
    Public aplica As Integer
    ''' <summary>
    ''' Filters the course list in mode 1 and appears in the window title.
    ''' </summary>
    Public id_proceso_seleccion As Integer
    Public formllamador As Form
    Public nombre As Integer
    Private Sub Configuracion_generica_cursos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim menu As String = "Gestionar aplica a"
        Dim p = New Panel_Inicio()
        _permisos_cptcn = p.recuperar_permisos_cptcn(_auth_id)
        ' Without the permission only a message is shown, and none of the combo, buttons or group
        ' boxes is built, so the form stays empty.
        If Not _permisos_cptcn.Contains(menu) = True Then
            MsgBox("No tiene acceso a " & menu)
        Else
            ' The handler is detached while the list is bound and preselected, so those
            ' programmatic selection changes do not reach selectedindexchange_combo_aplica; it is
            ' attached again after the preselection.
            RemoveHandler cb_aplica.SelectedIndexChanged, AddressOf selectedindexchange_combo_aplica
            If aplica = 1 Then 'cursos
                ' The combo spans 5 columns here and 3 in mode 2, which leaves room for the "+"
                ' and "-" buttons placed at columns 6 and 7.
                Tlp_configuracion_generica.SetColumnSpan(cb_aplica, 5)
                bt_aplica.Text = "Curso"
                Me.Text = "Aplicar categorias y roles a los cursos del proceso de seleccion " & id_proceso_seleccion
                ' The LEFT JOINs keep every required training of the process even when it has no
                ' linked course, and then its nombre is null; the value stored for each item is
                ' id_formacion_requerida.
                cargar_combobox(cb_aplica, "SELECT cps.id_formacion_requerida as codigo, c.curso as nombre FROM cptcn_formacion_requerida as cps " & vbCrLf &
                "LEFT JOIN cptcn_formacion_configuracion_generica_cursos as cgc on cgc.id_formacion_configuracion_generica_curso=cps.id_formacion_configuracion_generica_curso " & vbCrLf &
                "LEFT JOIN cursos as c on c.id_curso=cgc.id_curso WHERE cps.id_proceso_seleccion = " & id_proceso_seleccion & " ORDER BY c.id_curso ASC")
            ElseIf aplica = 2 Then 'configuraciones genéricas
                Tlp_configuracion_generica.SetColumnSpan(cb_aplica, 3)
                bt_aplica.Text = "Conf. Genérica"
                Me.Text = "Aplicar categorias y roles a Configuraciones genéricas"
                ' Only configurations not soft-deleted and with visible = '1' are listed; the
                ' columns may come in any order because cargar_combobox binds them by the aliases
                ' nombre and codigo.
                cargar_combobox(cb_aplica, "SELECT cod_formacion_configuracion_generica as nombre, id_formacion_configuracion_generica as codigo FROM cptcn_formacion_configuracion_generica WHERE f_eliminar IS NULL AND visible = '1'")
            End If

            If id_aplica > 0 Then
                ' Setting SelectedValue to an id not in the list leaves the selection unchanged.
                cb_aplica.SelectedValue = id_aplica
            End If

            AddHandler cb_aplica.SelectedIndexChanged, AddressOf selectedindexchange_combo_aplica

            Dim btm As Button = New Button()
            ' Kind 5 of nuevo_objeto builds a flat button; with empty text the button shows only
            ' the background image loaded from the resources.
            btm = nuevo_objeto(5, "bt_mas", "", "")
            Dim name As String = "mas1"
            btm.BackgroundImage = My.Resources.ResourceManager.GetObject(name)
            btm.BackgroundImageLayout = ImageLayout.Zoom
            btm.TextImageRelation = TextImageRelation.ImageAboveText
            btm.BackColor = System.Drawing.SystemColors.Control
            Tlp_configuracion_generica.Controls.Add(btm, 6, 0)
            ' The "+" button runs boton_anadir and the "-" button runs boton_eliminar; both act on
            ' whatever is marked at click time.
            AddHandler btm.Click, AddressOf boton_anadir
            Dim btme As Button = New Button()
            btme = nuevo_objeto(5, "bt_menos", "", "")
            name = "menos1"
            btme.BackgroundImage = My.Resources.ResourceManager.GetObject(name)
            btme.BackgroundImageLayout = ImageLayout.Zoom
            btme.TextImageRelation = TextImageRelation.ImageAboveText
            btme.BackColor = System.Drawing.SystemColors.Control
            Tlp_configuracion_generica.Controls.Add(btme, 7, 0)
            AddHandler btme.Click, AddressOf boton_eliminar

            Dim gb_categorias As GroupBox = New GroupBox()
            gb_categorias = crear_gb_categorias()
            ' The categories take columns 0 to 3 and the roles columns 4 to 6, both over rows 1
            ' and 2 below the combo row.
            Tlp_configuracion_generica.Controls.Add(gb_categorias, 0, 1)
            Tlp_configuracion_generica.SetColumnSpan(gb_categorias, 4)
            Tlp_configuracion_generica.SetRowSpan(gb_categorias, 2)

            Dim gb_roles As GroupBox = New GroupBox()
            gb_roles = crear_gb_roles()
            Tlp_configuracion_generica.Controls.Add(gb_roles, 4, 1)
            Tlp_configuracion_generica.SetColumnSpan(gb_roles, 3)
            Tlp_configuracion_generica.SetRowSpan(gb_roles, 2)

        End If
    End Sub

    ''' <summary>
    ''' CATEGORIAS
    ''' </summary>
    Function crear_gb_categorias() As GroupBox
        ' The name gb_categorias is the key obtener_groupbox uses in anadir_aplica_a and
        ' eliminar_aplica_a to find these buttons again.
        Dim gb_categorias As GroupBox = New GroupBox()
        gb_categorias = crear_groupbox("gb_categorias", "Categorias", "1")
        Dim tlp_divisor As TableLayoutPanel = New TableLayoutPanel()
        tlp_divisor.Location = New System.Drawing.Point(1, 1)
        tlp_divisor.Name = "tlp_divisor"
        tlp_divisor.ColumnCount = 1
        tlp_divisor.RowCount = 2
        ' AutoSize is given the form's own AutoSize value.
        tlp_divisor.AutoSizeMode = AutoSizeMode.GrowAndShrink
        tlp_divisor.AutoSize = AutoSize
        For i As Integer = 0 To tlp_divisor.ColumnCount - 1
            tlp_divisor.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp_divisor.ColumnCount))
        Next
        For i As Integer = 0 To tlp_divisor.RowCount - 1
            ' Row 0 is a fixed 25-pixel strip for the mark-all and mark-none buttons, and row 1
            ' takes the remaining height for the grid of category buttons.
            If i = 0 Then
                tlp_divisor.RowStyles.Add(New RowStyle(SizeType.Absolute, 25))
            Else
                tlp_divisor.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
            End If
        Next
        tlp_divisor.Dock = DockStyle.Fill
        gb_categorias.Controls.Add(tlp_divisor)

        Dim tlp_categorias As TableLayoutPanel = New TableLayoutPanel()
        tlp_categorias.Location = New System.Drawing.Point(1, 1)
        tlp_categorias = crear_tlp_botones_categorias(3)
        tlp_categorias.Dock = DockStyle.Fill
        tlp_divisor.Controls.Add(tlp_categorias, 0, 1)

        Dim tlp_todosninguno_cate As TableLayoutPanel = New TableLayoutPanel()
        tlp_todosninguno_cate = crear_tlp_botones_todos_ninguno()
        tlp_todosninguno_cate.Dock = DockStyle.Fill
        tlp_divisor.Controls.Add(tlp_todosninguno_cate, 0, 0)
        Return gb_categorias
    End Function
    Function crear_tlp_botones_categorias(columnas As Integer) As TableLayoutPanel
        Dim dt As DataTable = New DataTable()
        ' Only categories without f_eliminar are shown, sorted by description, one button per row
        ' of the result.
        dt = consulta_datatable("SELECT id_categoria, descripcion FROM cptcn_categorias WHERE f_eliminar IS NULL ORDER BY descripcion")
        Dim tlp_botones_categorias As TableLayoutPanel = New TableLayoutPanel()
        tlp_botones_categorias.Location = New System.Drawing.Point(1, 1)
        tlp_botones_categorias.Name = "tlp_botones_categorias"
        tlp_botones_categorias.ColumnCount = columnas
        ' The division is floating point, so the test is true only for an empty result, giving 0
        ' rows; otherwise it is floor plus one, e.g. 7 categories in 3 columns give floor(2.33) +
        ' 1 = 3 rows, and 6 categories also give 3.
        tlp_botones_categorias.RowCount = IIf((dt.Rows.Count / columnas) = 0, Math.Floor(dt.Rows.Count / columnas), Math.Floor(dt.Rows.Count / columnas) + 1)
        tlp_botones_categorias.AutoSizeMode = AutoSizeMode.GrowAndShrink
        tlp_botones_categorias.AutoSize = AutoSize

        For i As Integer = 0 To tlp_botones_categorias.ColumnCount - 1
            ' Percent styles are relative, so 1/3 on each of 3 columns gives three equal widths.
            tlp_botones_categorias.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp_botones_categorias.ColumnCount))
        Next
        For i As Integer = 0 To tlp_botones_categorias.RowCount - 1
            ' The row height is the panel's current height shared between the rows, never below 30
            ' pixels; e.g. a height of 100 with 5 rows gives 20, so 30 is used and AutoScroll
            ' covers the overflow.
            Dim tamanorow As Integer = tlp_botones_categorias.Height / tlp_botones_categorias.RowCount
            If tamanorow < 30 Then
                tamanorow = 30
            End If
            tlp_botones_categorias.RowStyles.Add(New RowStyle(SizeType.Absolute, tamanorow))
        Next
        tlp_botones_categorias.Dock = DockStyle.Fill
        tlp_botones_categorias.AutoScroll = True
        Dim row As Integer = 0
        Dim col As Integer = 0
        For Each dr In dt.Rows
            Dim btm_test As Button = New Button()
            ' The button's Name is the category id and its Text the description; the SQL built in
            ' anadir_aplica_a and eliminar_aplica_a puts Name straight in as the id, and Tag
            ' starts as the text "0", not marked.
            btm_test = nuevo_objeto(5, dr("id_categoria"), dr("descripcion"), 0)
            AddHandler btm_test.Click, AddressOf seleccionar_boton
            btm_test.BackColor = System.Drawing.SystemColors.Control
            tlp_botones_categorias.Controls.Add(btm_test, col, row)
            ' The grid fills row by row: with 3 columns the buttons go to (0,0), (1,0), (2,0),
            ' then col goes back to 0 on row 1.
            If col < columnas - 1 Then
                col = col + 1
            Else
                col = 0
                row = row + 1
            End If
        Next
        Return tlp_botones_categorias
    End Function

    ''' <summary>
    ''' ROLES
    ''' </summary>
    Function crear_gb_roles() As GroupBox
        Dim gb_roles As GroupBox = New GroupBox()
        ' Same layout as the categories box; the name gb_roles is how the add and remove methods
        ' find these buttons.
        gb_roles = crear_groupbox("gb_roles", "Roles", "1")
        Dim tlp_divisor As TableLayoutPanel = New TableLayoutPanel()
        tlp_divisor.Location = New System.Drawing.Point(1, 1)
        tlp_divisor.Name = "tlp_divisor"
        tlp_divisor.ColumnCount = 1
        tlp_divisor.RowCount = 2
        tlp_divisor.AutoSizeMode = AutoSizeMode.GrowAndShrink
        tlp_divisor.AutoSize = AutoSize
        For i As Integer = 0 To tlp_divisor.ColumnCount - 1
            tlp_divisor.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp_divisor.ColumnCount))
        Next
        For i As Integer = 0 To tlp_divisor.RowCount - 1
            If i = 0 Then
                tlp_divisor.RowStyles.Add(New RowStyle(SizeType.Absolute, 25))
            Else
                tlp_divisor.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
            End If
        Next
        tlp_divisor.Dock = DockStyle.Fill
        gb_roles.Controls.Add(tlp_divisor)

        Dim tlp_roles As TableLayoutPanel = New TableLayoutPanel()
        tlp_roles.Location = New System.Drawing.Point(1, 1)
        ' One column, so the roles stack vertically.
        tlp_roles = crear_tlp_botones_roles(1)
        tlp_roles.Dock = DockStyle.Fill
        tlp_divisor.Controls.Add(tlp_roles, 0, 1)

        Dim tlp_todosninguno_roles As TableLayoutPanel = New TableLayoutPanel()
        tlp_todosninguno_roles = crear_tlp_botones_todos_ninguno()
        tlp_todosninguno_roles.Dock = DockStyle.Fill
        tlp_divisor.Controls.Add(tlp_todosninguno_roles, 0, 0)

        Return gb_roles
    End Function
    Function crear_tlp_botones_roles(columnas As Integer) As TableLayoutPanel
        Dim dt As DataTable = New DataTable()
        ' Only roles without f_eliminar are shown, ordered by cod_formacion_rol; the button's Name
        ' is id_formacion_rol and its Text cod_formacion_rol.
        dt = consulta_datatable("SELECT * FROM cptcn_formacion_roles WHERE f_eliminar IS NULL ORDER BY cod_formacion_rol")
        Dim tlp_botones_categorias As TableLayoutPanel = New TableLayoutPanel()
        tlp_botones_categorias.Location = New System.Drawing.Point(1, 1)
        tlp_botones_categorias.Name = "tlp_botones_categorias"
        tlp_botones_categorias.ColumnCount = columnas
        tlp_botones_categorias.RowCount = IIf((dt.Rows.Count / columnas) = 0, Math.Floor(dt.Rows.Count / columnas), Math.Floor(dt.Rows.Count / columnas) + 1)
        tlp_botones_categorias.AutoSizeMode = AutoSizeMode.GrowAndShrink
        tlp_botones_categorias.AutoSize = AutoSize

        For i As Integer = 0 To tlp_botones_categorias.ColumnCount - 1
            tlp_botones_categorias.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp_botones_categorias.ColumnCount))
        Next
        For i As Integer = 0 To tlp_botones_categorias.RowCount - 1
            Dim tamanorow As Integer = tlp_botones_categorias.Height / tlp_botones_categorias.RowCount
            If tamanorow < 30 Then
                tamanorow = 30
            End If
            tlp_botones_categorias.RowStyles.Add(New RowStyle(SizeType.Absolute, tamanorow))
        Next
        tlp_botones_categorias.Dock = DockStyle.Fill
        tlp_botones_categorias.AutoScroll = True
        Dim row As Integer = 0
        Dim col As Integer = 0
        For Each dr In dt.Rows
            Dim btm_test As Button = New Button()
            btm_test = nuevo_objeto(5, dr("id_formacion_rol"), dr("cod_formacion_rol"), 0)
            AddHandler btm_test.Click, AddressOf seleccionar_boton
            btm_test.BackColor = System.Drawing.SystemColors.Control
            tlp_botones_categorias.Controls.Add(btm_test, col, row)
            ' With columnas = 1 the test col < 0 is never true, so each role starts a new row and
            ' col stays 0.
            If col < columnas - 1 Then
                col = col + 1
            Else
                col = 0
                row = row + 1
            End If
        Next
        Return tlp_botones_categorias
    End Function


    ''' <summary>
    ''' TLP_BOTONES_TODOS_NINGUNO
    ''' </summary>
    Function crear_tlp_botones_todos_ninguno() As TableLayoutPanel
        Dim tlp_todos_ninguno As TableLayoutPanel = New TableLayoutPanel()
        tlp_todos_ninguno.Location = New System.Drawing.Point(1, 1)
        tlp_todos_ninguno.Name = "tlp_todos_ninguno"
        ' Seven equal columns of 100/7, about 14.3 percent each, keep the two icon buttons small
        ' in columns 0 and 1.
        tlp_todos_ninguno.ColumnCount = 7
        tlp_todos_ninguno.RowCount = 1
        tlp_todos_ninguno.AutoSizeMode = AutoSizeMode.GrowAndShrink
        tlp_todos_ninguno.AutoSize = AutoSize
        tlp_todos_ninguno.Tag = 1
        For i As Integer = 0 To tlp_todos_ninguno.ColumnCount - 1
            tlp_todos_ninguno.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100 / tlp_todos_ninguno.ColumnCount))
        Next
        For i As Integer = 0 To tlp_todos_ninguno.RowCount - 1
            tlp_todos_ninguno.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp_todos_ninguno.RowCount))
        Next
        tlp_todos_ninguno.Dock = DockStyle.Fill

        Dim toolTip1 As New ToolTip()

        Dim bt_todos As Button = New Button()
        bt_todos = nuevo_objeto(5, "bt_todos", "", 0)
        Dim name As String = "todos"
        bt_todos.BackgroundImage = My.Resources.ResourceManager.GetObject(name)
        bt_todos.BackgroundImageLayout = ImageLayout.Zoom
        bt_todos.TextImageRelation = TextImageRelation.ImageAboveText
        bt_todos.BackColor = System.Drawing.SystemColors.Control
        toolTip1.SetToolTip(bt_todos, "Marcar todos")
        AddHandler bt_todos.Click, AddressOf todos_ninguno
        tlp_todos_ninguno.Controls.Add(bt_todos, 0, 0)

        Dim bt_ninguno As Button = New Button()
        bt_ninguno = nuevo_objeto(5, "bt_ninguno", "", 0)
        name = "ninguno"
        bt_ninguno.BackgroundImage = My.Resources.ResourceManager.GetObject(name)
        bt_ninguno.BackgroundImageLayout = ImageLayout.Zoom
        bt_ninguno.TextImageRelation = TextImageRelation.ImageAboveText
        bt_ninguno.BackColor = System.Drawing.SystemColors.Control
        toolTip1.SetToolTip(bt_ninguno, "Ninguno")
        AddHandler bt_ninguno.Click, AddressOf todos_ninguno
        tlp_todos_ninguno.Controls.Add(bt_ninguno, 1, 0)

        Return tlp_todos_ninguno
    End Function
    ''' <summary>
    ''' Marks or clears every button of the grid beside the clicked strip, setting colour and Tag
    ''' together as seleccionar_boton does, then clears the buttons of any group box named "tramos"
    ''' on the active form.
    ''' </summary>
    Sub todos_ninguno(ByVal sender As Object, ByVal e As EventArgs)

        Dim btn As Button = New Button()
        btn = sender
        Dim tlp_todos_ninguno As TableLayoutPanel = New TableLayoutPanel()
        ' Parent is the strip panel and Parent.Parent the divider panel, so the name
        ' tlp_todos_ninguno here holds the divider; this needs the button to sit directly in the
        ' strip and the strip directly in the divider.
        tlp_todos_ninguno = btn.Parent.Parent
        Dim tlp_botones As TableLayoutPanel = New TableLayoutPanel()
        ' Cell (0, 1) of the divider holds the category or role grid, depending on which group box
        ' the clicked button belongs to.
        tlp_botones = tlp_todos_ninguno.GetControlFromPosition(0, 1)
        ' ObtenerControles also returns buttons nested deeper, so every button under the grid is
        ' marked or cleared.
        For Each bt As Control In ObtenerControles(Of Button)(tlp_botones)
            Dim botones As Button = New Button()
            botones = bt
            If btn.Name = "bt_todos" Then
                botones.BackColor = System.Drawing.Color.PaleGreen
                botones.Tag = 1
            ElseIf btn.Name = "bt_ninguno" Then
                botones.BackColor = System.Drawing.SystemColors.Control
                botones.Tag = 0
            End If
        Next

        Dim frm_principal As Form = New Form()

        ' After the loop frm_principal holds Form.ActiveForm, the form with focus, not the last
        ' open form. With no active form (Mono without a window manager) it keeps the last open one.
        For Each frm As Form In Application.OpenForms
            frm_principal = frm
            If Form.ActiveForm IsNot Nothing Then frm_principal = Form.ActiveForm
        Next
        Dim gb_tramos As GroupBox = New GroupBox()
        ' When no group box has that name, obtener_groupbox returns a new empty GroupBox and the
        ' loop below does nothing.
        gb_tramos = obtener_groupbox("tramos", frm_principal)
        For Each bt As Control In ObtenerControles(Of Button)(gb_tramos)
            Dim botones As Button = New Button()
            botones = bt
            ' These buttons are always cleared, whichever of the two buttons was clicked.
            botones.BackColor = System.Drawing.SystemColors.Control
            botones.Tag = 0
        Next
    End Sub

    Sub boton_anadir(sender As Button, e As EventArgs)
        ' The text returned by anadir_aplica_a is shown as is.
        Dim mensaje As String = anadir_aplica_a()
        MsgBox(mensaje)
    End Sub
    Sub boton_eliminar(sender As Button, e As EventArgs)
        Dim mensaje As String = eliminar_aplica_a()
        MsgBox(mensaje)
    End Sub
    Function anadir_aplica_a() As String
        Dim mensaje As String = "No hay datos que añadir"
        ' With no selection (an empty combo) SelectedValue is Nothing and there is nothing to link.
        If cb_aplica.SelectedValue Is Nothing Then Return mensaje
        ' SelectedValue is the codigo column of the bound list, that is id_formacion_requerida in
        ' mode 1 or id_formacion_configuracion_generica in mode 2.
        Dim id_conf_generica As Integer = cb_aplica.SelectedValue
        Dim campo_aplica As String = ""
        Dim campo As String = ""
        ' The link column follows the mode, so the same link table serves both courses and generic
        ' configurations.
        If aplica = 1 Then
            campo_aplica = "id_formacion_requerida"
        ElseIf aplica = 2 Then
            campo_aplica = "id_formacion_configuracion_generica"
        End If
        Dim i As Integer = 0
        Dim frm_principal As Form = New Form
        ' Lookups start from this form; obtener_groupbox searches it depth first by name.
        frm_principal = Me
        Dim gb_categorias As GroupBox = New GroupBox
        gb_categorias = obtener_groupbox("gb_categorias", frm_principal)
        For Each cate As Control In ObtenerControles(Of Button)(gb_categorias)
            campo = "id_categoria"
            Dim btn As Button = New Button()
            btn = cate
            ' Tag holds 1 only after seleccionar_boton or the mark-all button; the initial text
            ' "0" compares as 0.
            If btn.Tag = 1 Then
                Dim existe As Boolean = False
                ' Only links not soft-deleted count, so a pair removed earlier gets a new row
                ' instead of its old one being restored.
                existe = ejecutar_select_existe("SELECT id_aplica_a FROM cptcn_formacion_aplica_a as r WHERE r.f_eliminar IS NULL AND " & campo_aplica _
                & " = " & id_conf_generica & " AND " & campo & " = " & btn.Name & ";")
                ' The insert runs only when no live link exists, so adding the same pair twice
                ' leaves one live row; the id returned by ejecutar_insert is not read here.
                If existe = False Then
                    Dim insert = ejecutar_insert("INSERT INTO cptcn_formacion_aplica_a (" & campo_aplica & ", " & campo & ", e_crear, f_crear) VALUES (" _
                & id_conf_generica & ", " & btn.Name & ", " & CInt(_auth_id) & ", NOW())", "cptcn_formacion_aplica_a")
                End If
                ' The counter counts every marked button, including ones already linked and
                ' skipped, e.g. 3 marked categories of which 1 is already linked give 2 inserts
                ' and the text "Se han añadido 3 categorias ".
                i = i + 1
            End If
        Next
        If i > 0 Then
            mensaje = "Se han añadido " & i & " categorias "
        End If

        i = 0
        ' The same variable is reused for the roles box; the roles pass writes id_formacion_rol in
        ' place of id_categoria.
        gb_categorias = obtener_groupbox("gb_roles", frm_principal)
        For Each cate As Control In ObtenerControles(Of Button)(gb_categorias)
            campo = "id_formacion_rol"
            Dim btn As Button = New Button()
            btn = cate
            If btn.Tag = 1 Then
                Dim existe As Boolean = False
                existe = ejecutar_select_existe("SELECT id_aplica_a FROM cptcn_formacion_aplica_a as r WHERE r.f_eliminar IS NULL AND " & campo_aplica _
                & " = " & id_conf_generica & " AND " & campo & " = " & btn.Name & ";")
                If existe = False Then
                    Dim insert = ejecutar_insert("INSERT INTO cptcn_formacion_aplica_a (" & campo_aplica & ", " & campo & ", e_crear, f_crear) VALUES (" _
                & id_conf_generica & ", " & btn.Name & ", " & CInt(_auth_id) & ", NOW())", "cptcn_formacion_aplica_a")
                End If
                i = i + 1
            End If
        Next
        If i > 0 Then
            ' The roles part is appended to whatever text is there, so with no marked category it
            ' follows the default "No hay datos que añadir".
            mensaje = mensaje & "y " & i & " roles."
        End If

        Return mensaje

    End Function

    ''' <summary>
    ''' Soft-deletes the links between the selected item and each marked category and role,
    ''' following the same steps and counting as anadir_aplica_a.
    ''' </summary>
    Function eliminar_aplica_a() As String
        Dim mensaje As String = "No hay datos que eliminar"
        ' With no selection there is nothing to remove from, and the default text is returned.
        If cb_aplica.SelectedValue Is Nothing Then Return mensaje
        Dim id_conf_generica As Integer = cb_aplica.SelectedValue
        Dim campo_aplica As String = ""
        Dim campo As String = ""
        If aplica = 1 Then
            campo_aplica = "id_formacion_requerida"
        ElseIf aplica = 2 Then
            campo_aplica = "id_formacion_configuracion_generica"
        End If
        Dim i As Integer = 0
        Dim frm_principal As Form = New Form
        frm_principal = Me
        Dim gb_categorias As GroupBox = New GroupBox
        gb_categorias = obtener_groupbox("gb_categorias", frm_principal)
        For Each cate As Control In ObtenerControles(Of Button)(gb_categorias)
            campo = "id_categoria"
            Dim btn As Button = New Button()
            btn = cate
            If btn.Tag = 1 Then
                ' Rows are not deleted: f_eliminar and e_eliminar are set on every live link of
                ' the pair, and rows already soft-deleted are left alone.
                ejecutar_update("UPDATE cptcn_formacion_aplica_a SET f_eliminar = Now(), e_eliminar = " & CInt(_auth_id) & " WHERE f_eliminar IS NULL AND " & campo_aplica _
                & " = " & id_conf_generica & " AND " & campo & " = " & btn.Name)
                ' The count is of marked buttons, not of rows changed, so a marked button without
                ' any link is still counted.
                i = i + 1
            End If
        Next
        If i > 0 Then
            mensaje = "Se han eliminado " & i & " categorias "
        End If

        i = 0
        ' Second pass over the roles box, with id_formacion_rol as the column.
        gb_categorias = obtener_groupbox("gb_roles", frm_principal)
        For Each cate As Control In ObtenerControles(Of Button)(gb_categorias)
            campo = "id_formacion_rol"
            Dim btn As Button = New Button()
            btn = cate
            If btn.Tag = 1 Then
                ejecutar_update("UPDATE cptcn_formacion_aplica_a SET f_eliminar = Now(), e_eliminar = " & CInt(_auth_id) & " WHERE f_eliminar IS NULL AND " & campo_aplica _
                & " = " & id_conf_generica & " AND " & campo & " = " & btn.Name)
                i = i + 1
            End If
        Next
        If i > 0 Then
            mensaje = mensaje & "y " & i & " roles."
        End If
        Return mensaje
    End Function

    Sub selectedindexchange_combo_aplica(ByVal sender As ComboBox, ByVal e As EventArgs)
        Dim cb_aplica As ComboBox = New ComboBox()
        cb_aplica = sender
        ' Only a local is set; when nothing is selected SelectedValue is Nothing and the
        ' conversion yields 0.
        Dim id_conf_generica As Integer = cb_aplica.SelectedValue
    End Sub
    Sub selectedindexchange_combo_clientes(ByVal sender As ComboBox, ByVal e As EventArgs)
        Dim cb_clientes As ComboBox = New ComboBox()
        cb_clientes = sender
        ' Same as the course handler: the selected client id is read into a local, 0 when nothing
        ' is selected.
        Dim id_cliente As Integer = cb_clientes.SelectedValue

    End Sub

    ''' <summary>
    ''' Runs the query and returns its result keyed by column name via crear_hashtable_desde_dt.
    ''' </summary>
    Function datos_genericos(consulta As String) As Hashtable
        Dim dt As DataTable = New DataTable()
        dt = consulta_datatable(consulta)
        Dim datos As Hashtable = New Hashtable()
        datos = crear_hashtable_desde_dt(dt)
        Return datos
    End Function
    ''' <summary>
    ''' Each column name becomes a key whose value comes from a row; for a second row Hashtable.Add
    ''' throws on the repeated key, so the result must have at most one row, and an empty result
    ''' gives an empty table.
    ''' </summary>
    Function crear_hashtable_desde_dt(dt As DataTable) As Hashtable
        Dim datos As Hashtable = New Hashtable()
        For Each col As DataColumn In dt.Columns
            For Each row In dt.Rows
                datos.Add(col.ColumnName, row(col.ColumnName))
            Next
        Next
        Return datos

    End Function


    ''' <summary>
    ''' Walks the control tree depth first: each control of type T is added before its own
    ''' descendants, and they come before its next sibling, so nested buttons in group boxes are
    ''' found.
    ''' </summary>
    Public Function ObtenerControles(Of T As Control)(ByVal contenedor As Control) As List(Of T)
        Dim lista As List(Of T) = New List(Of T)
        For Each control As Control In contenedor.Controls
            If TypeOf control Is T Then
                lista.Add(control)
            End If
            lista.AddRange(ObtenerControles(Of T)(control))
        Next
        Return lista
    End Function

    ''' <summary>
    ''' Colour and Tag are toggled together, and only a left click, Space or Enter toggles them (the
    ''' keyboard, and Mono also for the mouse, raise Click with a plain EventArgs). anadir_aplica_a and
    ''' eliminar_aplica_a read only Tag, with 1 meaning marked.
    ''' </summary>
    Private Sub seleccionar_boton(sender As Button, e As EventArgs)
        ' Any click that is not a mouse event (keyboard) passes the test, and a mouse click passes
        ' only with the left button.
        If TypeOf e IsNot MouseEventArgs OrElse CType(e, MouseEventArgs).Button = MouseButtons.Left Then
            ' The state is read from the colour; a hovered flat button shows its
            ' MouseOverBackColor on screen while BackColor keeps its own value, so the test is not
            ' affected.
            If sender.BackColor = System.Drawing.Color.PaleGreen Then
                sender.BackColor = System.Drawing.SystemColors.Control
                sender.Tag = 0
            Else
                sender.BackColor = System.Drawing.Color.PaleGreen
                sender.Tag = 1
            End If
        End If
    End Sub


    ''' <summary>
    ''' Each call makes its own connection, and the Finally closes it even when Fill throws, so a
    ''' failed query leaves no open connection behind.
    ''' </summary>
    Function consulta_datatable(sql As String) As DataTable
        Dim tabla As DataTable = New DataTable()
        Dim conex As Conexion = New Conexion
        If conex.isOpen = False Then
            conex.abrirConexion()
        End If
        ' The adapter runs the given SQL text as is on the connection of the Conexion object.
        Dim adapter As MySqlDataAdapter = New MySqlDataAdapter(sql, conex.conexion)
        tabla.Clear()
        Try
            adapter.Fill(tabla)
        Finally
            conex.cerrarConexion()
        End Try
        Return tabla
    End Function

    ''' <summary>
    ''' The tag is stored as given; Name is what obtener_groupbox compares later, and Dock Fill lets
    ''' the group box fill its table cell.
    ''' </summary>
    Function crear_groupbox(nombre As String, txt As String, tag As String) As GroupBox
        Dim gb As GroupBox = New GroupBox()
        gb.Name = nombre
        gb.Text = txt
        gb.Tag = tag
        gb.Dock = DockStyle.Fill
        gb.FlatStyle = FlatStyle.System
        Return gb
    End Function
    ''' <summary>
    ''' Returns the last group box with that name in depth-first order; when none matches it returns
    ''' a new empty GroupBox, never Nothing, so callers can loop over its controls.
    ''' </summary>
    Function obtener_groupbox(nombre As String, f As Form) As GroupBox
        Dim gb As GroupBox = New GroupBox()
        For Each control As Control In ObtenerControles(Of GroupBox)(f)
            If control.Name = nombre Then
                gb = control
            End If
        Next
        Return gb
    End Function

    ''' <summary>
    ''' The query must name its columns nombre and codigo, which become the shown text and the value
    ''' read through SelectedValue.
    ''' </summary>
    Sub cargar_combobox(cb As ComboBox, consulta As String)
        Dim dt As DataTable = New DataTable()
        dt = consulta_datatable(consulta)
        cb.DataSource = dt
        cb.DisplayMember = "nombre"
        cb.ValueMember = "codigo"
    End Sub

    ''' <summary>
    ''' Builds one kind of control chosen by the number: 1 combo, 2 text box, 3 date picker, 4
    ''' label, 5 flat button, 6 check box, 7 tool strip; this form only asks for kind 5.
    ''' </summary>
    Private Function nuevo_objeto(id_cuadro_herramienta As Integer, nombre As String, texto As String, tag As String) As Object
        Dim objeto_nuevo As Object = Nothing
        If id_cuadro_herramienta = 1 Then 'Combobox
            Dim cb As ComboBox = New ComboBox()
            cb.Name = nombre
            cb.Dock = DockStyle.Fill
            cb.Margin = New Padding(1)
            cb.DropDownStyle = ComboBoxStyle.DropDown
            cb.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb.AutoCompleteSource = AutoCompleteSource.ListItems
            cb.SelectedText = 0
            cb.Tag = tag
            objeto_nuevo = cb
        ElseIf id_cuadro_herramienta = 2 Then 'textbox
            Dim txt As TextBox = New TextBox()
            txt.Name = nombre
            txt.Text = texto
            txt.TextAlign = HorizontalAlignment.Center
            txt.Dock = DockStyle.Fill
            txt.Margin = New Padding(1)
            txt.Multiline = False
            txt.Tag = tag
            objeto_nuevo = txt
        ElseIf id_cuadro_herramienta = 3 Then 'datetimepicker
            Dim dt As DateTimePicker = New DateTimePicker()
            dt.Name = nombre
            dt.Format = DateTimePickerFormat.Short
            dt.Dock = DockStyle.Fill
            dt.Tag = tag
            objeto_nuevo = dt
        ElseIf id_cuadro_herramienta = 4 Then
            Dim lb As Label = New Label()
            lb.Name = nombre
            lb.Text = texto
            lb.Dock = DockStyle.Fill
            lb.Margin = New Padding(1)
            lb.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lb.Tag = tag
            objeto_nuevo = lb
        ElseIf id_cuadro_herramienta = 5 Then
            Dim bt As Button = New Button()
            bt.Name = nombre
            bt.Text = texto
            bt.Tag = tag
            bt.Dock = DockStyle.Fill
            bt.Margin = New Padding(1)
            bt.FlatStyle = FlatStyle.Flat
            ' The hover colour is the same PaleGreen used for marked buttons.
            bt.FlatAppearance.MouseOverBackColor = System.Drawing.Color.PaleGreen
            bt.FlatAppearance.BorderSize = 1
            bt.FlatAppearance.BorderColor = System.Drawing.Color.DarkGray
            bt.BackColor = System.Drawing.Color.Transparent
            bt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            objeto_nuevo = bt
        ElseIf id_cuadro_herramienta = 6 Then
            Dim bt As CheckBox = New CheckBox()
            bt.Name = nombre
            bt.Text = texto
            bt.Dock = DockStyle.Fill
            bt.Margin = New Padding(1)
            bt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            bt.Tag = tag
            bt.Checked = False
            objeto_nuevo = bt
        ElseIf id_cuadro_herramienta = 7 Then 'toolstrip
            Dim toolstrip As ToolStrip = New ToolStrip()
            toolstrip.Name = nombre
            toolstrip.Dock = DockStyle.Fill
            toolstrip.Margin = New Padding(1)
            toolstrip.Tag = tag
            objeto_nuevo = toolstrip
        End If
        ' A new ToolTip is created for each control, showing the control's text.
        Dim toolTip1 As New ToolTip()
        toolTip1.SetToolTip(objeto_nuevo, texto)
        Return objeto_nuevo
    End Function

    ''' <summary>
    ''' Runs the statement on its own connection and returns what ultimo_id reports for the given
    ''' table.
    ''' </summary>
    Function ejecutar_insert(sql As String, tabla As String) As Integer
        Dim con As Conexion = New Conexion
        If con.isOpen = False Then
            con.abrirConexion()
        End If
        con.manipuladorDatos(sql)
        Dim id As Integer = con.ultimo_id(tabla)
        con.cerrarConexion()
        Return id
    End Function


    ''' <summary>
    ''' Returns True when the query yields at least one row, reading through all rows before
    ''' closing; the connection is closed in both branches.
    ''' </summary>
    Public Function ejecutar_select_existe(sql As String) As Boolean
        Dim existe As Boolean = False
        Dim con As Conexion = New Conexion
        Dim adapter As MySqlDataAdapter
        If con.isOpen = False Then
            con.abrirConexion()
        End If
        Dim leer As MySqlDataReader
        adapter = New MySqlDataAdapter(sql, con.conexion)
        ' The rows come from con.consulta, which receives the SQL text as given.
        leer = con.consulta(sql)
        If Not leer.HasRows Then
            leer.Close()
        Else
            While leer.Read()
                existe = True
            End While
            leer.Close()
        End If
        con.cerrarConexion()
        Return existe
    End Function

    ''' <summary>
    ''' Runs the statement on its own connection and always returns 1, whatever the number of rows
    ''' changed.
    ''' </summary>
    Public Function ejecutar_update(sql As String) As Integer
        Dim update As Conexion = New Conexion
        If update.isOpen = False Then
            update.abrirConexion()
        End If
        update.manipuladorDatos(sql)
        update.cerrarConexion()
        Return 1

    End Function
End Class
