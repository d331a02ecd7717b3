''' <summary>
''' Form that assigns training roles to the employees listed in one selection process. Load builds
''' every control at runtime inside the designer panel tlp_asignar_rol, and later handlers find
''' those controls again by their Name. Callers must set id_proceso_seleccion and _auth_id before
''' the form is shown, because Load and the assign handler read them.
''' </summary>
Public Class Asignar_roles
    ''' <summary>
    ''' Written verbatim into the e_crear column of every row that asignar_rol_a_empleado inserts,
    ''' so it has to form a valid SQL value on its own.
    ''' </summary>
    Public _auth_id As String
    Public _permisos As ArrayList
    Public _permisos_cptcn As ArrayList
    Public id_asunto_ As Integer
    Public id_cliente_ As Integer
    Public id_aplica As Integer
    Public aplica As Integer
    ''' <summary>
    ''' Read by Load, by both grid builders and by the assign handler. Each of them concatenates it
    ''' into SQL as an integer literal.
    ''' </summary>
    Public id_proceso_seleccion As Integer

    Public formllamador As Form
    Public Sub New()
        InitializeComponent()
    End Sub

    Public nombre As Integer
    ''' <summary>
    ''' Row 0 of tlp_asignar_rol holds the process code (columns 0–1), the assign button (column 2)
    ''' and the "Roles en proceso" button (columns 3–4). Row 1 holds the role buttons, the employee
    ''' grid and the grid of assigned roles. The names set here ("gb_roles", "empleados_proceso",
    ''' "roles_empleados") are the keys asignar_rol_a_empleado searches for.
    ''' </summary>
    Private Sub Asignar_roles_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' consulta_string keeps the last non-null value of the column. If the process is missing
        ' or soft-deleted, it returns an empty string and the label shows no text.
        Dim cod_proceso As String = consulta_string(consulta_proceso_seleccion(id_proceso_seleccion), "cod_proceso_seleccion")

        Dim lb_proceso As Label = New Label
        ' Kind 4 in nuevo_objeto builds a Label. The returned control replaces the one created on
        ' the line above.
        lb_proceso = nuevo_objeto(4, "lb_proceso", cod_proceso)
        lb_proceso.Font = New Font(lb_proceso.Font, FontStyle.Bold)
        tlp_asignar_rol.Controls.Add(lb_proceso, 0, 0)
        tlp_asignar_rol.SetColumnSpan(lb_proceso, 2)

        Dim bt_rol As Button = New Button
        bt_rol = nuevo_objeto(5, "bt_rol", "Asignar Roles")
        AddHandler bt_rol.Click, AddressOf asignar_rol_a_empleado
        tlp_asignar_rol.Controls.Add(bt_rol, 2, 0)

        Dim bt_roles_proceso As Button = New Button
        bt_roles_proceso = nuevo_objeto(5, "bt_roles_proceso", "Roles en proceso")
        tlp_asignar_rol.Controls.Add(bt_roles_proceso, 3, 0)
        tlp_asignar_rol.SetColumnSpan(bt_roles_proceso, 2)


        'grupbox roles
        Dim gb_roles As GroupBox = New GroupBox
        ' The group box comes back named "gb_roles", which is the name elementos_seleccionados_hsh
        ' is given when it collects the selected roles.
        gb_roles = crear_gb_roles()
        tlp_asignar_rol.Controls.Add(gb_roles, 0, 1)
        tlp_asignar_rol.SetColumnSpan(gb_roles, 1)
        tlp_asignar_rol.SetRowSpan(gb_roles, 1)

        Dim empleados_proceso As TableLayoutPanel = New TableLayoutPanel
        ' The builder creates and returns its own panel, which replaces the one declared above.
        ' The 1, 1 arguments give that panel one column and one row.
        empleados_proceso = anadir_tlp_empleados_proceso(empleados_proceso, 1, 1)

        tlp_asignar_rol.Controls.Add(empleados_proceso, 1, 1)

        tlp_asignar_rol.SetColumnSpan(empleados_proceso, 2)

        Dim roles_empleados_proceso As TableLayoutPanel = New TableLayoutPanel
        roles_empleados_proceso = anadir_tlp_roles_empleados_proceso(roles_empleados_proceso, 1, 1)

        tlp_asignar_rol.Controls.Add(roles_empleados_proceso, 3, 1)
        tlp_asignar_rol.SetColumnSpan(roles_empleados_proceso, 2)
    End Sub

    ''' <summary>
    ''' Lists the employees entered in the process, with name, category, shift and subchapter. The
    ''' LEFT JOINs keep a listing row even when a lookup row is missing, and rows with f_eliminar
    ''' set are left out. The result is ordered by cod_empleado, so the grid follows employee code.
    ''' </summary>
    Public Function consulta_empleados_proceso(ByVal id_proceso_seleccion As Integer) As String
        'Obtenemos los empleados seleccionados en un proceso de selección concreto

        Dim sql As String = "SELECT
	l.cod_empleado,
	e.nombre_completo,
	c.descripcion AS categoria, 
	t.cod_turno,
	s.cod_subcapitulo AS subcapitulo
FROM
	cptcn_listados AS l
	LEFT JOIN empleados AS e ON e.cod_empleado = l.cod_empleado
	LEFT JOIN cptcn_categorias AS c ON c.id_categoria = l.id_categoria 
	LEFT JOIN cptcn_turnos AS t ON t.id_turno = l.id_turno 
	LEFT JOIN cptcn_subcapitulos AS s ON s.id_subcapitulo = l.id_subcapitulo 
WHERE
	l.f_eliminar IS NULL AND l.id_proceso_seleccion = " & id_proceso_seleccion & " ORDER BY l.cod_empleado ASC"

        Return sql
    End Function

    ''' <summary>
    ''' Returns at most the code column of the process; a soft-deleted process gives no row.
    ''' </summary>
    Public Function consulta_proceso_seleccion(ByVal id_proceso_seleccion As Integer) As String
        Dim sql As String = "SELECT
	p.cod_proceso_seleccion 
FROM
	cptcn_proceso_seleccion AS p
WHERE
	p.f_eliminar IS NULL AND p.id_proceso_seleccion = " & id_proceso_seleccion
        Return sql
    End Function
    ''' <summary>
    ''' One row per live role assignment in the process. id_rol_asignado is aliased as id, and each
    ''' row carries the employee's name and the role code.
    ''' </summary>
    Public Function consulta_roles_asignados_proceso_seleccion(ByVal id_proceso_seleccion As Integer) As String
        Dim sql As String = "SELECT
    r.id_rol_asignado as id,
	r.cod_empleado,
	e.nombre_completo,
    fr.cod_formacion_rol
FROM
	cptcn_formacion_rol_asignado AS r
LEFT JOIN empleados AS e ON e.cod_empleado = r.cod_empleado
LEFT JOIN cptcn_formacion_roles AS fr ON fr.id_formacion_rol = r.id_formacion_rol
WHERE
	r.f_eliminar IS NULL AND r.id_proceso_seleccion = " & id_proceso_seleccion

        Return sql
    End Function

    Public Function crear_gb_roles() As GroupBox
        Dim gb_roles As GroupBox = New GroupBox
        gb_roles = crear_groupbox("gb_roles", "Roles", "1")

        Dim tlp_divisor As TableLayoutPanel = New TableLayoutPanel
        tlp_divisor.Location = New Point(1, 1)
        tlp_divisor.Name = "tlp_divisor"
        tlp_divisor.ColumnCount = 1
        tlp_divisor.RowCount = 2
        tlp_divisor.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink
        tlp_divisor.AutoSize = AutoSize


        Dim i As Integer
        For i = 0 To tlp_divisor.ColumnCount - 1
            ' With a single column the share is 1/1, and a lone percent column takes all the width
            ' whatever its value.
            tlp_divisor.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp_divisor.ColumnCount))
        Next

        For i = 0 To tlp_divisor.RowCount - 1
            If i = 0 Then
                tlp_divisor.RowStyles.Add(New RowStyle(SizeType.Absolute, 25))
            Else
                tlp_divisor.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
            End If
        Next
        tlp_divisor.Dock = DockStyle.Fill
        gb_roles.Controls.Add(tlp_divisor)

        Dim tlp_botones_roles As TableLayoutPanel = New TableLayoutPanel
        tlp_botones_roles.Location = New Point(1, 1)
        tlp_botones_roles = crear_tlp_botones_roles(1)
        tlp_botones_roles.Dock = DockStyle.Fill
        ' The cell coordinates fix the layout, so it does not matter that the role buttons are
        ' added before the all/none panel.
        tlp_divisor.Controls.Add(tlp_botones_roles, 0, 1)

        Dim tlp_todos_ninguno As TableLayoutPanel = New TableLayoutPanel
        tlp_todos_ninguno = crear_tlp_botones_todos_ninguno()
        tlp_todos_ninguno.Dock = DockStyle.Fill
        tlp_divisor.Controls.Add(tlp_todos_ninguno, 0, 0)

        Return gb_roles
    End Function


    ''' <summary>
    ''' The caller passes 1 and 1, so only the 0.8 column style and the 0.2 row style get added. The
    ''' grid therefore fills the whole panel.
    ''' </summary>
    Public Function anadir_tlp_empleados_proceso(ByVal obj As TableLayoutPanel, ByVal col As Integer, ByVal fila As Integer) As TableLayoutPanel
        'generamos una tlp para insertar los empleados del proceso
        Dim empleados_proceso As TableLayoutPanel = New TableLayoutPanel
        empleados_proceso.Location = New Point(1, 1)
        ' asignar_rol_a_empleado finds this panel by the name "empleados_proceso" and then looks
        ' for the grid inside it under the same name.
        empleados_proceso.Name = "empleados_proceso"
        empleados_proceso.ColumnCount = col
        empleados_proceso.RowCount = fila
        empleados_proceso.AutoSize = True
        empleados_proceso.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink

        Dim i As Integer
        For i = 0 To empleados_proceso.ColumnCount - 1
            If i = 0 Then
                empleados_proceso.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.8))
            Else
                empleados_proceso.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.2))
            End If
        Next

        For i = 0 To empleados_proceso.RowCount - 1
            If i = 0 Then
                empleados_proceso.RowStyles.Add(New RowStyle(SizeType.Percent, 0.2))
            Else
                empleados_proceso.RowStyles.Add(New RowStyle(SizeType.Percent, 0.8))
            End If
        Next

        empleados_proceso.Dock = DockStyle.Fill

        ''obtenemos los empleados que han pasado a examen a partir de un proceso_seleccion
        Dim sql_empleados_proceso As String = consulta_empleados_proceso(id_proceso_seleccion)

        ''Generamos el datagriview paginado y añadimos esos emplados
        Dim empleados As dgv_paginado
        ' The query runs first and its DataTable feeds the paged grid. The DataTable's column
        ' names, such as cod_employee's cod_empleado, are what the assign handler later reads
        ' through Cells("cod_empleado").
        empleados = New dgv_paginado(consulta_datatable(sql_empleados_proceso), 5, 0)
        empleados.Name = "empleados_proceso"
        empleados.Dock = DockStyle.Fill
        empleados.Location = New Point(1, 1)
        empleados_proceso.Controls.Add(empleados, 0, 0)
        empleados_proceso.SetColumnSpan(empleados, 2)
        Return empleados_proceso
    End Function

    ''' <summary>
    ''' Same layout as the employee panel. Here the panel and its grid are both named
    ''' "roles_empleados", so the assign handler can remove the grid and put a rebuilt one back into
    ''' the same panel.
    ''' </summary>
    Public Function anadir_tlp_roles_empleados_proceso(ByVal obj As TableLayoutPanel, ByVal col As Integer, ByVal fila As Integer) As TableLayoutPanel
        'generamos una tlp para insertar los roles de los empleados del proceso
        Dim roles_empleados_proceso As TableLayoutPanel = New TableLayoutPanel
        roles_empleados_proceso.Location = New Point(1, 1)
        roles_empleados_proceso.Name = "roles_empleados"
        roles_empleados_proceso.ColumnCount = col
        roles_empleados_proceso.RowCount = fila
        roles_empleados_proceso.AutoSize = True
        roles_empleados_proceso.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink

        Dim i As Integer
        For i = 0 To roles_empleados_proceso.ColumnCount - 1
            If i = 0 Then
                roles_empleados_proceso.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.8))
            Else
                roles_empleados_proceso.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.2))
            End If
        Next

        For i = 0 To roles_empleados_proceso.RowCount - 1
            If i = 0 Then
                roles_empleados_proceso.RowStyles.Add(New RowStyle(SizeType.Percent, 0.2))
            Else
                roles_empleados_proceso.RowStyles.Add(New RowStyle(SizeType.Percent, 0.8))
            End If
        Next

        roles_empleados_proceso.Dock = DockStyle.Fill

        ''obtenemos los roles asignados a los empleados de un proceso_seleccion
        Dim sql_empleados_proceso As String = consulta_roles_asignados_proceso_seleccion(id_proceso_seleccion)

        ''Generamos el datagriview paginado y añadimos esos emplados
        Dim empleados As dgv_paginado
        empleados = New dgv_paginado(consulta_datatable(sql_empleados_proceso), 5, 0)
        empleados.Name = "roles_empleados"
        empleados.Dock = DockStyle.Fill
        empleados.Location = New Point(1, 1)
        roles_empleados_proceso.Controls.Add(empleados, 0, 0)
        Return roles_empleados_proceso
    End Function


    ''' <summary>
    ''' The handler first collects the selected role buttons, then finds the employee DataGridView
    ''' by walking named containers, and then tries every selected row against every selected role.
    ''' For example, 2 selected employees and 3 selected roles give 6 existence checks and at most 6
    ''' inserts. Pairs that already exist are skipped, so a second click with the same selection
    ''' adds nothing. Afterwards the assigned-roles grid is rebuilt and a confirmation box is shown.
    ''' </summary>
    Public Sub asignar_rol_a_empleado(sender As Button, e As EventArgs)
        'asignamos el rol elegido al empleado selecionado
        ''Definimos los botones seleccionados de roles
        Dim boton_sender = New Button
        boton_sender = sender

        ''obtenemos el dgv de empleados para recuperar el empleado clicado
        ''literalmente hacemos el proceso inverso al que hacíamos para insertarlos.... 
        Dim dgv_empleados As DataGridView = New DataGridView

        Dim array_elemento_seleccionados As List(Of Hashtable) = New List(Of Hashtable)
        ' Each hashtable holds "id" (the button Name, which is the id_formacion_rol) and "cod"
        ' (the button Text). Only buttons whose Tag equals 1 are included.
        array_elemento_seleccionados = elementos_seleccionados_hsh(tlp_asignar_rol, "gb_roles")

        Dim id_rol_empleado As Integer
        Dim cod_empleado As Integer
        ''Obtenemos el Proceso de seleccion


        Dim tlp_empleados_proceso As TableLayoutPanel = New TableLayoutPanel

        ' ObtenerControles searches depth-first, so the first panel with this name found in that
        ' order is the one used.
        For Each tlp In ObtenerControles(Of TableLayoutPanel)(tlp_asignar_rol)
            If tlp.Name = "empleados_proceso" Then
                tlp_empleados_proceso = tlp
                Exit For
            End If
        Next
        ' If no panel matched, tlp_empleados_proceso is still an empty new panel. dgv_empleados
        ' then stays a blank grid with no selected rows, so nothing is inserted, yet the grid is
        ' still rebuilt and the message still shows.
        For Each dataview In ObtenerControles(Of dgv_paginado)(tlp_empleados_proceso)
            If dataview.Name = "empleados_proceso" Then
                ' Takes the first DataGridView inside the paged control as the one holding the
                ' employee rows.
                For Each dgv In ObtenerControles(Of DataGridView)(dataview)
                    dgv_empleados = dgv
                    Exit For
                Next
            End If

        Next

        ' Only rows in SelectedRows count. With none selected the loop body never runs and nothing
        ' is written.
        For Each row In dgv_empleados.SelectedRows
            ''Obtenemos la persona que queremos asignar
            cod_empleado = CType(row, DataGridViewRow).Cells("cod_empleado").Value
            For x As Integer = 0 To Integer.Parse(array_elemento_seleccionados.Count) - 1
                Dim hs_principal As Hashtable = New Hashtable
                hs_principal = array_elemento_seleccionados(x)
                For Each roles As DictionaryEntry In hs_principal
                    ''obtenemos el id del rol
                    If roles.Key = "id" Then
                        id_rol_empleado = roles.Value
                        ''comprobamos que no existe el empleado que se quiere insertar
                        Dim existe_empleado_proceso_2 As Boolean = False
                        ' Looks for a live row with the same process, employee and role, which
                        ' keeps each such triple to one active assignment.
                        existe_empleado_proceso_2 = ejecutar_select_existe("SELECT r.id_rol_asignado FROM cptcn_formacion_rol_asignado as r WHERE r.f_eliminar IS NULL AND r.id_proceso_seleccion = " & id_proceso_seleccion & " AND r.cod_empleado = " & cod_empleado & " AND r.id_formacion_rol = " & id_rol_empleado & ";")
                        ''Y si no existe lo insertamos en la tabla de asignación
                        If existe_empleado_proceso_2 = False Then
                            ' f_crear takes the database server's NOW(), not the client clock.
                            Dim id_proceso_seleccion_rol_nuevo As Integer = ejecutar_insert("INSERT INTO cptcn_formacion_rol_asignado (id_proceso_seleccion, cod_empleado, id_formacion_rol, e_crear, f_crear) VALUES (" & id_proceso_seleccion & ", " & cod_empleado & ", " & id_rol_empleado & ", " & _auth_id & ", NOW())", "cptcn_formacion_rol_asignado")
                        End If
                    End If
                Next
            Next
        Next
        ' Built after the inserts so that the rebuilt grid includes the rows just added.
        Dim sql_empleados_proceso_rol As String = consulta_roles_asignados_proceso_seleccion(id_proceso_seleccion)

        ''eliminamos la datagrid de abajo
        For Each tlp In ObtenerControles(Of TableLayoutPanel)(tlp_asignar_rol)
            If tlp.Name = "roles_empleados" Then
                tlp_empleados_proceso = tlp
                For Each dataview In ObtenerControles(Of dgv_paginado)(tlp_empleados_proceso)
                    If dataview.Name = "roles_empleados" Then
                        tlp_empleados_proceso.Controls.Remove(dataview)
                    End If
                Next

            End If
        Next

        ''y generamos la nueva
        Dim empleados As dgv_paginado
        empleados = New dgv_paginado(consulta_datatable(sql_empleados_proceso_rol), 5, 0)
        empleados.Name = "roles_empleados"
        empleados.Dock = DockStyle.Fill

        empleados.Location = New Point(1, 1)
        ' Cell (0,0) is empty again after the removal, so the new grid takes the place of the old
        ' one.
        tlp_empleados_proceso.Controls.Add(empleados, 0, 0)
        MsgBox("Se han añadido los roles indicados", MsgBoxStyle.OkOnly, "CONFIGURACIÓN GENERICA")

    End Sub

    ''' <summary>
    ''' Each call opens its own Conexion, fills a new DataTable through a MySqlDataAdapter and
    ''' closes the connection before returning. The table's columns are those the SQL selects.
    ''' </summary>
    Public Function consulta_datatable(ByVal sql As String) As DataTable
        Dim dato As DataTable = New DataTable
        Dim con As Conexion = New Conexion()
        If (Not con.isOpen()) Then
            con.abrirConexion()
        End If


        Dim adap As MySqlConnector.MySqlDataAdapter
        adap = New MySqlConnector.MySqlDataAdapter(sql, con.conexion)
        dato.Clear()
        adap.Fill(dato)

        con.cerrarConexion()
        Return dato
    End Function
    ''' <summary>
    ''' The tag arrives as a string, so gb_roles carries "1" and not the integer 1.
    ''' </summary>
    Public Function crear_groupbox(ByVal nombre As String, ByVal txt As String, ByVal tag As String) As GroupBox
        Dim gbox As GroupBox = New GroupBox
        gbox.Name = nombre
        gbox.Text = txt
        gbox.Tag = tag
        gbox.Dock = DockStyle.Fill
        gbox.FlatStyle = FlatStyle.System
        Return gbox
    End Function
    ''' <summary>
    ''' Creates one toggle button per live role, ordered by code. Each button's Name holds
    ''' id_formacion_rol and its Text holds cod_formacion_rol; elementos_seleccionados_hsh later
    ''' reads them back as "id" and "cod".
    ''' </summary>
    Public Function crear_tlp_botones_roles(ByVal columnas As Integer) As TableLayoutPanel

        Dim sql As String = "SELECT * FROM cptcn_formacion_roles WHERE f_eliminar IS NULL ORDER BY cod_formacion_rol"
        Dim datos As DataTable = New DataTable
        datos = consulta_datatable(sql)

        Dim tlp As TableLayoutPanel = New TableLayoutPanel
        tlp.Location = New Point(1, 1)
        tlp.Name = "tlp_botones_categorias"
        tlp.ColumnCount = columnas
        ' Rounds the row count up. For example, 7 roles in 3 columns gives 7 Mod 3 = 1, so
        ' Floor(2.33) + 1 = 3 rows. With the 1 column passed from crear_gb_roles there is one row
        ' per role, and no roles means no rows.
        tlp.RowCount = IIf(datos.Rows.Count Mod columnas = 0, Math.Floor(datos.Rows.Count / columnas), Math.Floor(datos.Rows.Count / columnas) + 1)
        tlp.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink
        tlp.AutoSize = AutoSize
        Dim i As Integer
        For i = 0 To tlp.ColumnCount - 1
            tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp.ColumnCount))
        Next
        ' Para ajustar altura las filas
        For i = 0 To tlp.RowCount - 1
            ' Height is the panel's size before docking, divided among the rows and raised to at
            ' least 30. With 10 rows the quotient is small, so each row becomes 30 pixels and
            ' AutoScroll handles the overflow.
            Dim num As Integer = tlp.Height / tlp.RowCount
            If num < 30 Then num = 30
            tlp.RowStyles.Add(New RowStyle(SizeType.Absolute, num))
        Next
        tlp.Dock = DockStyle.Fill
        tlp.AutoScroll = True
        Dim fila As Integer = 0
        Dim col As Integer = 0
        For Each row In datos.Rows
            Dim bt As Button = New Button
            ' The optional tag parameter is a String, so every role button starts with Tag "0". It
            ' becomes the integer 1 only after the button is toggled on.
            bt = nuevo_objeto(5, row("id_formacion_rol"), row("cod_formacion_rol"), 0)
            AddHandler bt.Click, AddressOf seleccionar_boton
            bt.BackColor = SystemColors.Control
            tlp.Controls.Add(bt, col, fila)
            ' Fills the grid in row-major order. With 3 columns the buttons land at (0,0), (1,0),
            ' (2,0), then (0,1), and so on.
            If col < (columnas - 1) Then
                col += 1
            Else
                col = 0
                fila += 1
            End If
        Next
        Return tlp
    End Function
    ''' <summary>
    ''' A one-row strip of 7 equal columns; only the first two get buttons here.
    ''' </summary>
    Public Function crear_tlp_botones_todos_ninguno() As TableLayoutPanel
        Dim tlp As TableLayoutPanel = New TableLayoutPanel
        tlp.Location = New Point(1, 1)
        tlp.Name = "tlp_todos_ninguno"
        tlp.ColumnCount = 7 ''ininialmente añadimos un total de 7 botones de selección de categoría
        tlp.RowCount = 1
        tlp.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink
        tlp.AutoSize = AutoSize
        tlp.Tag = 1
        Dim i As Integer
        For i = 0 To tlp.ColumnCount - 1
            ' Each column gets 100/7, about 14.3 percent, so each button takes a seventh of the
            ' width.
            tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100 / tlp.ColumnCount))
        Next
        For i = 0 To tlp.RowCount - 1
            tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp.RowCount))
        Next
        tlp.Dock = DockStyle.Fill

        Dim ToolTip = New ToolTip()

        Dim bt_todos As Button = New Button
        bt_todos = nuevo_objeto(5, "bt_todos", "", 0)

        Dim img_path As String = "todos"
        ' Looks up the image by resource name; if there is no such resource, GetObject gives
        ' Nothing and the button shows no background.
        bt_todos.BackgroundImage = My.Resources.ResourceManager.GetObject(img_path)
        bt_todos.BackgroundImageLayout = ImageLayout.Zoom
        bt_todos.TextImageRelation = TextImageRelation.ImageAboveText
        bt_todos.BackColor = SystemColors.Control
        ToolTip.SetToolTip(bt_todos, "Marcar todos")

        AddHandler bt_todos.Click, AddressOf todos_ninguno
        tlp.Controls.Add(bt_todos, 0, 0)

        Dim bt_ninguno As Button = New Button
        bt_ninguno = nuevo_objeto(5, "bt_ninguno", "", 0)

        img_path = "ninguno"
        bt_ninguno.BackgroundImage = My.Resources.ResourceManager.GetObject(img_path)
        bt_ninguno.BackgroundImageLayout = ImageLayout.Zoom
        bt_ninguno.TextImageRelation = TextImageRelation.ImageAboveText
        bt_ninguno.BackColor = SystemColors.Control
        ToolTip.SetToolTip(bt_ninguno, "Ninguno")
        AddHandler bt_ninguno.Click, AddressOf todos_ninguno
        tlp.Controls.Add(bt_ninguno, 1, 0)

        Return tlp
    End Function

    ''' <summary>
    ''' Marks every role button selected (PaleGreen, Tag 1) or unselected (Control colour, Tag 0),
    ''' depending on which button fired. It then clears the buttons of a group box named "tramos" in
    ''' the chosen form.
    ''' </summary>
    Public Sub todos_ninguno(ByVal sender As Object, ByVal e As EventArgs)
        Dim sender_boton As Button = New Button
        sender_boton = sender

        Dim tlp_botones_todos_ninguno As TableLayoutPanel = New TableLayoutPanel
        ' The button's parent is tlp_todos_ninguno and its grandparent is the divisor built in
        ' crear_gb_roles. Cell (0,1) of that divisor holds the role buttons.
        tlp_botones_todos_ninguno = sender_boton.Parent.Parent


        Dim tlp_roles As TableLayoutPanel = New TableLayoutPanel
        tlp_roles = tlp_botones_todos_ninguno.GetControlFromPosition(0, 1)

        For Each bt In ObtenerControles(Of Button)(tlp_roles)
            Dim boton As Button = New Button
            boton = bt
            If sender_boton.Name = "bt_todos" Then
                boton.BackColor = Color.PaleGreen
                boton.Tag = 1
            ElseIf sender_boton.Name = "bt_ninguno" Then
                boton.BackColor = SystemColors.Control
                boton.Tag = 0
            End If
        Next

        Dim frm_principal As Form = New Form
        ' With no active form (Mono without a window manager) the last open form is kept.
        For Each frm As Form In Application.OpenForms
            frm_principal = frm
            If Form.ActiveForm IsNot Nothing Then frm_principal = Form.ActiveForm
        Next

        Dim gb_roles As GroupBox = New GroupBox
        ' When no group box has this name, obtener_groupbox returns a new empty one, and the loop
        ' below changes nothing.
        gb_roles = obtener_groupbox("tramos", frm_principal)

        For Each bt In ObtenerControles(Of Button)(gb_roles)
            Dim boton As Button = New Button
            boton = bt
            boton.BackColor = SystemColors.Control
            boton.Tag = 0
        Next
    End Sub

    ''' <summary>
    ''' Only a left click, Space or Enter toggles (the keyboard, and Mono also for the mouse, raise
    ''' Click with a plain EventArgs). Selected means PaleGreen with Tag 1, unselected means Control
    ''' colour with Tag 0.
    ''' </summary>
    Private Sub seleccionar_boton(ByVal sender As Button, ByVal e As EventArgs)
        ' The TypeOf test comes first, so the cast to MouseEventArgs runs only when e really is
        ' one. The toggle reads BackColor, not Tag, to decide the current state.
        If TypeOf e IsNot MouseEventArgs OrElse CType(e, MouseEventArgs).Button = MouseButtons.Left Then 'con clic click
            If sender.BackColor = Color.PaleGreen Then
                sender.BackColor = SystemColors.Control
                sender.Tag = 0
            Else
                sender.BackColor = Color.PaleGreen
                sender.Tag = 1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Walks the whole control tree depth-first, adding a parent before its children. A control
    ''' nested at any depth is therefore found, and the result is a new list that callers can safely
    ''' enumerate while they change the tree.
    ''' </summary>
    Public Function ObtenerControles(Of T As Control)(ByVal contenedor As Control) As List(Of T)
        Dim controles As New List(Of T)

        For Each bt As Control In contenedor.Controls
            If TypeOf bt Is T Then
                controles.Add(bt)
            End If
            controles.AddRange(ObtenerControles(Of T)(bt))
        Next

        Return controles
    End Function

    ''' <summary>
    ''' The last group box with the name wins; if none matches, the result is a new empty GroupBox
    ''' rather than Nothing.
    ''' </summary>
    Public Function obtener_groupbox(ByVal nombre As String, ByVal f As Form) As GroupBox

        Dim gb As GroupBox = New GroupBox
        For Each bt In ObtenerControles(Of GroupBox)(f)
            If bt.Name = nombre Then
                gb = bt
            End If
        Next
        Return gb
    End Function

    ''' <summary>
    ''' Builds a control by numeric kind: 1 ComboBox, 2 TextBox, 3 DateTimePicker, 4 Label, 5
    ''' Button, 6 CheckBox, 7 ToolStrip. Every control from kinds 1–7 gets a new ToolTip showing
    ''' texto.
    ''' </summary>
    Private Function nuevo_objeto(ByVal id_cuadro_herramienta As Integer, ByVal nombre As String, ByVal texto As String, Optional ByVal tag As String = "") As Object
        Dim cuadro_herramienta As Object = Nothing
        If id_cuadro_herramienta = 1 Then
            Dim cb As ComboBox = New ComboBox
            cb.Name = nombre
            cb.Dock = DockStyle.Fill
            cb.Margin = New Padding(1)
            cb.DropDownStyle = ComboBoxStyle.DropDown
            cb.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb.AutoCompleteSource = AutoCompleteSource.ListItems
            cb.SelectedText = 0
            cb.Tag = tag
            cuadro_herramienta = cb

        ElseIf id_cuadro_herramienta = 2 Then
            Dim txt As TextBox = New TextBox
            txt.Name = nombre
            txt.Text = texto
            txt.TextAlign = HorizontalAlignment.Center
            txt.Dock = DockStyle.Fill
            txt.Margin = New Padding(1)
            txt.Multiline = False
            txt.Tag = tag
            cuadro_herramienta = txt
        ElseIf id_cuadro_herramienta = 3 Then
            Dim dtp As DateTimePicker = New DateTimePicker
            dtp.Name = nombre
            dtp.Format = DateTimePickerFormat.[Short]
            dtp.Dock = DockStyle.Fill
            dtp.Tag = tag
            cuadro_herramienta = dtp
        ElseIf id_cuadro_herramienta = 4 Then
            Dim lbl As Label = New Label
            lbl.Name = nombre
            lbl.Text = texto
            lbl.Dock = DockStyle.Fill
            lbl.Margin = New Padding(1)
            lbl.TextAlign = ContentAlignment.MiddleCenter
            lbl.Tag = tag
            cuadro_herramienta = lbl
        ElseIf id_cuadro_herramienta = 5 Then
            Dim bt As Button = New Button
            bt.Name = nombre
            bt.Text = texto
            bt.Tag = tag
            bt.Dock = DockStyle.Fill
            bt.Margin = New Padding(1)
            bt.FlatStyle = FlatStyle.Flat
            bt.FlatAppearance.MouseOverBackColor = Color.PaleGreen
            bt.FlatAppearance.BorderSize = 1
            bt.FlatAppearance.BorderColor = Color.DarkGray
            ' Role buttons and all/none buttons replace this transparent colour with
            ' SystemColors.Control after creation.
            bt.BackColor = Color.Transparent
            bt.TextAlign = ContentAlignment.MiddleCenter
            cuadro_herramienta = bt
        ElseIf id_cuadro_herramienta = 6 Then
            Dim ch As CheckBox = New CheckBox
            ch.Name = nombre
            ch.Text = texto
            ch.Dock = DockStyle.Fill
            ch.Margin = New Padding(1)
            ch.TextAlign = ContentAlignment.MiddleCenter
            ch.Tag = tag
            ch.Checked = False
            cuadro_herramienta = ch
        ElseIf id_cuadro_herramienta = 7 Then
            Dim ts As ToolStrip = New ToolStrip
            ts.Name = nombre
            ts.Dock = DockStyle.Fill
            ts.Margin = New Padding(1)
            ts.Tag = tag
            cuadro_herramienta = ts
        End If
        Dim ToolTip = New ToolTip()
        ToolTip.SetToolTip(cuadro_herramienta, texto)
        Return cuadro_herramienta
    End Function

    ''' <summary>
    ''' Reads every returned row and keeps the last non-null value of campo. The result is an empty
    ''' string when there are no rows or every value is DBNull.
    ''' </summary>
    Public Function consulta_string(ByVal sql As String, ByVal campo As String) As String
        Dim resultado As String = ""
        Dim con As Conexion = New Conexion()
        If (Not con.isOpen()) Then
            con.abrirConexion()
        End If

        Dim reader As MySqlConnector.MySqlDataReader
        Dim adap As MySqlConnector.MySqlDataAdapter
        adap = New MySqlConnector.MySqlDataAdapter(sql, con.conexion)
        reader = con.consulta(sql)

        If (Not reader.HasRows) Then
            reader.Close()
        Else
            While (reader.Read())
                If (Not IsDBNull(reader.Item(campo))) Then
                    resultado = reader.Item(campo)
                End If
            End While
            reader.Close()
        End If
        con.cerrarConexion()
        Return resultado
    End Function

    ''' <summary>
    ''' Returns True as soon as the query yields at least one row; the loop only drains the reader.
    ''' </summary>
    Public Function ejecutar_select_existe(ByVal sql As String) As Boolean
        Dim resultado As Boolean = False

        Dim con As Conexion = New Conexion()
        If (Not con.isOpen()) Then
            con.abrirConexion()
        End If

        Dim reader As MySqlConnector.MySqlDataReader
        Dim adap As MySqlConnector.MySqlDataAdapter
        adap = New MySqlConnector.MySqlDataAdapter(sql, con.conexion)
        reader = con.consulta(sql)

        If (Not reader.HasRows) Then
            reader.Close()

        Else
            While (reader.Read())
                resultado = True
            End While
            reader.Close()
        End If
        con.cerrarConexion()


        Return resultado
    End Function

    ''' <summary>
    ''' Every button in the group box is checked, including bt_todos and bt_ninguno. Their Tag stays
    ''' the string "0", so the late-bound comparison with 1 leaves them out, and only role buttons
    ''' toggled to the integer 1 come back.
    ''' </summary>
    Public Function elementos_seleccionados_hsh(ByVal tlp As TableLayoutPanel, ByVal nombre_groupbox As String) As List(Of Hashtable)
        Dim gb_principal As GroupBox = New GroupBox
        For Each gb In ObtenerControles(Of GroupBox)(tlp)
            If gb.Name = nombre_groupbox Then
                gb_principal = gb
            End If
        Next
        Dim array_elemento_seleccionados As List(Of Hashtable) = New List(Of Hashtable)
        For Each bt In ObtenerControles(Of Button)(gb_principal)
            If bt.Tag = 1 Then 'si está seleccionado
                Dim boton As Button = New Button

                boton = bt 'asignamos bt a boton para poder trabajar

                Dim hash_item = New Hashtable
                hash_item("id") = boton.Name
                hash_item("cod") = boton.Text
                array_elemento_seleccionados.Add(hash_item)
            End If
        Next

        Return array_elemento_seleccionados

    End Function

    ''' <summary>
    ''' Each call opens its own Conexion, runs the statement through manipuladorDatos, and returns
    ''' whatever ultimo_id reports for the given table before the connection is closed.
    ''' </summary>
    Public Function ejecutar_insert(ByVal sql As String, tabla As String) As Integer
        'ejecuta un insert, update o similar
        Dim id_insert As Integer = 0
        Dim con As Conexion = New Conexion()
        If (Not con.isOpen()) Then
            con.abrirConexion()
        End If

        con.manipuladorDatos(sql)
        id_insert = con.ultimo_id(tabla)
        con.cerrarConexion()
        Return id_insert
    End Function

End Class
