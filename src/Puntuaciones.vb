Imports System.IO
Imports System.Runtime.CompilerServices
Imports Renci.SshNet.Messages
Imports System.Data.SqlClient
Imports MySqlConnector
Imports System.Data.OleDb
Imports DataGridViewAutoFilter
Imports System.Text.RegularExpressions

''' <summary>
''' Screen for viewing and editing employee scores, assembled at run time inside tlp_puntuaciones.
''' Column 0 holds the header (row 0) and the scores grid (rows 1–2). Column 1 holds the Excel panel
''' (rows 0–1) and, at cell (1,2), one swappable slot. That slot receives the scoring grid or the
''' create and manual-entry forms, and each of these replaces whatever is there. Permissions are
''' fetched again on every protected action, so a change made in the database applies without
''' reopening the form.
''' </summary>
Public Class Puntuaciones
    ''' <summary>
    ''' The user's code. It is passed to every permission lookup and concatenated unquoted into the
    ''' e_crear value of inserts, so it must hold numeric text.
    ''' </summary>
    Public _auth_id As String
    Public _permisos As ArrayList
    ''' <summary>
    ''' Overwritten with a fresh list by every permission check in this class. It is also handed to
    ''' SeleccionPersonal in formato_dtg.
    ''' </summary>
    Public _permisos_cptcn As ArrayList
    ''' <summary>
    ''' Only passed to the ConsultasCaptador, SeleccionPersonal and ArchivosExcel constructors. The
    ''' asunto the user works on is always read from the combos instead.
    ''' </summary>
    Public id_asunto_ As Integer
    Public id_cliente_ As Integer
    ''' <summary>
    ''' Stays empty until Load reaches its last line. Load exits early without the base permission,
    ''' and then the Excel export and import receive an empty folder.
    ''' </summary>
    Public _ruta_puntuaciones As String = ""
    ''' <summary>
    ''' These four fields point at the panels currently mounted. Handlers look up cb_asunto and
    ''' cb_mando through tlp_excel, so it must be the same instance that Load places at (1,0).
    ''' </summary>
    Private tlp_encabezado As New TableLayoutPanel
    Private tlp_excel As New TableLayoutPanel
    Private tlp_grid_puntuaciones As New TableLayoutPanel
    Private tlp_puntuar_asunto_mando As New TableLayoutPanel
    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Runs three independent permission gates. Without "Puntuaciones" the form stays empty. The
    ''' other two gates each decide only whether their own panel is built, and each missing
    ''' permission shows its own message.
    ''' </summary>
    Private Sub Puntuaciones_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Buscar los permisos de esta pantalla en la base de datos segun el codigo de empleado:
        Dim para_ver As String = "Puntuaciones" 'Cambiar por el permiso que queremos usar
        ' Panel_Inicio is instantiated only to call recuperar_permisos_cptcn. The list is fetched
        ' again before each check rather than reused.
        Dim n_ As New Panel_Inicio
        _permisos_cptcn = n_.recuperar_permisos_cptcn(Me._auth_id)
        If _permisos_cptcn.Contains(para_ver) = False Then
            MsgBox("No tiene acceso a " + para_ver)
            Exit Sub
        End If
        Dim permiso_ver_puntuaciones As String = "Ver puntuaciones" 'Cambiar por el permiso que queremos usar
        _permisos_cptcn = n_.recuperar_permisos_cptcn(Me._auth_id)
        If _permisos_cptcn.Contains(permiso_ver_puntuaciones) = False Then
            MsgBox("No tiene acceso a " + permiso_ver_puntuaciones)
        Else
            ' The header and the unfiltered grid are created together, so a user without this
            ' permission also loses the asunto filter and the reset button.
            tlp_encabezado = añadir_tlp_puntuacion_barra_encabezado(tlp_puntuaciones, 10, 2)
            ' Passing -1 for both asunto and employee selects the summary mode of
            ' añadir_tlp_grid_puntuaciones: one row per employee.
            tlp_grid_puntuaciones = añadir_tlp_grid_puntuaciones(tlp_puntuaciones, 1, 1, -1, -1)
            tlp_puntuaciones.Controls.Add(tlp_encabezado, 0, 0)
            tlp_puntuaciones.Controls.Add(tlp_grid_puntuaciones, 0, 1)
            ' The row span of 2 lets the grid occupy rows 1 and 2 of column 0. This leaves (1,2)
            ' free as the slot for the scoring grid and the forms.
            tlp_puntuaciones.SetRowSpan(tlp_grid_puntuaciones, 2)
        End If
        Dim permiso_puntuaciones_generar As String = "Generar puntuaciones" 'Cambiar por el permiso que queremos usar
        _permisos_cptcn = n_.recuperar_permisos_cptcn(Me._auth_id)
        If _permisos_cptcn.Contains(permiso_puntuaciones_generar) = False Then
            MsgBox("No tiene acceso a " + permiso_puntuaciones_generar)
        Else
            ' Spans rows 0–1 of column 1, directly above the slot at (1,2) that its buttons and
            ' combos fill.
            tlp_excel = añadir_tlp_puntuacion_excel(tlp_puntuaciones, 10, 3)
            tlp_puntuaciones.Controls.Add(tlp_excel, 1, 0)
            tlp_puntuaciones.SetRowSpan(tlp_excel, 2)
        End If
        ' Built regardless of the two optional permissions. The returned path ends in a backslash,
        ' ready for generar_excel and importar_excel to pass on.
        _ruta_puntuaciones = crear_directorio("C:\Solvirel_SeleccionPersonal\Puntuaciones")
    End Sub
    ''' <summary>
    ''' Creates the folder only when it is missing; CreateDirectory also creates any missing parent
    ''' folders. Appends "\" so callers can concatenate a file name. For example,
    ''' "C:\X\Puntuaciones" becomes "C:\X\Puntuaciones\".
    ''' </summary>
    Private Function crear_directorio(ruta As String) As String
        If Not (IO.Directory.Exists(ruta)) Then
            IO.Directory.CreateDirectory(ruta)
        End If
        Return ruta & "\"
    End Function
    ''' <summary>
    ''' Builds the filter bar. Picking an asunto replaces the grid at (0,1) with that asunto's
    ''' scores, and the reset button brings back the summary. col and fila only size the panel; the
    ''' controls always go to columns 0, 1 and 4 of row 0.
    ''' </summary>
    Public Function añadir_tlp_puntuacion_barra_encabezado(ByVal obj As TableLayoutPanel, ByVal col As Integer, ByVal fila As Integer) As TableLayoutPanel
        Dim consultas_global As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tlp As New TableLayoutPanel
        'Propiedades de formulario
        tlp.Location = New System.Drawing.Point(1, 1)
        tlp.Name = obj.Name & "_encabezado"
        tlp.ColumnCount = col
        tlp.RowCount = fila
        tlp.AutoSize = True
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        'añadir columnas y filas
        For index = 0 To tlp.ColumnCount - 1
            ' Every column gets the same percent weight, 1/col. With col = 10 each weight is 0.1,
            ' so the columns share the width equally.
            tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp.ColumnCount))
        Next
        For index = 0 To tlp.RowCount - 1
            tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp.RowCount))
        Next
        tlp.Dock = DockStyle.Fill
        Dim lb_asunto As New Label
        ' nuevo_objeto returns Object: code 4 builds a Label and code 5 a Button. Late binding
        ' converts the result into the typed variable, replacing the instance created by As New.
        lb_asunto = nuevo_objeto(4, "lb_asunto", "Asunto")
        Dim bt_resetear As New Button
        bt_resetear = nuevo_objeto(5, "bt_resetear", "Resetear", 0)
        AddHandler bt_resetear.Click, AddressOf puntuacion_media_resetear
        Dim cb_asunto As New ComboBox
        ' The SQL is stored in the combo's Tag, which cargar_combobox then receives. The aliases
        ' nombre and codigo are required because that overload binds DisplayMember "nombre" and
        ' ValueMember "codigo".
        cb_asunto = nuevo_objeto(1, "cb_asunto", "", "SELECT asunto AS nombre, id_asunto AS codigo FROM asuntos WHERE estado_asunto_libro ='Abierto' or estado_asunto_libro ='Gastos Delegación' or estado_asunto_libro='Gastos Generales'")
        cargar_combobox(cb_asunto, cb_asunto.Tag)
        ' Attached after the list is loaded, so the binding done by cargar_combobox does not
        ' rebuild the grid.
        AddHandler cb_asunto.SelectedValueChanged, AddressOf puntuacion_media_asunto
        tlp.Controls.Add(lb_asunto, 0, 0)
        tlp.Controls.Add(cb_asunto, 1, 0)
        tlp.Controls.Add(bt_resetear, 4, 0)
        Return tlp
    End Function
    ''' <summary>
    ''' Builds the Excel panel. The asunto combo lists only asuntos that have a non-deleted mando
    ''' assignment, and the mando combo lists the mandos assigned to the chosen asunto. Choosing
    ''' both fills slot (1,2) with the scoring grid. The four buttons open the assignment form,
    ''' export to Excel, import from Excel and open the manual-entry form.
    ''' </summary>
    Public Function añadir_tlp_puntuacion_excel(ByVal obj As TableLayoutPanel, ByVal col As Integer, ByVal fila As Integer) As TableLayoutPanel
        Dim tlp As New TableLayoutPanel
        'Propiedades de formulario
        tlp.Location = New System.Drawing.Point(1, 1)
        tlp.Name = obj.Name & "_excel"
        tlp.ColumnCount = col
        tlp.RowCount = fila
        tlp.AutoSize = True
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        'añadir columnas y filas
        For index = 0 To tlp.ColumnCount - 1
            tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp.ColumnCount))
        Next
        For index = 0 To tlp.RowCount - 1
            tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp.RowCount))
        Next
        tlp.Dock = DockStyle.Fill
        Dim bt_generar As New Button
        Dim bt_generar_excel As New Button
        Dim bt_importar_excel As New Button
        Dim bt_entrada_manual As New Button
        bt_generar = nuevo_objeto(5, "bt_generar_puntuacion", "Generar Asunto y Mando Puntuacion", 0)
        bt_generar_excel = nuevo_objeto(5, "bt_generar_excel", "Generar Excel", 0)
        AddHandler bt_generar_excel.Click, AddressOf generar_excel
        bt_importar_excel = nuevo_objeto(5, "bt_importar_excel", "Importar Excel", 0)
        AddHandler bt_importar_excel.Click, AddressOf importar_excel
        bt_entrada_manual = nuevo_objeto(5, "bt_entrada_manual", "Añadir Empleado Manualmente", 0)
        Dim lb_asunto, lb_mando As New Label
        lb_asunto = nuevo_objeto(4, "lb_asunto", "Asunto")
        lb_mando = nuevo_objeto(4, "lb_mando", "Mando")
        Dim cb_asunto, cb_mando As New ComboBox
        'Mostrar solo los que se puedan crear ya que no hay puntuaciones
        cb_asunto = nuevo_objeto(1, "cb_asunto", "", "SELECT DISTINCT c.id_asunto as codigo, a.asunto as nombre FROM cptcn_puntuaciones_mandos AS c LEFT JOIN asuntos AS a ON a.id_asunto = c.id_asunto 
WHERE c.f_eliminar IS NULL ORDER BY nombre")
        ' The asunto query includes only asuntos present in cptcn_puntuaciones_mandos with
        ' f_eliminar unset. The LEFT JOIN only adds the display name.
        cargar_combobox(cb_asunto, cb_asunto.Tag)
        ' The Tag keeps the mando query as a template with the literal @asunto. asunto_puntuar and
        ' bt_cerrar_puntuacion replace that text with an id before each reload.
        cb_mando = nuevo_objeto(1, "cb_mando", "", "SELECT DISTINCT c.mando as codigo, e.nombre_completo as nombre FROM cptcn_puntuaciones_mandos AS c LEFT JOIN empleados AS e ON e.cod_empleado = c.mando 
WHERE c.f_eliminar IS NULL AND c.id_asunto = @asunto GROUP BY c.mando ORDER BY nombre")
        cargar_combobox(cb_mando, cb_mando.Tag.replace("@asunto", cb_asunto.SelectedIndex))
        ' Grid positions (column, row): generate at (0,0) spanning 3; Excel buttons at (7,0) and
        ' (7,1) spanning 3; labels in column 3; combos at (4,0) and (4,1) spanning 2; manual entry
        ' at (0,2) spanning 2.
        tlp.Controls.Add(bt_generar, 0, 0)
        tlp.SetColumnSpan(bt_generar, 3)
        tlp.Controls.Add(bt_generar_excel, 7, 0)
        tlp.SetColumnSpan(bt_generar_excel, 3)
        tlp.Controls.Add(bt_importar_excel, 7, 1)
        tlp.SetColumnSpan(bt_importar_excel, 3)
        tlp.Controls.Add(lb_asunto, 3, 0)
        tlp.Controls.Add(lb_mando, 3, 1)
        tlp.Controls.Add(cb_asunto, 4, 0)
        tlp.SetColumnSpan(cb_asunto, 2)
        tlp.Controls.Add(cb_mando, 4, 1)
        tlp.SetColumnSpan(cb_mando, 2)
        tlp.Controls.Add(bt_entrada_manual, 0, 2)
        tlp.SetColumnSpan(bt_entrada_manual, 2)
        ' Attached only after both lists are loaded, so the initial binding does not run the
        ' handlers. Both handlers take no parameters, which VB's relaxed delegate conversion
        ' accepts.
        AddHandler cb_asunto.SelectedIndexChanged, AddressOf asunto_puntuar
        AddHandler cb_mando.SelectedIndexChanged, AddressOf mando_puntuar
        AddHandler bt_generar.Click, AddressOf form_nueva_puntuacion
        AddHandler bt_entrada_manual.Click, AddressOf form_puntuacion_manual
        Return tlp
    End Function
    ''' <summary>
    ''' Rebuilds the grid with no filters. The loop finds the control that GetPositionFromControl
    ''' reports at column 0, row 1 — the grid panel, whose row span starts there. Exit For ends the
    ''' loop after the first match, so exactly one control is removed.
    ''' </summary>
    Public Sub puntuacion_media_resetear(sender As Button, e As EventArgs)
        For Each control As Control In Me.tlp_puntuaciones.Controls
            Dim Ubicacion_del_control As TableLayoutPanelCellPosition = Me.tlp_puntuaciones.GetPositionFromControl(control)
            If Ubicacion_del_control.Column = 0 And Ubicacion_del_control.Row = 1 Then
                Me.tlp_puntuaciones.Controls.Remove(control) 'borrará el control
                Exit For
            End If
        Next

        Dim id_asunto As Integer = -1
        Dim id_empleado As Integer = -1
        ' -1 for both values selects the summary query again, the same view Load shows.
        tlp_grid_puntuaciones = añadir_tlp_grid_puntuaciones(tlp_puntuaciones, 1, 1, id_asunto, id_empleado)
        tlp_puntuaciones.Controls.Add(tlp_grid_puntuaciones, 0, 1)
        tlp_puntuaciones.SetRowSpan(tlp_grid_puntuaciones, 2)
    End Sub
    ''' <summary>
    ''' Filters the grid by the asunto picked in the header. The panel at (0,1) is removed, then a
    ''' new one is built from the combo's SelectedValue, with -1 for the employee so only the asunto
    ''' condition is added.
    ''' </summary>
    Public Sub puntuacion_media_asunto(sender As ComboBox, e As EventArgs)
        Dim cb As New ComboBox
        cb = sender
        For Each control As Control In Me.tlp_puntuaciones.Controls
            Dim Ubicacion_del_control As TableLayoutPanelCellPosition = Me.tlp_puntuaciones.GetPositionFromControl(control)
            If Ubicacion_del_control.Column = 0 And Ubicacion_del_control.Row = 1 Then
                Me.tlp_puntuaciones.Controls.Remove(control) 'borrará el control
                Exit For
            End If
        Next
        Dim id_asunto As Integer = cb.SelectedValue
        Dim id_empleado As Integer = -1
        tlp_grid_puntuaciones = añadir_tlp_grid_puntuaciones(tlp_puntuaciones, 1, 1, id_asunto, id_empleado)
        tlp_puntuaciones.Controls.Add(tlp_grid_puntuaciones, 0, 1)
        tlp_puntuaciones.SetRowSpan(tlp_grid_puntuaciones, 2)
    End Sub
    ''' <summary>
    ''' Double-click navigation on the scores grid. Clicks on headers (RowIndex or ColumnIndex -1)
    ''' are ignored. Double-clicking a cell in the asunto column filters by that asunto. Any other
    ''' cell filters by the row's "codigo", the employee code.
    ''' </summary>
    Public Sub puntuacion_media_asunto_empleado(sender As DataGridView, e As DataGridViewCellEventArgs)
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then
            Exit Sub
        End If
        Dim dgv As New DataGridView
        dgv = sender
        Dim id_asunto As Integer = -1
        Dim nombre_asunto As String = ""
        Dim valor_asunto As String
        ' Takes the first column whose name contains "asunto". That is "ult_asunto" in summary
        ' mode and "asunto" in filtered mode, so the same handler works on both layouts.
        For Each col As DataGridViewColumn In dgv.Columns
            If col.Name.Contains("asunto") Then
                nombre_asunto = col.Name
                Exit For
            End If
        Next
        ' Read before the grid panel is removed, because the clicked grid belongs to that panel.
        valor_asunto = dgv.Rows(e.RowIndex).Cells(nombre_asunto).Value
        For Each control As Control In Me.tlp_puntuaciones.Controls
            Dim Ubicacion_del_control As TableLayoutPanelCellPosition = Me.tlp_puntuaciones.GetPositionFromControl(control)
            If Ubicacion_del_control.Column = 0 And Ubicacion_del_control.Row = 1 Then
                Me.tlp_puntuaciones.Controls.Remove(control) 'borrará el control
                Exit For
            End If
        Next
        If dgv.Columns(e.ColumnIndex).Name = nombre_asunto Then
            Dim nombre_consulta = "SELECT id_asunto FROM asuntos WHERE asunto = @asunto;"
            Dim campo = "id_asunto"
            ' The grid shows the asunto's name, so its id is looked up by name through a
            ' parameterised query.
            id_asunto = consulta_string_parametro(nombre_consulta, campo, "@asunto", valor_asunto)
            tlp_grid_puntuaciones = añadir_tlp_grid_puntuaciones(tlp_puntuaciones, 1, 1, id_asunto, -1)
            tlp_puntuaciones.Controls.Add(tlp_grid_puntuaciones, 0, 1)
            tlp_puntuaciones.SetRowSpan(tlp_grid_puntuaciones, 2)
        Else
            ' Example: double-clicking the name in a summary row whose codigo is 57 replaces the
            ' grid with every score of employee 57, each with its asunto, date and mando.
            Dim id_emp As Integer = dgv.Rows(e.RowIndex).Cells("codigo").Value
            tlp_grid_puntuaciones = añadir_tlp_grid_puntuaciones(tlp_puntuaciones, 1, 1, -1, id_emp)
            tlp_puntuaciones.Controls.Add(tlp_grid_puntuaciones, 0, 1)
            tlp_puntuaciones.SetRowSpan(tlp_grid_puntuaciones, 2)
        End If
    End Sub
    ''' <summary>
    ''' Builds a panel holding a paged grid of scores. The inner query lists each non-deleted score.
    ''' Window w orders an employee's scores newest first, so FIRST_VALUE gives the asunto of their
    ''' latest score. Window w1 covers all their rows, so suma_punt/cuenta_punt is their average.
    ''' Filters are applied inside, so the average covers only the filtered rows.
    ''' </summary>
    Public Function añadir_tlp_grid_puntuaciones(ByVal obj As TableLayoutPanel, ByVal col As Integer, ByVal fila As Integer, id_asunto As Integer, cod_empleado As Integer) As TableLayoutPanel
        Dim consultas_global As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim condicion_asunto As String = ""
        Dim condicion_empleado As String = ""
        Dim order_by = ""
        Dim group_by = ""
        Dim select_cols = " a.cod_empleado as codigo,
a.nombre_completo as nombre,
ROUND(a.suma_punt/a.cuenta_punt, 2) as puntuacion_media,
a.asunto,
a.fecha,
ROUND(a.valor, 2) as puntuacion,
a.mando, 
Null as cod_categoria"
        'añadir filas y columnas
        Dim tlp_grid As New TableLayoutPanel
        'Propiedades de formulario
        tlp_grid.Location = New System.Drawing.Point(1, 1)
        tlp_grid.Name = obj.Name & "_grid_puntuaciones"
        tlp_grid.ColumnCount = col
        tlp_grid.RowCount = fila
        tlp_grid.AutoSize = True
        tlp_grid.AutoSizeMode = AutoSizeMode.GrowAndShrink
        'añadir columnas y filas
        For index = 0 To tlp_grid.ColumnCount - 1
            tlp_grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp_grid.ColumnCount))
        Next
        For index = 0 To tlp_grid.RowCount - 1
            tlp_grid.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp_grid.RowCount))
        Next
        tlp_grid.Dock = DockStyle.Fill
        ' -1 is the "no filter" sentinel; any other value, including 0, adds a condition.
        If Not id_asunto = -1 Then
            condicion_asunto = " AND cm.id_asunto = " & id_asunto
        End If
        If Not cod_empleado = -1 Then
            condicion_empleado = " AND c.cod_empleado = " & cod_empleado
        End If
        ' Summary mode. order_by carries an outer WHERE that keeps only rows from the employee's
        ' latest asunto, and GROUP BY collapses them to one row. Example: 4 in asunto A (older)
        ' and 3 in asunto B (newest) give veces_puntuado 2, media 3.5, ult_asunto B and
        ' ult_puntuacion 3.
        If cod_empleado = -1 And id_asunto = -1 Then
            order_by = " WHERE a.ult_valoracion = a.id_asunto"
            select_cols = " a.cuenta_punt as veces_puntuado, 
a.cod_empleado as codigo,
a.nombre_completo as nombre,
ROUND(a.suma_punt/a.cuenta_punt, 2) as puntuacion_media,
a.asunto as ult_asunto,
a.fecha as ult_fecha,
ROUND(a.valor, 2) as ult_puntuacion,
a.mando as ult_mando, 
Null as cod_categoria"
            group_by = " GROUP BY a.cod_empleado"
        End If
        ' The output columns come from select_cols, so they differ by mode.
        ' puntuacion_media_asunto_empleado depends on the asunto column's name and on "codigo".
        Dim consulta_datagrid = "SELECT " & select_cols & "
FROM (
SELECT
	c.cod_empleado,
	FIRST_VALUE(cm.id_asunto) over w as ult_valoracion,
    cm.id_asunto,
	c.f_crear as fecha,
	e.nombre_completo,
	a.asunto,
	c.valor,
	SUM(c.valor) over w1 as suma_punt,
	COUNT(c.valor) over w1 as cuenta_punt,
	cm.mando as cod_mando,
	m.nombre_completo AS mando 
FROM
	cptcn_puntuaciones AS c
	LEFT JOIN cptcn_puntuaciones_mandos AS cm ON cm.id_puntuacion_mando = c.id_puntuacion_mando
	LEFT JOIN asuntos AS a ON a.id_asunto = cm.id_asunto
	LEFT JOIN empleados AS e ON e.cod_empleado = c.cod_empleado
	LEFT JOIN empleados AS m ON m.cod_empleado = cm.mando 
WHERE
	c.f_eliminar IS NULL " & condicion_asunto & condicion_empleado & "
window w as (PARTITION BY c.cod_empleado ORDER BY c.f_crear DESC), w1 as (PARTITION BY c.cod_empleado)) as a " & order_by & group_by
        ' Handlers are attached to each DataGridView found directly inside a TableLayoutPanel
        ' child of the paged control. Mode 1 of formato_dtg adds double-click navigation and row
        ' striping.
        Dim dgv As New dgv_paginado(consulta_datatable(consulta_datagrid), 5, 1)
        dgv.Dock = DockStyle.Fill
        dgv.Location = New System.Drawing.Point(1, 1)
        For Each ctrl As Control In dgv.Controls
            If TypeOf ctrl Is TableLayoutPanel Then
                Dim tblp As TableLayoutPanel = CType(ctrl, TableLayoutPanel)
                For Each control_interno As Control In tblp.Controls
                    If TypeOf control_interno Is DataGridView Then
                        Dim dtg As DataGridView = CType(control_interno, DataGridView)
                        formato_dtg(1, dtg)
                    End If
                Next
            End If
        Next
        tlp_grid.Controls.Add(dgv, 0, 0)
        ' Spans 2 columns even when col is 1; the TableLayoutPanel adjusts its layout to hold the
        ' span.
        tlp_grid.SetColumnSpan(dgv, 2)
        Return tlp_grid
    End Function
    Public Sub asunto_puntuar()
        Dim id_as As Integer
        For Each control As Control In Me.ObtenerControles(Of ComboBox)(tlp_excel)
            Dim cb As ComboBox
            cb = control
            If cb.Name.Contains("asunto") Then
                id_as = cb.SelectedValue
            ElseIf cb.Name.Contains("mando") Then
                cargar_combobox(cb, cb.Tag.ToString.Replace("@asunto", id_as))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Shows the scoring grid for the chosen asunto and mando in slot (1,2), replacing whatever
    ''' form or grid is there. A combo with empty text leaves its id at 0.
    ''' </summary>
    Public Sub mando_puntuar()
        For Each control As Control In Me.tlp_puntuaciones.Controls
            Dim Ubicacion_del_control As TableLayoutPanelCellPosition = Me.tlp_puntuaciones.GetCellPosition(control)
            If Ubicacion_del_control.Column = 1 And Ubicacion_del_control.Row = 2 Then
                Me.tlp_puntuaciones.Controls.Remove(control) 'borrará el control
                Exit For
            End If
        Next
        Dim id_asunto As Integer
        Dim id_mando As Integer
        For Each control As Control In Me.ObtenerControles(Of ComboBox)(tlp_excel)
            Dim cb As ComboBox
            cb = control
            If cb.Name.Contains("asunto") And cb.Text.Length > 0 Then
                id_asunto = cb.SelectedValue
            End If
        Next
        For Each control As Control In Me.ObtenerControles(Of ComboBox)(tlp_excel)
            Dim cb As ComboBox
            cb = control
            If cb.Name.Contains("mando") And cb.Text.Length > 0 Then
                id_mando = cb.SelectedValue
            End If
        Next
        ' añadir_tlp_puntuar_asunto_mando exits without a value when the user lacks "Ver
        ' puntuaciones". The slot then stays empty after the removal above.
        tlp_puntuar_asunto_mando = añadir_tlp_puntuar_asunto_mando(tlp_puntuaciones, 0, 1, id_asunto, id_mando)
        If tlp_puntuar_asunto_mando IsNot Nothing Then
            tlp_puntuaciones.Controls.Add(tlp_puntuar_asunto_mando, 1, 2)
        End If
    End Sub
    ''' <summary>
    ''' Builds the grid where a mando scores employees of an asunto. CTE l lists the employees in
    ''' that asunto's selection processes, with their category. CTE p holds the scores that mando
    ''' has given in that asunto. The INNER JOIN keeps only listed employees, and the LEFT JOIN
    ''' leaves valor Null for those not yet scored.
    ''' </summary>
    Public Function añadir_tlp_puntuar_asunto_mando(ByVal obj As TableLayoutPanel, ByVal col As Integer, ByVal fila As Integer, id_asunto As Integer, cod_mando As Integer) As TableLayoutPanel
        'Buscar los permisos de esta pantalla en la base de datos segun el codigo de empleado:
        Dim para_ver As String = "Ver puntuaciones" 'Cambiar por el permiso que queremos usar
        Dim n_ As New Panel_Inicio
        _permisos_cptcn = n_.recuperar_permisos_cptcn(Me._auth_id)
        If _permisos_cptcn.Contains(para_ver) = False Then
            MsgBox("No tiene acceso a " + para_ver)
            Exit Function
        End If

        Dim consultas_global As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        'añadir filas y columnas
        Dim tlp_grid As New TableLayoutPanel
        'Propiedades de formulario
        tlp_grid.Location = New System.Drawing.Point(1, 1)
        tlp_grid.Name = obj.Name & "_grid_puntuaciones"
        ' mando_puntuar passes col = 0, so the style loop adds nothing. For larger values the
        ' first column gets weight 0.9 and the rest 0.1 each.
        tlp_grid.ColumnCount = col
        tlp_grid.RowCount = fila
        tlp_grid.AutoSize = True
        tlp_grid.AutoSizeMode = AutoSizeMode.GrowAndShrink
        'añadir columnas y filas
        For index = 0 To tlp_grid.ColumnCount - 1
            If index = 0 Then
                tlp_grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.9))
            Else
                tlp_grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.1))
            End If
        Next

        tlp_grid.RowStyles.Add(New RowStyle(SizeType.Percent, 1))

        tlp_grid.Dock = DockStyle.Fill
        ' The selected columns are id_puntuacion, cod_empleado, nombre_completo,
        ' id_proceso_seleccion, categoria and valor. valor sits at index 5, the only column
        ' guardar_puntuacion_manual_CellValueChanged saves. An employee listed in two processes of
        ' the asunto appears twice.
        Dim consulta = "WITH 
l as (SELECT l.cod_empleado, c.descripcion, l.id_proceso_seleccion, p.id_asunto FROM cptcn_listados as l LEFT JOIN cptcn_proceso_seleccion AS p ON p.id_proceso_seleccion = l.id_proceso_seleccion AND p.f_eliminar IS NULL 
LEFT JOIN cptcn_categorias AS c ON c.id_categoria = l.id_categoria WHERE l.f_eliminar IS NULL AND p.id_asunto = " & id_asunto & " AND l.cod_empleado), 
p as (SELECT p.id_puntuacion, p.cod_empleado, s.asunto, pm.mando, p.valor, pm.id_puntuacion_mando FROM cptcn_puntuaciones as p LEFT JOIN cptcn_puntuaciones_mandos AS pm ON pm.id_puntuacion_mando = p.id_puntuacion_mando AND pm.f_eliminar IS NULL 
LEFT JOIN asuntos AS s ON s.id_asunto = pm.id_asunto LEFT JOIN empleados AS e ON e.cod_empleado = p.cod_empleado LEFT JOIN empleados AS m ON m.cod_empleado = pm.mando WHERE p.f_eliminar IS NULL AND pm.id_asunto = " & id_asunto & " AND pm.mando = " & cod_mando & ") 
SELECT 
	p.id_puntuacion, 
	e.cod_empleado, 
	e.nombre_completo, 
	l.id_proceso_seleccion, 
	l.descripcion as categoria, 
	p.valor
FROM
	empleados as e
INNER JOIN l ON l.cod_empleado = e.cod_empleado
LEFT JOIN p ON p.cod_empleado = e.cod_empleado	
ORDER BY nombre"
        ' Mode 2 of formato_dtg saves each finished cell edit to the database and stripes the
        ' rows.
        Dim dgv As New dgv_paginado(consulta_datatable(consulta), 5, 0)
        dgv.Dock = DockStyle.Fill
        dgv.Location = New System.Drawing.Point(1, 1)
        For Each ctrl As Control In dgv.Controls
            If TypeOf ctrl Is TableLayoutPanel Then
                Dim tblp As TableLayoutPanel = CType(ctrl, TableLayoutPanel)
                For Each control_interno As Control In tblp.Controls
                    If TypeOf control_interno Is DataGridView Then
                        Dim dtg As DataGridView = CType(control_interno, DataGridView)
                        formato_dtg(2, dtg)
                    End If
                Next
            End If
        Next
        tlp_grid.Controls.Add(dgv, 0, 0)
        tlp_grid.SetColumnSpan(dgv, 2)
        Return tlp_grid
    End Function
    ''' <summary>
    ''' Attaches handlers by mode: 1 adds double-click navigation, 2 saves edits, and 1 and 2 also
    ''' add plain striping; 3 and 4 use the colouring variants that read specific columns. Calling
    ''' it twice on one grid attaches every handler twice.
    ''' </summary>
    Public Sub formato_dtg(id_ As Integer, dtg As DataGridView)
        Dim consultas_global As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Select Case id_
            Case 1
                AddHandler dtg.CellDoubleClick, AddressOf puntuacion_media_asunto_empleado
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_solo_alternar_color_filas
            Case 2
                AddHandler dtg.CellEndEdit, AddressOf guardar_puntuacion_manual_CellValueChanged
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_solo_alternar_color_filas
            Case 3
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_alojamiento
            Case 4
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_listado_reservas
        End Select
    End Sub
    ''' <summary>
    ''' Stripes rows by the last digit of the row index. Index 20 ends in "0" and gets LightGray;
    ''' index 13 ends in "3" and gets WhiteSmoke. Any exception is swallowed, leaving the rows
    ''' styled up to that point.
    ''' </summary>
    Public Sub dgv_DataBindingComplete_solo_alternar_color_filas(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            For Each C As DataGridViewRow In sender.Rows
                If "0,2,4,6,8".Contains(C.Index.ToString.Substring(C.Index.ToString.Length - 1, 1)) Then
                    C.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    C.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    Public Sub dgv_DataBindingComplete_alojamiento(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            For Each C As DataGridViewRow In sender.Rows
                If "0,2,4,6,8".Contains(C.Index.ToString.Substring(C.Index.ToString.Length - 1, 1)) Then
                    C.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    C.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
                ' A Null Aloj_confirmado counts as 0. Only 1 turns the row PaleGreen, overriding
                ' the stripe. If the column does not exist, the lookup throws and the Catch ends
                ' the styling at that row.
                Dim valor As Integer = IIf(IsDBNull(C.Cells("Aloj_confirmado").Value), 0, C.Cells("Aloj_confirmado").Value)
                If valor = 1 Then
                    C.DefaultCellStyle.BackColor = Color.PaleGreen
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Colours are applied in order and the last one wins. The stripe comes first, then
    ''' PaleGoldenrod when cod_proceso_seleccion is non-empty, then Red when f_anular is set. A Null
    ''' identificador colours only that cell Yellow, on top of any row colour.
    ''' </summary>
    Public Sub dgv_DataBindingComplete_listado_reservas(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            For Each C As DataGridViewRow In sender.Rows
                If "0,2,4,6,8".Contains(C.Index.ToString.Substring(C.Index.ToString.Length - 1, 1)) Then
                    C.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    C.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If

                Dim id_proceso_seleccion As String = IIf(IsDBNull(C.Cells("cod_proceso_seleccion").Value), "", C.Cells("cod_proceso_seleccion").Value)

                If id_proceso_seleccion.Length > 0 Then
                    C.DefaultCellStyle.BackColor = Color.PaleGoldenrod
                End If

                If Not IsDBNull(C.Cells("f_anular").Value) Then
                    C.DefaultCellStyle.BackColor = Color.Red
                End If

                If IsDBNull(C.Cells("identificador").Value) Then
                    C.Cells("identificador").Style.BackColor = Color.Yellow
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Factory for the controls used on this screen: 1 combo, 2 textbox, 3 date picker, 4 label, 5
    ''' button, 6 checkbox, 7 toolstrip, 8 numeric up/down. Any other code returns Nothing. Callers
    ''' that pass 0 as the tag get the string "0". For combos created with code 1, the tag carries
    ''' the SQL that later reloads them.
    ''' </summary>
    Private Function nuevo_objeto(id_cuadro_herramienta As Integer, nombre As String, texto As String, Optional tag As String = "")
        If id_cuadro_herramienta = 1 Then 'Creamos un combobox
            Dim cb As New ComboBox
            cb.Name = nombre
            cb.Dock = DockStyle.Fill
            cb.Margin = New Padding(1)
            cb.DropDownStyle = ComboBoxStyle.DropDown
            cb.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb.AutoCompleteSource = AutoCompleteSource.ListItems
            cb.SelectedText = 0
            cb.Tag = tag
            Return cb
        ElseIf id_cuadro_herramienta = 2 Then 'Creamos un textbox
            Dim tb As New TextBox
            tb.Name = nombre
            tb.Text = texto
            tb.TextAlign = HorizontalAlignment.Center
            tb.Dock = DockStyle.Fill
            tb.Margin = New Padding(1)
            tb.Multiline = False
            tb.Tag = tag
            Return tb
        ElseIf id_cuadro_herramienta = 3 Then 'Creamos un DateTimePicker
            Dim dtp As New DateTimePicker
            dtp.Name = nombre
            dtp.Format = DateTimePickerFormat.Short
            dtp.Dock = DockStyle.Fill
            dtp.Tag = tag
            Return dtp
        ElseIf id_cuadro_herramienta = 4 Then 'Creamos un label
            Dim lb As New Label
            lb.Name = nombre
            lb.Text = texto
            lb.Dock = DockStyle.Fill
            lb.Margin = New Padding(1)
            lb.TextAlign = ContentAlignment.MiddleCenter
            lb.Tag = tag
            Return lb
        ElseIf id_cuadro_herramienta = 5 Then 'Creamos un boton
            Dim bt As New Button
            bt.Name = nombre
            bt.Text = texto
            bt.Tag = tag
            bt.Dock = DockStyle.Fill
            bt.Margin = New Padding(1)
            bt.FlatStyle = FlatStyle.Flat
            bt.FlatAppearance.MouseOverBackColor = Color.PaleGreen
            bt.FlatAppearance.BorderSize = 1
            bt.FlatAppearance.BorderColor = Color.DarkGray
            bt.BackColor = Color.Transparent
            bt.TextAlign = ContentAlignment.MiddleCenter
            Return bt
        ElseIf id_cuadro_herramienta = 6 Then 'Creamos un checkbox
            Dim cb As New CheckBox
            cb.Name = nombre
            cb.Text = texto
            cb.Dock = DockStyle.Fill
            cb.Margin = New Padding(1)
            cb.TextAlign = ContentAlignment.MiddleCenter
            cb.Tag = tag
            cb.Checked = False
            Return cb
        ElseIf id_cuadro_herramienta = 7 Then 'Creamos un toolstrip
            Dim ts As New ToolStrip
            ts.Name = nombre
            ts.Dock = DockStyle.Fill
            ts.Margin = New Padding(1)
            ts.Tag = tag
            Return ts
        ElseIf id_cuadro_herramienta = 8 Then 'Creamos un numericUpDown
            Dim nud As New NumericUpDown
            nud.Name = nombre
            nud.Dock = DockStyle.Fill
            nud.Margin = New Padding(1)
            nud.Tag = tag
            Return nud
        End If
    End Function
    ''' <summary>
    ''' Binds an already loaded table with explicit member names. Unlike the query overload, it does
    ''' not force SelectedIndex to -1.
    ''' </summary>
    Public Function cargar_combobox(ByVal cb As ComboBox, dt As DataTable, nombre As String, codigo As String)
        cb.DataSource = dt
        cb.DisplayMember = nombre
        cb.ValueMember = codigo
        cb.ResetText()
    End Function
    ''' <summary>
    ''' Runs the query and binds it with the fixed members nombre and codigo, so every query passed
    ''' in must use those aliases. After loading no item is selected and Text is empty, which
    ''' generar_excel treats as "missing".
    ''' </summary>
    Public Function cargar_combobox(ByVal cb As ComboBox, consulta As String)
        Dim dt As New DataTable
        dt = consulta_datatable(consulta)
        cb.DataSource = dt
        cb.DisplayMember = "nombre"
        cb.ValueMember = "codigo"
        cb.ResetText()
        cb.SelectedIndex = -1 'Mono deja elegido el primero tras ResetText
    End Function
    ''' <summary>
    ''' Each call opens its own Conexion. Finally closes it even when Fill throws; the exception
    ''' then reaches the caller.
    ''' </summary>
    Public Function consulta_datatable(sql As String) As DataTable
        Dim dt As New DataTable
        Dim conn As New Conexion
        If conn.isOpen = False Then
            conn.abrirConexion()
        End If
        Dim da As New MySqlDataAdapter(sql, conn.conexion)
        dt.Clear() 'borramos lo que existiera antes, si existiera
        Try
            da.Fill(dt)
        Finally
            conn.cerrarConexion()
        End Try
        Return dt
    End Function
    ''' <summary>
    ''' Recursive depth-first search. Each control is listed before its descendants, in Controls
    ''' order. For tlp_excel this yields cb_asunto, then cb_mando, which the handlers rely on.
    ''' </summary>
    Public Function ObtenerControles(Of T As Control)(ByVal contenedor As Control) As List(Of T)
        Dim listado As New List(Of T)

        For Each control As Control In contenedor.Controls
            If TypeOf control Is T Then
                listado.Add(control)
            End If

            listado.AddRange(ObtenerControles(Of T)(control))
        Next

        Return listado
    End Function
    ''' <summary>
    ''' On a left click, marks the clicked button among every button under the same parent. The
    ''' match is by Name, so a BackColor of PaleGreen and Tag 1 go to every button with that name;
    ''' the rest get the system colour and Tag 0.
    ''' </summary>
    Private Sub seleccionar_boton(sender As Button, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            For Each C As Control In Me.ObtenerControles(Of Button)(sender.Parent)
                Dim btn As Button = C
                If sender.Name = btn.Name Then
                    btn.BackColor = Color.PaleGreen
                    btn.Tag = 1
                Else
                    btn.BackColor = SystemColors.Control
                    btn.Tag = 0
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Reads every row and keeps the value from the last row where campo is not Null. Returns ""
    ''' when there are no rows or every value is Null.
    ''' </summary>
    Public Function consulta_string(sql As String, campo As String) As String 'hace una consulta a la bbdd y devuelve el valor del campo pedido
        Dim res As String = "" 'String donde guardamos el resultado
        Dim conn As New Conexion
        If conn.isOpen = False Then
            conn.abrirConexion()
        End If
        Dim consulta As MySqlDataReader
        Dim da As New MySqlDataAdapter(sql, conn.conexion)
        consulta = conn.consulta(sql)
        If Not consulta.HasRows Then
            consulta.Close()
        Else
            While consulta.Read()
                If Not IsDBNull(consulta(campo)) Then
                    res = consulta(campo)
                End If
            End While
            consulta.Close()
        End If
        conn.cerrarConexion()
        Return res
    End Function
    ''' <summary>
    ''' Parameterised variant of consulta_string that binds one named parameter. The Using blocks
    ''' close the reader and command before the connection is closed. The last non-Null value wins
    ''' and comes back as text, or "" when there is none.
    ''' </summary>
    Private Function consulta_string_parametro(sql As String, campo As String, nombre_parametro As String, valor As Object) As String
        Dim res As String = ""
        Dim conn As New Conexion
        If conn.isOpen = False Then
            conn.abrirConexion()
        End If
        Using cmd As New MySqlCommand(sql, conn.conexion)
            cmd.Parameters.AddWithValue(nombre_parametro, valor)
            Using lector As MySqlDataReader = cmd.ExecuteReader()
                While lector.Read()
                    If Not IsDBNull(lector(campo)) Then
                        res = lector(campo).ToString
                    End If
                End While
            End Using
        End Using
        conn.cerrarConexion()
        Return res
    End Function
    ''' <summary>
    ''' Builds an AND of LIKE conditions, one per space-separated word, each escaped with
    ''' MySqlHelper. Example: tb "ana gil" with campo "e.nombre" gives "(e.nombre like '%ana%')and
    ''' (e.nombre like '%gil%')". A double space produces an empty word, and its '%%' matches any
    ''' non-Null value.
    ''' </summary>
    Public Function Get_Filtro_consulta(ByVal tb As String, ByVal campo As String) As String
        Dim filtro As String = ""
        Dim condicion As String = ""
        Dim diff_names As Integer = tb.Split(" ").Count()
        For index_ As Integer = 0 To diff_names - 1
            Dim nombre = MySqlHelper.EscapeString(tb.Split(" ")(index_).Trim())
            If index_ = 0 Then
                Dim num_condicion = 0
                If num_condicion = 0 Then
                    condicion = campo & " like '%" & nombre & "%'"
                Else
                    condicion = condicion & " or " & campo & " like '%" & nombre & "%'"
                End If
                num_condicion = num_condicion + 1
                filtro = "(" & condicion & ")"
            Else
                Dim num_condicion = 0
                If num_condicion = 0 Then
                    condicion = campo & " like '%" & nombre & "%'"
                Else
                    condicion = condicion & " or " & campo & " like '%" & nombre & "%'"
                End If
                num_condicion = num_condicion + 1
                filtro = filtro & "and (" & condicion & ")"
            End If
        Next
        Return filtro
    End Function
    ''' <summary>
    ''' Exports the scoring sheet for the chosen asunto and mando. sender.Parent is tlp_excel. Every
    ''' control there except the combos carries fixed text, so the empty-text check stops the export
    ''' only when a combo has no selection.
    ''' </summary>
    Private Sub generar_excel(sender As Button, e As EventArgs)
        'Buscar los permisos de esta pantalla en la base de datos segun el codigo de empleado:
        Dim para_ver As String = "Generar Excel Punt" 'Cambiar por el permiso que queremos usar
        Dim n_ As New Panel_Inicio
        _permisos_cptcn = n_.recuperar_permisos_cptcn(Me._auth_id)
        If _permisos_cptcn.Contains(para_ver) = False Then
            MsgBox("No tiene acceso a " + para_ver)
            Exit Sub
        End If
        Dim dt As New DataTable
        Dim id_asunto, id_mando As Integer
        Dim nombre_asunto, nombre_mando As String
        nombre_asunto = ""
        nombre_mando = ""
        For Each control As Control In sender.Parent.Controls
            If control.Text.Length = 0 Then
                MsgBox("Falta asunto o mando. Proceso cancelado")
                Exit Sub
            Else
                If control.Name = "cb_mando" And control.Text.Length > 0 Then
                    Dim cb_mando As ComboBox
                    cb_mando = control
                    id_mando = cb_mando.SelectedValue
                    nombre_mando = cb_mando.Text
                ElseIf control.Name = "cb_asunto" And control.Text.Length > 0 Then
                    Dim cb_asunto As ComboBox
                    cb_asunto = control
                    id_asunto = cb_asunto.SelectedValue
                    ' "/" is replaced with "-" because the asunto name becomes part of the file
                    ' name.
                    nombre_asunto = cb_asunto.Text.Replace("/", "-")
                End If
            End If

        Next
        ' Same data as the scoring grid, plus the asunto name taken from the listing. The INNER
        ' JOIN keeps only employees listed in the asunto's selection processes, and unscored ones
        ' get a Null valor.
        dt = consulta_datatable("WITH 
l as (SELECT l.cod_empleado, c.descripcion, l.id_proceso_seleccion, s.asunto FROM cptcn_listados as l LEFT JOIN cptcn_proceso_seleccion AS p ON p.id_proceso_seleccion = l.id_proceso_seleccion And p.f_eliminar Is NULL 
LEFT JOIN asuntos AS s ON s.id_asunto = p.id_asunto LEFT JOIN cptcn_categorias AS c ON c.id_categoria = l.id_categoria WHERE l.f_eliminar Is NULL And p.id_asunto = " & id_asunto & " And l.cod_empleado), 
p as (SELECT p.id_puntuacion, p.cod_empleado, pm.mando, p.valor FROM cptcn_puntuaciones as p LEFT JOIN cptcn_puntuaciones_mandos AS pm ON pm.id_puntuacion_mando = p.id_puntuacion_mando And pm.f_eliminar Is NULL 
LEFT JOIN empleados AS e ON e.cod_empleado = p.cod_empleado LEFT JOIN empleados AS m ON m.cod_empleado = pm.mando WHERE p.f_eliminar Is NULL And pm.id_asunto = " & id_asunto & " And pm.mando = " & id_mando & ") 
SELECT
    p.id_puntuacion,
    e.cod_empleado,
    e.nombre_completo,
    l.id_proceso_seleccion, 
    l.asunto, 
    l.descripcion as categoria,
    p.valor
FROM
    empleados As e
INNER Join l ON l.cod_empleado = e.cod_empleado
Left Join p ON p.cod_empleado = e.cod_empleado	
ORDER BY nombre")

        Dim array_puntuaciones As New ArrayList
        ' Each row becomes a Hashtable under the keys passed to
        ' ArchivosExcel.crear_excel_puntuaciones. The decimal point in valor becomes a comma, so
        ' 3.5 is written as "3,5", and a Null valor becomes an empty string.
        For Each row In dt.Rows
            Dim tabla_seguimiento_puntuaciones As New Hashtable
            tabla_seguimiento_puntuaciones.Add("cod_empleado", row("cod_empleado"))
            tabla_seguimiento_puntuaciones.Add("nombre_completo", row("nombre_completo"))
            tabla_seguimiento_puntuaciones.Add("cod_subcapitulo", row("asunto"))
            tabla_seguimiento_puntuaciones.Add("id_subcapitulo", row("id_proceso_seleccion"))
            tabla_seguimiento_puntuaciones.Add("categoria", row("categoria"))
            tabla_seguimiento_puntuaciones.Add("valor", row("valor").ToString.Replace(".", ","))
            array_puntuaciones.Add(tabla_seguimiento_puntuaciones)
        Next
        Dim archivos As New ArchivosExcel(id_asunto, _auth_id, id_cliente_)
        ' File name pattern: puntuacion_<mando>_<asunto>. For example, mando "Ana" and asunto
        ' "Obra 1/2" give puntuacion_Ana_Obra 1-2.
        archivos.crear_excel_puntuaciones(_ruta_puntuaciones, "puntuacion_" & nombre_mando & "_" & nombre_asunto, array_puntuaciones, nombre_asunto, nombre_mando, id_asunto, id_mando)
    End Sub
    ''' <summary>
    ''' Imports a scored sheet and then points the Excel panel at its asunto and mando. Only the
    ''' id_asunto and id_mando entries of the returned Hashtable are used here.
    ''' </summary>
    Private Sub importar_excel(sender As Button, e As EventArgs)
        'Buscar los permisos de esta pantalla en la base de datos segun el codigo de empleado:
        Dim para_ver As String = "Importar Excel Punt"
        Dim n_ As New Panel_Inicio
        _permisos_cptcn = n_.recuperar_permisos_cptcn(Me._auth_id)
        If _permisos_cptcn.Contains(para_ver) = False Then
            MsgBox("No tiene acceso a " + para_ver)
            Exit Sub
        End If
        'hashtable de valores a cargar
        Dim carga_datos As New Hashtable
        Dim id_asunto, id_mando As Integer
        id_asunto = -1
        id_mando = -1
        'Importar puntuaciones y asignar valores de asunto y mando.
        Dim archivos_excel As New ArchivosExcel(Me.id_asunto_, _auth_id, id_cliente_)
        'recoger los valores de asunto y mando que hay en el documento
        carga_datos = archivos_excel.leer_excel_puntuaciones(_ruta_puntuaciones)
        'con el diálogo cancelado (o un libro que no se puede leer) no llega nada y la pantalla se queda como estaba
        If carga_datos Is Nothing Then Exit Sub
        'seleccionar asunto y mando a partir de los recibidos del excel
        For Each habt As DictionaryEntry In carga_datos
            ' Keys and values come back as Object and are compared and converted through late
            ' binding.
            If habt.Key = "id_asunto" Then
                id_asunto = habt.Value
            ElseIf habt.Key = "id_mando" Then
                id_mando = habt.Value
            End If
        Next
        ' The combos are set only when the sheet yields both ids. cb_asunto is set first, so
        ' asunto_puntuar can reload the mando list before cb_mando is assigned. The resulting
        ' SelectedIndexChanged on cb_mando runs mando_puntuar, which shows the grid.
        If Not id_asunto = -1 And Not id_mando = -1 Then
            For Each child In Me.ObtenerControles(Of ComboBox)(tlp_excel)
                Dim child_cb As ComboBox
                child_cb = child
                If child_cb.Name = "cb_asunto" Then
                    child_cb.SelectedValue = id_asunto
                ElseIf child_cb.Name = "cb_mando" Then
                    child_cb.SelectedValue = id_mando
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns the codes of definitive leavers as a comma-separated list, or Nothing when there are
    ''' none. Each code is prepended: rows 5 and 9 give "5, ", then "9, 5, ", and the trailing ", "
    ''' is trimmed to leave "9, 5".
    ''' </summary>
    Public Function bajas_definitivas() As String
        Dim condicion As String = Nothing
        Dim dt As New DataTable
        Dim conexion As New Conexion
        If conexion.isOpen = False Then
            conexion.abrirConexion()
        End If
        Dim da As New MySqlDataAdapter("SELECT cod_empleado FROM cptcn_bajasdefinitivas WHERE f_eliminar IS NULL", conexion.conexion)
        dt.Clear() 'borramos lo que existiera antes, si existiera
        Try
            da.Fill(dt)
        Finally
            conexion.cerrarConexion()
        End Try
        If dt.Rows.Count <> 0 Then
            For Each row In dt.Rows
                condicion = row("cod_empleado") & ", " & condicion
            Next
            condicion = condicion.Substring(0, condicion.Length - 2)
        End If
        Return condicion
    End Function
    ''' <summary>
    ''' Opens the form for creating an asunto–mando assignment in slot (1,2). Every control in
    ''' tlp_excel stays disabled until bt_cerrar_puntuacion re-enables them. The form's own combos
    ''' are named cb_asunto and cb_mando, but the tlp_excel lookups never reach them because they
    ''' live in another panel.
    ''' </summary>
    Public Sub form_nueva_puntuacion(sender As Button, e As EventArgs)
        'Buscar los permisos de esta pantalla en la base de datos segun el codigo de empleado:
        Dim para_ver As String = "Generar Asunto y mando" 'Cambiar por el permiso que queremos usar
        Dim n_ As New Panel_Inicio
        _permisos_cptcn = n_.recuperar_permisos_cptcn(Me._auth_id)
        If _permisos_cptcn.Contains(para_ver) = False Then
            MsgBox("No tiene acceso a " + para_ver)
            Exit Sub
        End If

        'deshabilitar todos los controles del tlp_excel
        For Each child As Control In sender.Parent.Controls
            child.Enabled = False
        Next
        'crear tlp_crear_valoracion
        Dim tlp_crear_valoracion As New TableLayoutPanel
        'Propiedades de formulario
        tlp_crear_valoracion.Location = New System.Drawing.Point(1, 1)
        tlp_crear_valoracion.Name = "tlp_crear_valoracion"
        tlp_crear_valoracion.ColumnCount = 6
        tlp_crear_valoracion.RowCount = 20
        tlp_crear_valoracion.AutoSize = True
        tlp_crear_valoracion.AutoSizeMode = AutoSizeMode.GrowAndShrink
        'añadir columnas y filas
        For index = 0 To tlp_crear_valoracion.ColumnCount - 1
            tlp_crear_valoracion.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp_crear_valoracion.ColumnCount))
        Next
        For index = 0 To tlp_crear_valoracion.RowCount - 1
            tlp_crear_valoracion.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp_crear_valoracion.RowCount))
        Next
        tlp_crear_valoracion.Dock = DockStyle.Fill
        'borrar tlp_crear_valoracion si existe
        For Each control As Control In Me.tlp_puntuaciones.Controls
            ' Clears whatever currently occupies the slot — the scoring grid or another form —
            ' before this one is added.
            Dim Ubicacion_del_control As TableLayoutPanelCellPosition = Me.tlp_puntuaciones.GetPositionFromControl(control)
            If Ubicacion_del_control.Column = 1 And Ubicacion_del_control.Row = 2 Then
                Me.tlp_puntuaciones.Controls.Remove(control) 'borrará el control
                Exit For
            End If
        Next
        tlp_puntuaciones.Controls.Add(tlp_crear_valoracion, 1, 2)

        Dim bt_crear As New Button
        bt_crear = nuevo_objeto(5, "bt_añadir", "Añadir", 0)
        AddHandler bt_crear.Click, AddressOf bt_crear_puntuacion
        Dim bt_cerrar As New Button
        bt_cerrar = nuevo_objeto(5, "bt_cerrar", "Cerrar", 0)
        AddHandler bt_cerrar.Click, AddressOf bt_cerrar_puntuacion
        Dim lb_asunto, lb_mando As New Label
        lb_asunto = nuevo_objeto(4, "lb_asunto", "Asunto")
        lb_mando = nuevo_objeto(4, "lb_mando", "Mando")
        Dim lb_presentacion As New Label
        lb_presentacion = nuevo_objeto(4, "lb_mando", "Introduzca el mando y el asunto que van a valorar")
        Dim cb_asunto, cb_mando As New ComboBox
        cb_asunto = nuevo_objeto(1, "cb_asunto", "", 0)
        cb_mando = nuevo_objeto(1, "cb_mando", "", 0)
        ' Leaving the asunto combo lists that asunto's existing assignments inside this form.
        AddHandler cb_asunto.LostFocus, AddressOf bt_crear_dtg_mandos_puntuacion

        ' When leavers exist, the HAVING clause removes their codes from the union below. For
        ' example, "9, 5" becomes "HAVING a.codigo NOT IN (9, 5)".
        Dim condicion As String = bajas_definitivas()
        If Not condicion = Nothing Then
            condicion = "HAVING a.codigo NOT IN (" + condicion + ")"
        End If
        cargar_combobox(cb_asunto, "SELECT asunto AS nombre, id_asunto AS codigo FROM asuntos WHERE estado_asunto_libro ='Abierto' or estado_asunto_libro ='Gastos Delegación' or estado_asunto_libro='Gastos Generales'")
        ' Candidates are employees whose latest contract has no end date or ended in the last 30
        ' days, plus anyone who already has a score. Leavers are then filtered out.
        cargar_combobox(cb_mando, "SELECT DISTINCT a.nombre, a.codigo FROM (SELECT e.nombre_completo AS nombre, e.cod_empleado as codigo FROM empleados as e
INNER JOIN historico_contratos as hc on hc.cod_empleado=e.cod_empleado and hc.f_alta = (SELECT max(x.f_alta) FROM historico_contratos as x WHERE x.cod_empleado= e.cod_empleado) 
And (hc.f_baja IS NULL or hc.f_baja > DATE_SUB(now(),INTERVAL 30 DAY)) UNION SELECT e.nombre_completo as nombre, c.cod_empleado as codigo FROM cptcn_puntuaciones AS c LEFT JOIN empleados AS e ON e.cod_empleado = c.cod_empleado 
WHERE c.f_eliminar IS NULL GROUP BY c.cod_empleado) as a " & condicion & " ORDER BY a.nombre")

        tlp_crear_valoracion.Controls.Add(lb_presentacion, 0, 0)
        tlp_crear_valoracion.SetColumnSpan(lb_presentacion, 2)
        tlp_crear_valoracion.Controls.Add(lb_mando, 0, 3)
        tlp_crear_valoracion.Controls.Add(lb_asunto, 0, 2)
        tlp_crear_valoracion.Controls.Add(cb_mando, 1, 3)
        tlp_crear_valoracion.SetColumnSpan(cb_mando, 2)
        tlp_crear_valoracion.Controls.Add(cb_asunto, 1, 2)
        tlp_crear_valoracion.Controls.Add(bt_crear, 3, 2)
        tlp_crear_valoracion.Controls.Add(bt_cerrar, 3, 3)
    End Sub
    ''' <summary>
    ''' Opens the form for scoring a single employee directly, in slot (1,2), with tlp_excel
    ''' disabled as in form_nueva_puntuacion. The score goes to the given asunto–mando pair, and the
    ''' pair is created if it does not exist yet.
    ''' </summary>
    Public Sub form_puntuacion_manual(sender As Button, e As EventArgs)
        'Buscar los permisos de esta pantalla en la base de datos segun el codigo de empleado:
        Dim para_ver As String = "Añadir Empleado Manualmente" 'Cambiar por el permiso que queremos usar
        Dim n_ As New Panel_Inicio
        _permisos_cptcn = n_.recuperar_permisos_cptcn(Me._auth_id)
        If _permisos_cptcn.Contains(para_ver) = False Then
            MsgBox("No tiene acceso a " + para_ver)
            Exit Sub
        End If
        'deshabilitar todos los controles del tlp_excel
        For Each child As Control In sender.Parent.Controls
            child.Enabled = False
        Next
        'crear tlp_puntuacion_manual
        Dim tlp_puntuacion_manual As New TableLayoutPanel
        'Propiedades de formulario
        tlp_puntuacion_manual.Location = New System.Drawing.Point(1, 1)
        tlp_puntuacion_manual.Name = "tlp_puntuacion_manual"
        tlp_puntuacion_manual.ColumnCount = 6
        tlp_puntuacion_manual.RowCount = 20
        tlp_puntuacion_manual.AutoSize = True
        tlp_puntuacion_manual.AutoSizeMode = AutoSizeMode.GrowAndShrink
        'añadir columnas y filas
        For index = 0 To tlp_puntuacion_manual.ColumnCount - 1
            tlp_puntuacion_manual.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp_puntuacion_manual.ColumnCount))
        Next
        For index = 0 To tlp_puntuacion_manual.RowCount - 1
            tlp_puntuacion_manual.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp_puntuacion_manual.RowCount))
        Next
        tlp_puntuacion_manual.Dock = DockStyle.Fill
        'borrar tlp_puntuacion_manual si existe
        For Each control As Control In Me.tlp_puntuaciones.Controls
            Dim Ubicacion_del_control As TableLayoutPanelCellPosition = Me.tlp_puntuaciones.GetPositionFromControl(control)
            If Ubicacion_del_control.Column = 1 And Ubicacion_del_control.Row = 2 Then
                Me.tlp_puntuaciones.Controls.Remove(control) 'borrará el control
                Exit For
            End If
        Next
        tlp_puntuaciones.Controls.Add(tlp_puntuacion_manual, 1, 2)
        Dim bt_crear As New Button
        bt_crear = nuevo_objeto(5, "bt_añadir", "Añadir", 0)
        AddHandler bt_crear.Click, AddressOf guardar_puntuacion_empleado_manual
        Dim bt_cerrar As New Button
        bt_cerrar = nuevo_objeto(5, "bt_cerrar", "Cerrar", 0)
        AddHandler bt_cerrar.Click, AddressOf bt_cerrar_puntuacion
        Dim lb_asunto, lb_mando, lb_empleado, lb_valor As New Label
        lb_asunto = nuevo_objeto(4, "lb_asunto", "Asunto")
        lb_mando = nuevo_objeto(4, "lb_mando", "Mando")
        lb_empleado = nuevo_objeto(4, "lb_empleado", "Empleado")
        lb_valor = nuevo_objeto(4, "lb_valor", "Puntuación")

        Dim lb_presentacion As New Label
        lb_presentacion = nuevo_objeto(4, "lb_mando", "Introduzca el mando que valora, asunto, empleado a valorar y puntuación.")
        Dim cb_asunto, cb_mando, cb_empleado As New ComboBox
        cb_asunto = nuevo_objeto(1, "cb_asunto", "", 0)
        cb_mando = nuevo_objeto(1, "cb_mando", "", 0)
        cb_empleado = nuevo_objeto(1, "cb_empleado", "", 0)
        Dim nud_valor As New NumericUpDown
        ' The score range is 0 to 5 with one decimal, and the arrows step by 0.2. Typed values are
        ' kept within these limits by NumericUpDown.
        nud_valor = nuevo_objeto(8, "nud_valor", "", 0)
        nud_valor.Maximum = 5
        nud_valor.Minimum = 0
        nud_valor.DecimalPlaces = 1
        nud_valor.Increment = 0.2
        Dim condicion As String = bajas_definitivas()
        If Not condicion = Nothing Then
            condicion = "HAVING a.codigo NOT IN (" + condicion + ")"
        End If
        cargar_combobox(cb_asunto, "SELECT asunto AS nombre, id_asunto AS codigo FROM asuntos WHERE estado_asunto_libro ='Abierto' or estado_asunto_libro ='Gastos Delegación' or estado_asunto_libro='Gastos Generales'")
        cargar_combobox(cb_mando, "SELECT DISTINCT a.nombre, a.codigo FROM (SELECT e.nombre_completo AS nombre, e.cod_empleado as codigo FROM empleados as e
INNER JOIN historico_contratos as hc on hc.cod_empleado=e.cod_empleado and hc.f_alta = (SELECT max(x.f_alta) FROM historico_contratos as x WHERE x.cod_empleado= e.cod_empleado) 
And (hc.f_baja IS NULL or hc.f_baja > DATE_SUB(now(),INTERVAL 30 DAY)) UNION SELECT e.nombre_completo as nombre, c.cod_empleado as codigo FROM cptcn_puntuaciones AS c LEFT JOIN empleados AS e ON e.cod_empleado = c.cod_empleado 
WHERE c.f_eliminar IS NULL GROUP BY c.cod_empleado) as a " & condicion & " ORDER BY a.nombre")
        ' Same as the mando list but with a 360-day window on the contract end, so recently
        ' departed employees can still be scored.
        cargar_combobox(cb_empleado, "SELECT DISTINCT a.nombre, a.codigo FROM (SELECT e.nombre_completo AS nombre, e.cod_empleado as codigo FROM empleados as e
INNER JOIN historico_contratos as hc on hc.cod_empleado=e.cod_empleado and hc.f_alta = (SELECT max(x.f_alta) FROM historico_contratos as x WHERE x.cod_empleado= e.cod_empleado) 
And (hc.f_baja IS NULL or hc.f_baja > DATE_SUB(now(),INTERVAL 360 DAY)) UNION SELECT e.nombre_completo as nombre, c.cod_empleado as codigo FROM cptcn_puntuaciones AS c LEFT JOIN empleados AS e ON e.cod_empleado = c.cod_empleado 
WHERE c.f_eliminar IS NULL GROUP BY c.cod_empleado) as a " & condicion & " ORDER BY a.nombre")

        tlp_puntuacion_manual.Controls.Add(lb_presentacion, 0, 0)
        tlp_puntuacion_manual.SetColumnSpan(lb_presentacion, 3)
        tlp_puntuacion_manual.Controls.Add(lb_mando, 0, 3)
        tlp_puntuacion_manual.Controls.Add(lb_asunto, 0, 2)
        tlp_puntuacion_manual.Controls.Add(lb_empleado, 0, 4)
        tlp_puntuacion_manual.Controls.Add(lb_valor, 0, 5)

        tlp_puntuacion_manual.Controls.Add(cb_mando, 1, 3)
        tlp_puntuacion_manual.SetColumnSpan(cb_mando, 2)
        tlp_puntuacion_manual.Controls.Add(cb_empleado, 1, 4)
        tlp_puntuacion_manual.SetColumnSpan(cb_empleado, 2)
        tlp_puntuacion_manual.Controls.Add(nud_valor, 1, 5)
        tlp_puntuacion_manual.Controls.Add(cb_asunto, 1, 2)
        tlp_puntuacion_manual.Controls.Add(bt_crear, 3, 4)
        tlp_puntuacion_manual.Controls.Add(bt_cerrar, 3, 5)
    End Sub
    ''' <summary>
    ''' Inserts the assignment using the ids from the combos of its own form; creation time and user
    ''' come from Now() and _auth_id. The tlp_excel combos are not reloaded here;
    ''' bt_cerrar_puntuacion reloads them when the form closes.
    ''' </summary>
    Private Sub bt_crear_puntuacion(sender As Button, e As EventArgs)
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim id_asunto, id_mando As Integer
        For Each child As Control In sender.Parent.Controls
            If child.Name = "cb_mando" Then
                Dim cb_mando As ComboBox
                cb_mando = child
                id_mando = cb_mando.SelectedValue
            ElseIf child.Name = "cb_asunto" Then
                Dim cb_asunto As ComboBox
                cb_asunto = child
                id_asunto = cb_asunto.SelectedValue
            End If
        Next
        Try
            consultas.ejecutar_insert("INSERT INTO cptcn_puntuaciones_mandos (id_asunto, mando, id_tipo_obra, f_crear, e_crear) VALUES 
(" & id_asunto & ", " & id_mando & ", 2, Now(), " & _auth_id & ")")
        Catch ex As Exception
            MsgBox("Error numero: " & Err.Number & " " & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces any grid in the form with the assignments of the asunto just chosen. formato_dtg
    ''' mode 1 adds double-click navigation. Here "codigo" holds the mando's code, so a double-click
    ''' outside the asunto column filters the main grid by that code.
    ''' </summary>
    Private Sub bt_crear_dtg_mandos_puntuacion(sender As ComboBox, e As EventArgs)
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Try
            Dim cb As New ComboBox
            cb = sender
            Dim tlp As New TableLayoutPanel
            tlp = cb.Parent
            For Each control_interno As Control In tlp.Controls
                If TypeOf control_interno Is DataGridView Then
                    tlp.Controls.Remove(control_interno)
                End If
            Next
            Dim dgv As New DataGridView
            Dim bs As New BindingSource
            dgv.Name = "dtg_mandos_asuntos"
            formato_dtg(1, dgv)
            Dim dt As New DataTable
            dt = consulta_datatable("SELECT a.asunto, p.mando AS codigo, e.nombre_completo FROM cptcn_puntuaciones_mandos as p LEFT JOIN empleados as e on e.cod_empleado=p.mando LEFT JOIN asuntos as a 
ON a.id_asunto=p.id_asunto WHERE p.id_asunto =" & cb.SelectedValue)
            bs.DataSource = dt
            dgv.DataSource = bs
            dgv.Dock = DockStyle.Fill
            dgv.BorderStyle = BorderStyle.Fixed3D
            dgv.AllowUserToResizeColumns = True
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            dgv.AllowUserToAddRows = False
            ' Placed at column 1, row 4, spanning 3 columns and 6 rows, below the combo and button
            ' rows.
            tlp.Controls.Add(dgv, 1, 4)
            tlp.SetColumnSpan(dgv, 3)
            tlp.SetRowSpan(dgv, 6)
        Catch ex As Exception
            MsgBox("Error numero: " & Err.Number & " " & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Closes whichever form occupies the slot, re-enables tlp_excel and reloads its combos from
    ''' their Tag queries, so assignments just created appear. tlp_excel.Controls lists cb_asunto
    ''' before cb_mando, so id_as is read before the mando template is filled.
    ''' </summary>
    Private Sub bt_cerrar_puntuacion(sender As Button, e As EventArgs)
        For Each control As Control In Me.tlp_puntuaciones.Controls
            Dim Ubicacion_del_control As TableLayoutPanelCellPosition = Me.tlp_puntuaciones.GetPositionFromControl(control)
            If Ubicacion_del_control.Column = 1 And Ubicacion_del_control.Row = 2 Then
                Me.tlp_puntuaciones.Controls.Remove(control) 'borrará el control
                Exit For
            End If
        Next
        Dim id_as As Integer
        For Each control As Control In tlp_excel.Controls
            control.Enabled = True
            If TypeOf control Is ComboBox Then
                Dim cb As ComboBox = CType(control, ComboBox)
                cargar_combobox(cb, cb.Tag.ToString.Replace("@asunto", id_as))
                If cb.Name.Contains("asunto") Then
                    id_as = cb.SelectedValue
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Keeps only digits, comma and Enter; other keys are marked handled, including ".". A "."
    ''' converts the text edited so far: typing "3" then "." stores 3 in the cell. CDec follows the
    ''' current culture, so "," is the decimal separator it expects.
    ''' </summary>
    Private Sub dtg_KeyPress(sender As DataGridView, e As KeyPressEventArgs)
        Dim dgv As New DataGridView
        dgv = sender
        Dim chars As String = "1234567890," & Convert.ToChar(13)
        Dim tecla As Char = e.KeyChar
        If Not chars.Contains(tecla) Then
            e.Handled = True
        End If
        If tecla = "." Then
            Dim val = dgv.CurrentCell.EditedFormattedValue.ToString()
            val = val.Replace(".", ",")
            Dim dec As Decimal = CDec(val)
            dgv.CurrentCell.Value = dec
        End If

    End Sub
    ''' <summary>
    ''' Saves a score when an edit ends in column 5, the valor column of the scoring grid. Asunto
    ''' and mando come from the tlp_excel combos. The pair's assignment is looked up, then the
    ''' employee's existing score under it.
    ''' </summary>
    Public Sub guardar_puntuacion_manual_CellValueChanged(sender As DataGridView, e As DataGridViewCellEventArgs)
        'Buscar los permisos de esta pantalla en la base de datos segun el codigo de empleado:
        Dim para_ver As String = "Modificar Puntuaciones" 'Cambiar por el permiso que queremos usar
        Dim n_ As New Panel_Inicio
        _permisos_cptcn = n_.recuperar_permisos_cptcn(Me._auth_id)
        If _permisos_cptcn.Contains(para_ver) = False Then
            MsgBox("No tiene acceso a " + para_ver)
            Exit Sub
        End If

        If e.ColumnIndex = 5 Then
            Dim dgv As New DataGridView
            dgv = sender
            Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
            Dim id_asunto, id_mando As Integer
            For Each child In Me.ObtenerControles(Of ComboBox)(tlp_excel)
                Dim child_cb As ComboBox
                child_cb = child
                If child_cb.Name.Contains("mando") And child_cb.Text.Length > 0 Then
                    id_mando = child_cb.SelectedValue
                End If
                If child_cb.Name.Contains("asunto") And child_cb.Text.Length > 0 Then
                    id_asunto = child_cb.SelectedValue
                End If
            Next
            ' "." is turned into "," before CDec, so under a comma-decimal culture "4.2" becomes
            ' "4,2" and then 4.2. id_puntuacion then holds that score as text.
            Dim val = dgv.CurrentCell.EditedFormattedValue.ToString()
            val = val.Replace(".", ",")
            Dim dec As Decimal = CDec(val)
            Dim id_puntuacion As String = CStr(dec)
            Dim cod_empleado As Integer = dgv.Rows(e.RowIndex).Cells("cod_empleado").Value
            Dim id_puntuacion_mando As Integer = consultas.consulta_string("SELECT id_puntuacion_mando FROM cptcn_puntuaciones_mandos WHERE id_asunto = " & id_asunto & " AND mando = " & id_mando & " AND f_eliminar IS NULL;", "id_puntuacion_mando")
            Dim id_puntuacion_especifica As String = consultas.consulta_string("SELECT id_puntuacion FROM cptcn_puntuaciones WHERE id_puntuacion_mando = " & id_puntuacion_mando & " AND cod_empleado = " & cod_empleado & " AND f_eliminar IS NULL;", "id_puntuacion")
            ' A non-zero score updates the existing row or inserts a new one. A zero score updates
            ' only an existing row; with no row, nothing is written.
            If Not id_puntuacion = 0 Or Not id_puntuacion_especifica = "" Then
                'actualizar o crear según el caso
                If Not id_puntuacion_especifica = "" Then
                    ' The comma goes back to "." for SQL: a score of 4,2 is written as valor =
                    ' 4.2.
                    consultas.ejecutar_update("UPDATE cptcn_puntuaciones SET valor = " & id_puntuacion.ToString.Replace(",", ".") & " WHERE id_puntuacion = " & id_puntuacion_especifica)
                Else
                    consultas.ejecutar_insert("INSERT INTO cptcn_puntuaciones (cod_empleado, id_puntuacion_mando, valor, e_crear, f_crear) VALUES (" & cod_empleado & ", 
    " & id_puntuacion_mando & ", " & id_puntuacion.ToString.Replace(",", ".") & ", " & _auth_id & ", Now())")
                End If
            End If
            ' Writes the parsed decimal back into the cell, so it shows the stored number rather
            ' than the typed text.
            dgv.CurrentCell.Value = dec
        End If
    End Sub
    ''' <summary>
    ''' Saves the manual-entry form. Each value is read from the controls of the same panel by name.
    ''' The assignment is created first when it is missing, and then the score is updated or
    ''' inserted with the same rules as the grid edit.
    ''' </summary>
    Public Sub guardar_puntuacion_empleado_manual(sender As Button, e As EventArgs)
        'Buscar los permisos de esta pantalla en la base de datos segun el codigo de empleado:
        Dim para_ver As String = "Añadir Empleado Manualmente" 'Cambiar por el permiso que queremos usar
        Dim n_ As New Panel_Inicio
        _permisos_cptcn = n_.recuperar_permisos_cptcn(Me._auth_id)
        If _permisos_cptcn.Contains(para_ver) = False Then
            MsgBox("No tiene acceso a " + para_ver)
            Exit Sub
        End If

        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim id_asunto, id_mando, id_empleado As Integer, val As String
        For Each child As Control In sender.Parent.Controls
            If child.Name = "cb_mando" Then
                Dim cb_mando As ComboBox
                cb_mando = child
                id_mando = cb_mando.SelectedValue
            ElseIf child.Name = "cb_asunto" Then
                Dim cb_asunto As ComboBox
                cb_asunto = child
                id_asunto = cb_asunto.SelectedValue
            ElseIf child.Name = "cb_empleado" Then
                Dim cb_empleado As ComboBox
                cb_empleado = child
                id_empleado = cb_empleado.SelectedValue
            ElseIf child.Name = "nud_valor" Then
                Dim nud_valor As NumericUpDown
                nud_valor = child
                ' Decimal.Value is stored as text in the current culture, so it may contain a
                ' comma. Before SQL the comma becomes ".", and 3,4 is written as 3.4.
                val = nud_valor.Value
            End If
        Next
        ' IIf evaluates both arguments, so the lookup query runs twice. An empty result maps to
        ' -1, the sentinel tested next.
        Dim id_puntuacion_mando As Integer = IIf(consultas.consulta_string("SELECT id_puntuacion_mando FROM cptcn_puntuaciones_mandos WHERE id_asunto = " & id_asunto & " AND mando = " & id_mando & " AND f_eliminar IS NULL;", "id_puntuacion_mando") = "", -1, consultas.consulta_string("SELECT id_puntuacion_mando FROM cptcn_puntuaciones_mandos WHERE id_asunto = " & id_asunto & " AND mando = " & id_mando & " AND f_eliminar IS NULL;", "id_puntuacion_mando"))
        ' When no assignment exists, the value returned by ejecutar_insert becomes the assignment
        ' id used for the score below.
        If id_puntuacion_mando = -1 Then
            'crear puntuacion mando marcamos el mando y asunto que van a valorar
            id_puntuacion_mando = consultas.ejecutar_insert("INSERT INTO cptcn_puntuaciones_mandos (id_asunto, mando, id_tipo_obra, f_crear, e_crear) VALUES 
(" & id_asunto & ", " & id_mando & ", 2, Now(), " & _auth_id & ")")
        End If
        'crear puntuacion 
        Dim id_puntuacion_especifica As String = consultas.consulta_string("SELECT id_puntuacion FROM cptcn_puntuaciones WHERE id_puntuacion_mando = " & id_puntuacion_mando & " AND cod_empleado = " & id_empleado & " AND f_eliminar IS NULL;", "id_puntuacion")
        If Not val = 0 Or Not id_puntuacion_especifica = "" Then 'si existe el caso en BBDD y se ha actualizado la puntuacion, actualiza. Si se ha hecho click en valor 0 y no aparece esta en BBDD no hace nada, si no aparecia y se hace click y es diferente a cero crea el caso
            'actualizar o crear según el caso
            If Not id_puntuacion_especifica = "" Then 'si existe caso y se ha cambiado la puntuacion actualizamos el valor
                ' Overwrites the stored value even when it is zero. Inserting a new row, in the
                ' branch below, requires a non-zero value.
                consultas.ejecutar_update("UPDATE cptcn_puntuaciones SET valor = " & val.ToString.Replace(",", ".") & " WHERE id_puntuacion = " & id_puntuacion_especifica)
            Else 'si no existe caso (id_puntuacion_especifica = "") ademas se ha puntuado (val != 0)
                consultas.ejecutar_insert("INSERT INTO cptcn_puntuaciones (cod_empleado, id_puntuacion_mando, valor, e_crear, f_crear) VALUES (" & id_empleado & ", 
    " & id_puntuacion_mando & ", " & val.ToString.Replace(",", ".") & ", " & _auth_id & ", Now())")
            End If
        End If
    End Sub
End Class
