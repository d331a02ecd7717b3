' Builds a call-review window. It first checks that the user's permission list includes this
' window. If so, it lays out a header of toggle buttons, query buttons and database-filled combo
' boxes above a paged grid of phone conversations, and makes sure a local folder exists. The
' grid's SQL comes from string_llamadas, which pivots the characteristic rows of each conversation
' into one row per conversation. consultar_llamadas marks the pressed header button and rebuilds
' the grid, with an optional HAVING filter. The window's own queries go through
' consulta_datatable, grid colouring is attached through formato_dtg, and the two mail buttons
' send a reminder of upcoming calls over the number of days held in their Tag.
Imports DataGridViewAutoFilter
Imports MySqlConnector

Public Class Consultas_llamadas
    ''' <summary>
    ''' Identifies the user: it is used to fetch the permission list on Load and is passed to the
    ''' query and e-mail helpers.
    ''' </summary>
    Public _auth_id As String
    Public _permisos As ArrayList
    ''' <summary>
    ''' Filled on Load; it must contain the exact window title "Consultar Llamadas" or the layout is
    ''' never built. It is also handed to the e-mail helper.
    ''' </summary>
    Public _permisos_cptcn As ArrayList
    ''' <summary>
    ''' id_asunto_ and id_cliente_ are only forwarded into helper constructors; nothing in this
    ''' class assigns them, so they hold whatever was set before Load.
    ''' </summary>
    Public id_asunto_ As Integer
    Public id_cliente_ As Integer
    ''' <summary>
    ''' Set on Load to the folder path with a trailing backslash; it stays empty when access is
    ''' denied.
    ''' </summary>
    Public _ruta_consultas_llamadas As String = ""

    Private Sub Consultas_llamadas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'COMPROBAR ACCESO A LA VENTANA
        Dim vent As String
        vent = "Consultar Llamadas"
        Dim ps As New Panel_Inicio
        _permisos_cptcn = ps.recuperar_permisos_cptcn(_auth_id)

        ' ArrayList.Contains compares strings exactly, including case; on failure only a message
        ' is shown and the form opens with no controls built.
        If Not _permisos_cptcn.Contains(vent) Then
            MsgBox("No tiene acceso a " & vent)
        Else

#Region "Creación del TLP"
            ' The header (10 columns by 3 rows) fills row 0, and the call list goes in row 1,
            ' spanning both outer columns. Both are kept in fields because consultar_llamadas
            ' later walks the header's buttons and refills the list panel.
            tlp_encabezado = añadir_tlp_Consultas_llamadas_barra_encabezado(tlp_consultas_llamadas, 10, 3)
            tlp_llamadas = añadir_tlp_llamadas(tlp_consultas_llamadas, 2, 1)

            tlp_consultas_llamadas.Controls.Add(tlp_encabezado, 0, 0)
            tlp_consultas_llamadas.Controls.Add(tlp_llamadas, 0, 1)
            tlp_consultas_llamadas.SetColumnSpan(tlp_llamadas, 2)

#End Region

#Region "Creación directorio"
            _ruta_consultas_llamadas = crear_directorio()
#End Region

        End If

    End Sub
    Private Function crear_directorio() As String
        'Esta función crea el directorio de consultas de llamadas si no existe
        Dim ruta As String
        ' Fixed absolute path; CreateDirectory also creates any missing parent folders.
        ruta = "C:\Solvirel_SeleccionPersonal\Consultas_llamadas"
        If Not System.IO.Directory.Exists(ruta) Then
            System.IO.Directory.CreateDirectory(ruta)
        End If

        ' The trailing backslash lets callers append a file name directly.
        Return ruta & "\"
    End Function

#Region "TABLAYOUT PANEL"
    ''' <summary>
    ''' Replaced in Load by the panels the builder functions return, so these initial instances are
    ''' never shown.
    ''' </summary>
    Dim tlp_encabezado As New TableLayoutPanel
    Dim tlp_llamadas As New TableLayoutPanel
    ''' <summary>
    ''' Builds the header panel and every control in it; obj only supplies the name prefix. Because
    ''' the three combo boxes are filled here, building the header runs three database queries.
    ''' </summary>
    Public Function añadir_tlp_Consultas_llamadas_barra_encabezado(obj As TableLayoutPanel, col As Integer, fila As Integer) As TableLayoutPanel

        Dim tlp As New TableLayoutPanel
        tlp.Location = New Point(1, 1)
        tlp.Name = obj.Name + "_encabezado"
        tlp.ColumnCount = col
        tlp.RowCount = fila
        tlp.AutoSize = True
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink

        'Añadir las columnas y filás de porcentaje que indique la variable columnas y filas
        Dim con As Integer
        Dim f As Integer

        For con = 0 To tlp.ColumnCount - 1
            ' Columns 3 and 5 hold combo boxes and get a wider share. With 10 columns they get
            ' 2/12 ≈ 0.167 against 1/10 = 0.1 for the rest. Percent styles divide space by ratio,
            ' so each is about 5/3 as wide as a plain column.
            If con = 3 Or con = 5 Then
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, CSng(2 / (tlp.ColumnCount + 2))))
            Else
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, CSng(1 / tlp.ColumnCount)))
            End If

        Next

        For f = 0 To tlp.RowCount - 1
            tlp.RowStyles.Add(New RowStyle(SizeType.Percent, CSng(1 / tlp.RowCount)))
        Next

        tlp.Dock = DockStyle.Fill


        Dim bt_asunto As New Button
        Dim bt_proceso As New Button
        Dim bt_cliente As New Button

        ' The three toggle buttons start with Tag 0 and change colour and Tag only through
        ' seleccionar_boton; pressing them runs no query.
        bt_asunto = nuevo_objeto(5, "bt_asunto", "Asunto", 0)
        AddHandler bt_asunto.Click, AddressOf seleccionar_boton
        bt_proceso = nuevo_objeto(5, "bt_proceso", "Proceso Sel", 0)
        AddHandler bt_proceso.Click, AddressOf seleccionar_boton
        bt_cliente = nuevo_objeto(5, "bt_cliente", "Cliente", 0)
        AddHandler bt_cliente.Click, AddressOf seleccionar_boton

        Dim cb_asunto As New ComboBox
        Dim cb_proceso As New ComboBox
        Dim cb_cliente As New ComboBox

        ' The SQL travels in the combo's Tag and is read straight back by cargar_combobox. Each
        ' query aliases its columns to nombre and codigo because that overload binds those exact
        ' names. Asuntos are limited to three estado values, and processes marked with f_eliminar
        ' are excluded.
        cb_asunto = nuevo_objeto(1, "cb_asunto", "", "SELECT asunto AS nombre, id_asunto AS codigo FROM asuntos WHERE estado_asunto_libro ='Abierto' or estado_asunto_libro ='Gastos Delegación' or estado_asunto_libro='Gastos Generales'")
        cargar_combobox(cb_asunto, cb_asunto.Tag)
        cb_proceso = nuevo_objeto(1, "cb_proceso", "", "SELECT cod_proceso_seleccion as nombre, id_proceso_seleccion as codigo FROM cptcn_proceso_seleccion WHERE f_eliminar IS NULL")
        cargar_combobox(cb_proceso, cb_proceso.Tag)
        cb_cliente = nuevo_objeto(1, "cb_cliente", "", "SELECT cliente as nombre, id_cliente as codigo FROM clientes")
        cargar_combobox(cb_cliente, cb_cliente.Tag)


        ' Row 0 alternates button and combo box across columns 0–5; columns 6–8 of that row stay
        ' empty.
        tlp.Controls.Add(bt_asunto, 0, 0)
        tlp.Controls.Add(cb_asunto, 1, 0)
        tlp.Controls.Add(bt_proceso, 2, 0)
        tlp.Controls.Add(cb_proceso, 3, 0)
        tlp.Controls.Add(bt_cliente, 4, 0)
        tlp.Controls.Add(cb_cliente, 5, 0)

        Dim bt_consultar As New Button
        bt_consultar = nuevo_objeto(5, "bt_consultar", "Consultar", 1)
        ' Assigning 1 again stores an Integer, whereas nuevo_objeto stored the String "1" it
        ' received.
        bt_consultar.Tag = 1
        tlp.Controls.Add(bt_consultar, 9, 0)

        Dim bt_disponible As New Button
        bt_disponible = nuevo_objeto(5, "bt_disponible", "Disponible", 1)
        bt_disponible.Tag = 1
        ' Disponible, Volver a llamar and Resetear tabla share consultar_llamadas, where the
        ' button Name picks the filter. A name not listed there, such as bt_resetear_tabla, runs
        ' the query with no HAVING and lists every conversation.
        AddHandler bt_disponible.Click, AddressOf consultar_llamadas
        tlp.Controls.Add(bt_disponible, 0, 1)

        Dim bt_volver_a_llamar As New Button
        bt_volver_a_llamar = nuevo_objeto(5, "bt_volver_a_llamar", "Volver a llamar", 1)
        bt_volver_a_llamar.Tag = 1
        AddHandler bt_volver_a_llamar.Click, AddressOf consultar_llamadas
        tlp.Controls.Add(bt_volver_a_llamar, 0, 2)

        Dim bt_resetear_tabla As New Button
        bt_resetear_tabla = nuevo_objeto(5, "bt_resetear_tabla", "Resetear tabla", 1)
        bt_resetear_tabla.Tag = 1
        AddHandler bt_resetear_tabla.Click, AddressOf consultar_llamadas
        tlp.Controls.Add(bt_resetear_tabla, 9, 2)

        Dim bt_mail_volver_a_llamar_1 As New Button
        bt_mail_volver_a_llamar_1 = nuevo_objeto(5, "bt_mail_volver_a_llamar_1", "Mail Volver a llamar día", 1)
        bt_mail_volver_a_llamar_1.Tag = 1
        ' Both mail buttons share llamadas_pendientes, which reads the day span from the button's
        ' Tag.
        AddHandler bt_mail_volver_a_llamar_1.Click, AddressOf llamadas_pendientes
        tlp.Controls.Add(bt_mail_volver_a_llamar_1, 3, 1)

        Dim bt_mail_volver_a_llamar_7 As New Button
        bt_mail_volver_a_llamar_7 = nuevo_objeto(5, "bt_mail_volver_a_llamar_7", "Mail Volver a llamar semana", 1)
        ' 7 days here against 1 for the day button; consultar_llamadas skips names starting with
        ' bt_mail, so this Tag is never overwritten.
        bt_mail_volver_a_llamar_7.Tag = 7
        AddHandler bt_mail_volver_a_llamar_7.Click, AddressOf llamadas_pendientes
        tlp.Controls.Add(bt_mail_volver_a_llamar_7, 3, 2)

        Return tlp
    End Function

    ''' <summary>
    ''' Builds the call-list panel and fills it straight away with the unfiltered query. obj only
    ''' supplies the name prefix.
    ''' </summary>
    Public Function añadir_tlp_llamadas(obj As TableLayoutPanel, col As Integer, fila As Integer) As TableLayoutPanel
        Dim cc As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim tlp As New TableLayoutPanel
        tlp.Location = New Point(1, 1)
        tlp.Name = obj.Name + "_Consultas_llamadas"
        tlp.ColumnCount = col
        tlp.RowCount = fila
        tlp.AutoSize = True
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink

        'Añadir las columnas y filás de porcentaje que indique la variable columnas y filas
        Dim con As Integer


        ' Ratios 0.9 and 0.1 give a 90/10 split, but the grid below spans both columns.
        For con = 0 To tlp.ColumnCount - 1
            If con = 0 Then
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.9))
            Else
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.1))
            End If
        Next

        tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 1))
        tlp.Dock = DockStyle.Fill

        Dim consulta As String
        ' All arguments are empty, so no HAVING clause is added and the first view lists every
        ' conversation.
        consulta = string_llamadas("", "", "", "", "", "", "", "", "")

        Dim dgv_llamadas As New dgv_paginado(consulta_datatable(consulta), 5, 0)
        dgv_llamadas.Dock = DockStyle.Fill
        dgv_llamadas.Location = New Point(1, 1)

        ' Looks one level into each TableLayoutPanel of the pager to find its DataGridView and
        ' attach row colouring. A grid nested any deeper would not be reached.
        For Each tlp_cuadro As Control In dgv_llamadas.Controls

            If TypeOf tlp_cuadro Is TableLayoutPanel Then
                Dim paso As TableLayoutPanel = tlp_cuadro
                For Each dtg_control As Control In paso.Controls
                    If TypeOf dtg_control Is DataGridView Then
                        Dim dtg As DataGridView = dtg_control
                        formato_dtg(1, dtg)
                    End If
                Next
            End If
        Next
        tlp.Controls.Add(dgv_llamadas, 0, 0)
        tlp.SetColumnSpan(dgv_llamadas, 2)
        Return tlp
    End Function
    ''' <summary>
    ''' Returns the call-list SQL. A HAVING clause is added only when volver_a_llamar or
    ''' disponibilidad is non-empty; the other seven parameters do not affect the text.
    ''' </summary>
    Public Function string_llamadas(volver_a_llamar As String, rechaza_oferta As String, disponibilidad As String, no_contesta As String, devuelve_llamada As String, telefono_erroneo As String, llamado_por As String, inicio As String, fin As String) As String
        Dim condicion As String = ""
        If volver_a_llamar <> "" Then
            condicion = " HAVING volver_a_llamar IS NOT NULL"
        End If
        ' Each assignment overwrites condicion, so if both arguments are set, only the
        ' disponibilidad filter remains.
        If disponibilidad <> "" Then
            condicion = " HAVING disponibilidad IS NOT NULL "
        End If

        Dim consulta As String
        ' The inner jr CTE builds one row per employee. Delegation falls back from the
        ' categoria_jr record to the home delegation, then the active management record, then the
        ' delegation of the latest contract's contribution account. Puesto falls back through the
        ' jr post, the active fr post, and the latest contract's trade plus category, ending at
        ' empleados.oficio. The main query pivots each characteristic id into its own aliased
        ' column with GROUP_CONCAT, giving one row per conversation.
        consulta = "WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
		cc as (SELECT hc.cod_empleado, ccc.id_delegacion FROM historico_contratos as hc LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion 
					LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 
					WHERE hc2.cod_empleado = hc.cod_empleado)),
		hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 
INNER JOIN (SELECT max(f_alta) as ult_alta, cod_empleado FROM historico_contratos GROUP BY cod_empleado) as a on a.cod_empleado=hc.cod_empleado and a.ult_alta=hc.f_alta)
SELECT DISTINCT e.cod_empleado, 
IFNULL(d_jr.delegacion, IFNULL(d_dom.delegacion, IFNULL(d_g.delegacion, d_cc.delegacion))) as delegacion, 
IFNULL(pm_jr.puesto, IFNULL(pm_fr.puesto, IFNULL(CONCAT(hc.oficio_gestoria,' ', hc.categoria_gestoria), e.oficio))) as puesto	
FROM  empleados as e 
LEFT JOIN cptcn_categorias_jr AS jr on jr.cod_empleado=e.cod_empleado AND jr.f_eliminar IS NULL 
LEFT JOIN empleados_dlg_gestion AS g ON g.id_empleado=e.cod_empleado AND g.f_fin IS NULL 
LEFT JOIN cc ON cc.cod_empleado=e.cod_empleado 
LEFT JOIN d as d_jr on d_jr.id_delegacion=jr.id_delegacion 
LEFT JOIN d as d_dom on d_dom.delegacion=e.delegacion_domicilio 
LEFT JOIN d as d_g on d_g.id_delegacion=g.id_delegacion 
LEFT JOIN d as d_cc on d_cc.id_delegacion=cc.id_delegacion 
LEFT JOIN fr_hist_puestos_empleado as fr on fr.id_empleado=e.cod_empleado AND fr.f_fin IS NULL
LEFT JOIN hc on hc.cod_empleado = e.cod_empleado and hc.f_alta = (select max(h.f_alta) FROM historico_contratos as h where h.cod_empleado=e.cod_empleado)
LEFT JOIN excel_puestos_solvirel as pm_jr ON pm_jr.id_puesto=jr.id_puesto
LEFT JOIN excel_puestos_solvirel as pm_fr ON pm_fr.id_puesto=fr.id_puesto
GROUP BY e.cod_empleado 
ORDER BY e.cod_empleado), hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100  WHERE ((hc.f_baja > ADDDATE(NOW(),-365*3) or hc.f_baja IS NULL)))
SELECT DISTINCT
	d.id_conversacion,
    el.nombre_completo as llamado_por,
	c.cod_empleado,
	e.nombre_completo, 
    UCASE(jr.puesto) as categoria, 
    jr.delegacion,
    p.cod_proceso_seleccion,
	a.asunto,
	c.f_crear AS fecha_llamada,
	GROUP_CONCAT(DISTINCT CASE WHEN d.id_caracteristica = 14 THEN d.valor ELSE NULL END ) AS volver_a_llamar,
	GROUP_CONCAT(DISTINCT CASE WHEN d.id_caracteristica = 9 THEN d.valor ELSE NULL END ) AS rechaza_oferta,
	GROUP_CONCAT(DISTINCT CASE WHEN d.id_caracteristica = 10 THEN d.valor ELSE NULL END ) AS disponibilidad,
	GROUP_CONCAT(DISTINCT CASE WHEN d.id_caracteristica = 11 THEN d.valor ELSE NULL END ) AS no_contesta,
	GROUP_CONCAT(DISTINCT CASE WHEN d.id_caracteristica = 12 THEN d.valor ELSE NULL END ) AS devuelve_llamada,
    GROUP_CONCAT(DISTINCT CASE WHEN d.id_caracteristica = 15 THEN d.valor ELSE NULL END ) AS telefono_erroneo,
	GROUP_CONCAT(DISTINCT CASE WHEN d.id_caracteristica = 8 THEN d.valor ELSE NULL END ) AS detalle_llamada 
FROM
	cptcn_datos_caracteristicas_conversacion AS d
	LEFT JOIN cptcn_conversacion AS c ON d.id_conversacion = c.id_conversacion AND c.f_eliminar	IS NULL 
	LEFT JOIN asuntos AS a ON a.id_asunto = c.id_asunto
	LEFT JOIN cptcn_proceso_seleccion AS p ON p.id_proceso_seleccion = c.id_proceso_seleccion 
	LEFT JOIN empleados AS e ON e.cod_empleado = c.cod_empleado 
	LEFT JOIN empleados AS el ON el.cod_empleado = c.e_crear 
    LEFT JOIN jr on jr.cod_empleado=e.cod_empleado
	LEFT JOIN hc ON hc.cod_empleado = e.cod_empleado 
WHERE
	d.f_eliminar IS NULL 
GROUP BY c.id_conversacion " & condicion & ";"


        ' The outer hc CTE keeps contracts with cod_empresa 100 that are open or ended within the
        ' last 365*3 days.
        Return consulta
    End Function

    ''' <summary>
    ''' Pressing a filter button marks it (PaleGreen, Tag 1) and resets every other header button to
    ''' Tag 0. That includes the Asunto, Proceso and Cliente toggles set through seleccionar_boton,
    ''' but not the two mail buttons, whose Tag holds the days of their reminder.
    ''' </summary>
    Public Function consultar_llamadas(sender As Button, e As EventArgs)
        Dim bt As New Button
        bt = sender
        ' Visits only Buttons sitting directly in the header panel.
        For Each bt_control As Control In tlp_encabezado.Controls
            If TypeOf bt_control Is Button AndAlso Not bt_control.Name.StartsWith("bt_mail") Then
                bt = bt_control
                If bt.Name = sender.Name Then
                    bt.BackColor = Color.PaleGreen
                    bt.Tag = 1
                Else
                    bt.BackColor = SystemColors.Control
                    bt.Tag = 0
                End If
            End If
        Next

        ' Resets bt to the pressed button, because the loop above left it pointing at the last
        ' header button it visited.
        bt = sender
        Dim volver_a_llamar As String = ""
        Dim rechaza_oferta As String = ""
        Dim disponibilidad As String = ""
        Dim no_contesta As String = ""
        Dim devuelve_llamada As String = ""
        Dim telefono_erroneo As String = ""
        Dim llamado_por As String = ""
        Dim inicio As String = ""
        Dim fin As String = ""

        ' Only these two names set a filter; every other caller falls through with all arguments
        ' empty.
        Select Case bt.Name
            Case "bt_volver_a_llamar"
                volver_a_llamar = "volver_a_llamar"
            Case "bt_disponible"
                disponibilidad = "disponibilidad"

        End Select

        '3-VOLVER A PINTAR EL TLP

        For m = tlp_llamadas.Controls.Count - 1 To 0 Step -1
            ' Removes from the last control to the first, so each removal does not shift the index
            ' of the controls still to visit.
            Dim objeto As Control = tlp_llamadas.Controls(m)
            tlp_llamadas.Controls.Remove(objeto)
        Next
        Dim consulta As String
        ' The old grid is already gone, so when this query returns no rows the panel stays empty
        ' behind the message.
        consulta = string_llamadas(volver_a_llamar, rechaza_oferta, disponibilidad, no_contesta, devuelve_llamada, telefono_erroneo, llamado_por, inicio, fin)
        Dim dt As DataTable = consulta_datatable(consulta)

        If dt.Rows.Count = 0 Then
            MsgBox("No hay resultados para mostrar")
        Else
            ' The size is copied from the panel at this moment instead of docking, so the grid
            ' does not follow later resizes of the panel.
            Dim dgv_llamadas As New dgv_paginado(consulta_datatable(consulta), 5, 0)
            dgv_llamadas.Width = tlp_llamadas.Width - 2
            dgv_llamadas.Height = tlp_llamadas.Height - 2
            dgv_llamadas.Location = New Point(1, 1)

            For Each tlp_cuadro As Control In dgv_llamadas.Controls

                If TypeOf tlp_cuadro Is TableLayoutPanel Then
                    Dim paso As TableLayoutPanel = tlp_cuadro
                    For Each dtg_control As Control In paso.Controls
                        If TypeOf dtg_control Is DataGridView Then
                            Dim dtg As DataGridView = dtg_control
                            formato_dtg(1, dtg)
                        End If
                    Next
                End If
            Next
            ' Added without a cell position, so the panel places the grid in the first free cell,
            ' which is cell 0,0 after the clear above; no column span is set here.
            tlp_llamadas.Controls.Add(dgv_llamadas)
        End If

    End Function

#End Region

    ''' <summary>
    ''' Control factory keyed by number: 1 combo box, 2 text box, 3 date picker, 4 label, 5 flat
    ''' button, 6 check box, 7 tool strip. Any other number returns Nothing. texto is ignored for 1,
    ''' 3 and 7, and tag always becomes the control's Tag. The return type is Object, so callers
    ''' depend on implicit conversion.
    ''' </summary>
    Private Function nuevo_objeto(id_cuadro_herramienta As Integer, nombre As String, texto As String, tag As String) As Object
        Dim objeto As Object = Nothing
        If id_cuadro_herramienta = 1 Then
            Dim cb As New ComboBox
            cb.Name = nombre
            cb.Dock = DockStyle.Fill
            cb.Margin = New Padding(1)
            cb.DropDownStyle = ComboBoxStyle.DropDown
            cb.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb.AutoCompleteSource = AutoCompleteSource.ListItems
            cb.SelectedText = 0
            cb.Tag = tag
            objeto = cb
        ElseIf id_cuadro_herramienta = 2 Then
            Dim tb As New TextBox
            tb.Name = nombre
            tb.Text = texto
            tb.TextAlign = HorizontalAlignment.Center
            tb.Dock = DockStyle.Fill
            tb.Margin = New Padding(1)
            tb.Multiline = False
            tb.Tag = tag
            objeto = tb
        ElseIf id_cuadro_herramienta = 3 Then
            Dim dt As New DateTimePicker
            dt.Name = nombre
            dt.Format = DateTimePickerFormat.Short
            dt.Dock = DockStyle.Fill
            dt.Tag = tag
            objeto = dt
        ElseIf id_cuadro_herramienta = 4 Then
            Dim lb As New Label
            lb.Name = nombre
            lb.Text = texto
            lb.Dock = DockStyle.Fill
            lb.Margin = New Padding(1)
            lb.TextAlign = ContentAlignment.MiddleCenter
            lb.Tag = tag
            objeto = lb
        ElseIf id_cuadro_herramienta = 5 Then
            Dim bt As New Button
            bt.Name = nombre
            bt.Text = texto
            bt.Tag = tag
            bt.Dock = DockStyle.Fill
            bt.Margin = New Padding(1)
            bt.FlatStyle = FlatStyle.Flat
            ' Hovering shows PaleGreen, the same colour the toggle and query handlers use to mark
            ' a selected button.
            bt.FlatAppearance.MouseOverBackColor = Color.PaleGreen
            bt.FlatAppearance.BorderSize = 1
            bt.FlatAppearance.BorderColor = Color.DarkGray
            bt.BackColor = Color.Transparent
            bt.TextAlign = ContentAlignment.MiddleCenter
            objeto = bt
        ElseIf id_cuadro_herramienta = 6 Then
            Dim cb As New CheckBox
            cb.Name = nombre
            cb.Text = texto
            cb.Dock = DockStyle.Fill
            cb.Margin = New Padding(1)
            cb.TextAlign = ContentAlignment.MiddleCenter
            cb.Tag = tag
            cb.Checked = False
            objeto = cb
        ElseIf id_cuadro_herramienta = 7 Then
            Dim ts As New ToolStrip
            ts.Name = nombre
            ts.Dock = DockStyle.Fill
            ts.Margin = New Padding(1)
            ts.Tag = tag
            objeto = ts
        End If
        Return objeto
    End Function
    ''' <summary>
    ''' Binds a table that is already loaded, using column names chosen by the caller.
    ''' </summary>
    Public Sub cargar_combobox(cb As ComboBox, dt As DataTable, nombre As String, codigo As String)
        cb.DataSource = dt
        cb.DisplayMember = nombre
        cb.ValueMember = codigo
        cb.ResetText()
    End Sub
    Public Sub cargar_combobox(cb As ComboBox, consulta As String)
        Dim dt As New DataTable
        ' The query must return columns named nombre and codigo, or the display and value bindings
        ' will not find them.
        dt = consulta_datatable(consulta)

        cb.DataSource = dt
        cb.DisplayMember = "nombre"
        cb.ValueMember = "codigo"
        cb.ResetText()
    End Sub
    ''' <summary>
    ''' Runs a SELECT and returns its rows. A new connection object is opened for each call and
    ''' closed afterwards, so callers keep no connection state.
    ''' </summary>
    Public Function consulta_datatable(sql As String) As DataTable

        Dim miTabla As New DataTable
        Dim con As New Conexion
        If Not con.isOpen() Then
            con.abrirConexion()
        End If
        Dim Adaptador As New MySqlDataAdapter(sql, con.conexion)
        miTabla.Clear()
        Try
            Adaptador.Fill(miTabla)
        Finally
            ' Finally closes the connection even when Fill throws; the exception still reaches the
            ' caller.
            con.cerrarConexion()
        End Try
        Return miTabla
    End Function
    ''' <summary>
    ''' Depth-first search that returns every control of type T under contenedor, each parent listed
    ''' before its descendants.
    ''' </summary>
    Function ObtenerControles(Of T As Control)(contenedor As Control) As List(Of T)
        'Lista los controles de un panel TLP groupbox LBX tabcontrols etc.
        Dim lista As New List(Of T)

        For Each control As Control In contenedor.Controls
            If TypeOf control Is T Then
                lista.Add(DirectCast(control, T))
            End If
            ' Recursion goes into every child, not only matches, so a match inside a container of
            ' another type is still found.
            lista.AddRange(ObtenerControles(Of T)(control))
        Next
        Return lista
    End Function
    Private Sub seleccionar_boton(sender As Button, e As EventArgs)
        'Si es pulsado con el izquierdo cambia de color
        If TypeOf e IsNot MouseEventArgs OrElse CType(e, MouseEventArgs).Button = MouseButtons.Left Then
            ' The toggle reads the colour, not the Tag. A button that consultar_llamadas reset to
            ' SystemColors.Control therefore counts as unselected and turns green on the next
            ' press.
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
#Region "FORMATO DATAGRIDVIEW"
    ''' <summary>
    ''' Attaches the styling rather than applying it: the handler runs each time the grid finishes
    ''' data binding. Ids 1 and 2 attach the same handler, and any other id attaches nothing.
    ''' Calling this twice on one grid attaches the handler twice.
    ''' </summary>
    Sub formato_dtg(id_ As Integer, dtg As DataGridView)

        Select Case id_
            Case 1
                'Fondo_blanco
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_solo_alternar_color_filas
            Case 2
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_solo_alternar_color_filas
                'Fondo verde
            Case 3
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_alojamiento
                'Fondo verde 2
            Case 4
                'Fondo marróm 
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_listado_reservas
        End Select
    End Sub

    ''' <summary>
    ''' Styles the grid after binding: raised cell borders, centred text, and alternating row
    ''' colours. Any exception is swallowed, so styling errors never reach the user.
    ''' </summary>
    Sub dgv_DataBindingComplete_solo_alternar_color_filas(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            'CUADRICULA Y CABECERAs
            For Each row As DataGridViewRow In sender.Rows
                ' Alternates by the last digit of the row index: row 12 gives "2" and LightGray,
                ' row 13 gives "3" and WhiteSmoke. A single digit never matches the commas in the
                ' lookup string.
                Dim Pasa1 As String = row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)  'Variable para alternar el color de la fila
                If "0,2,4,6,8".Contains(Pasa1) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same alternation, then a row whose Aloj_confirmado value is 1 turns PaleGreen; DBNull counts
    ''' as 0. If the grid has no such column, the lookup throws on the first row and the empty Catch
    ''' ends the loop, so later rows get no colour.
    ''' </summary>
    Sub dgv_DataBindingComplete_alojamiento(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            'CUADRICULA Y CABECERAs
            For Each row As DataGridViewRow In sender.Rows
                Dim Pasa1 As String = row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)  'Variable para alternar el color de la fila
                If "0,2,4,6,8".Contains(Pasa1) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
                Dim aloj_confirm As Integer = IIf(IsDBNull(row.Cells("Aloj_confirmado").Value), 0, row.Cells("Aloj_confirmado").Value)
                If aloj_confirm = 1 Then
                    row.DefaultCellStyle.BackColor = Color.PaleGreen
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Colours apply in order, each overriding the last: alternation, then PaleGoldenrod when
    ''' cod_proceso_seleccion is non-empty, then Red when f_anular is set. The columns
    ''' cod_proceso_seleccion, f_anular and identificador must exist, or the loop stops at the first
    ''' missing one.
    ''' </summary>
    Sub dgv_DataBindingComplete_listado_reservas(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        'Este es el evento DBC particular del dgv Listado_reservas
        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            'CUADRICULA Y CABECERAs
            For Each row As DataGridViewRow In sender.Rows
                Dim Pasa1 As String = row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)  'Variable para alternar el color de la fila
                If "0,2,4,6,8".Contains(Pasa1) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
                Dim seleccionador As String = IIf(IsDBNull(row.Cells("cod_proceso_seleccion").Value), "", row.Cells("cod_proceso_seleccion").Value)
                If seleccionador.Length > 0 Then
                    row.DefaultCellStyle.BackColor = Color.PaleGoldenrod
                End If
                'Mirar ediciones
                If Not IsDBNull(row.Cells("f_anular").Value) Then
                    row.DefaultCellStyle.BackColor = Color.Red
                End If
                'Mirar identificador de Spotye
                If IsDBNull(row.Cells("identificador").Value) Then
                    ' Only the identificador cell turns yellow, so the row colour chosen above
                    ' still shows in the other cells.
                    row.Cells("identificador").Style.BackColor = Color.Yellow
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "Funciones"
    ''' <summary>
    ''' Builds the upcoming-calls query for the span in the pressed button's Tag, loads it with the
    ''' helper, and e-mails the table to fixed recipients.
    ''' </summary>
    Private Sub llamadas_pendientes(sender As Button, e As EventArgs)
        Dim consver As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim envi_emai As New Enviar_email(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim bt As New Button
        bt = sender
        'Obtenemos fecha de hoy y número del día de la semana
        Dim fecha As String = DateTime.Parse(Now).ToShortDateString
        Dim num_dia As Integer = Weekday(fecha, FirstDayOfWeek.Sunday)
        Dim dt As New DataTable
        Dim consulta As String = ""
        Dim adjuntos As String = ""
        'Calculamos la fecha final que serán los días que indica el Tag del botón
        consulta = consver.string_aviso_proximas_llamadas(bt.Tag, fecha, fecha)

        ' An empty string from the query helper means no query is run and no e-mail is sent.
        If consulta <> "" Then
            dt = consver.consulta_datatable(consulta)
            Dim cc As New List(Of String)
            Dim cco As New List(Of String)
            Dim para As New List(Of String)

            ' The recipients are fixed here; the CC list stays empty and two addresses go in the
            ' blind copy list.
            para.Add("seleccion1@empresa.example")
            para.Add("seleccion2@empresa.example")
            para.Add("seleccion3@empresa.example")
            cco.Add("supervision1@empresa.example")
            cco.Add("supervision2@empresa.example")

            ' The sender's password is read from application settings, not from code, and the
            ' loaded table is passed for the helper to include in the message.
            envi_emai.enviar_volver_a_llamar("avisos@empresa.example", My.Settings.ClaveAvisos, "Recordatorio: Volver a llamar a posibles candidatos", para, cco, cc, "", dt)
        End If

    End Sub
#End Region
End Class
