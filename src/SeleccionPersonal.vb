' A Windows Forms main window that first checks the user's permission list for "Acceso", then
' builds menu tabs with submenu buttons from database queries, opens a home tab of selection
' processes, fills the subject combo box, makes a local work folder and starts a one-second timer.
' If "Acceso" is missing, it shows a message and skips all of that setup. The employee list loads
' on a background worker at the same time. The auth id, subject id and client id fields are passed
' into every ConsultasCaptador, so they must be set before the form loads. Closing the form stamps
' the exit time on the access row and ends the UI thread.
Imports System.IO

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

    Public _auth_id As String
    ''' <summary>
    ''' Key of the gstpr_acceso row updated when the form closes, so the caller must set it before
    ''' then; it stays 0 otherwise.
    ''' </summary>
    Public id_acceso As Integer
    ''' <summary>
    ''' _permisos_cptcn holds permission names tested with Contains, such as "Acceso" and
    ''' "Procesos"; Load replaces whatever the constructor stored.
    ''' </summary>
    Public _permisos, _permisos_cptcn As ArrayList
    Public _ruta As String = ""
    Public asunto_ As String
    Public id_asunto_ As Integer 'funciona como identificador del proyecto
    Public cliente_ As String
    Public id_cliente_ As Integer
    Public inactividad As Integer = 0


    ''' <summary>
    ''' Rows with cod_menu and id_menu columns; cargar_menu makes one tab from each row.
    ''' </summary>
    Private menu_ As New DataTable
    ''' <summary>
    ''' Overwritten once per menu inside cargar_menu, so afterwards it holds only the last menu's
    ''' submenus.
    ''' </summary>
    Private submenu As New DataTable
    Private caracteristicas As New DataTable


    Public nombre_empleado_estructura As String
    Public cod_empleado_estructura As Integer
    Private lista_hsh_listado_excel As New ArrayList
    Private lista_nodos_padre_empleado As New ArrayList
    Private lista_nodos_hijo As New ArrayList
    Private nodo_rightbutton As New TreeNode 'captura el nodo donde se dio un click para efectuar una accion sobre ese nodo. Se dejo global para que varíos eventos lo usemos


    Private worker_treeview As New System.ComponentModel.BackgroundWorker
    Private pg As New ProgressBar
    Private cuenta_pg As Integer = 0
    Public todosEmpleados As List(Of String) 'DEJAR PARA QUE OPTIMIZEN LAS CONSULTAS DE BUSQUEDAS A BD
    Public ids As New Hashtable 'Rescata los primary keys de los empleados

    ''' <summary>
    ''' Load replaces this with spc_gestion_principal, so the instance created here is discarded.
    ''' </summary>
    Private spc_unico As New SplitContainer

    Private components As System.ComponentModel.IContainer

    Friend WithEvents spc_inicial As SplitContainer
    Friend WithEvents spc_diseño_general As SplitContainer
    Friend WithEvents spc_gestion_principal As SplitContainer
    Friend WithEvents spc_encabezado_principal As SplitContainer
    Friend WithEvents spc_titulos_logo As SplitContainer
    Friend WithEvents TCmenus As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Button2 As Button
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents tmr_cerrarprograma As System.Windows.Forms.Timer
    Friend WithEvents tmr_actualizartreeviw As System.Windows.Forms.Timer
    Friend WithEvents Cargar_empleados_worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents tmr_mail_llamadas As System.Windows.Forms.Timer
    Friend WithEvents cargar_arbol_Worker As System.ComponentModel.BackgroundWorker

    Public Sub New(ByVal asunto As String, ByVal _auth_id As String, ByVal id_cliente As String, ByVal permisos_cptcn As ArrayList)
        ' Esta llamada es exigida por el diseñador.
        InitializeComponent()
        asunto_ = asunto
        Me._auth_id = _auth_id
        ' The string argument is converted to Integer here, so it must contain a number or the
        ' assignment throws.
        id_cliente_ = id_cliente

        _permisos_cptcn = permisos_cptcn
    End Sub

    Public Sub New()
        ' Esta llamada es exigida por el diseñador.
        InitializeComponent()
    End Sub


    Private Sub SeleccionPersonal_Load(sender As Object, e As EventArgs) _
        Handles MyBase.Load
        Cargar_empleados_worker.RunWorkerAsync()

        spc_unico = spc_gestion_principal
        Dim form_name = "Acceso"

        Dim inicio As New Panel_Inicio
        ' Permissions are read again for _auth_id, which replaces the list passed to the
        ' constructor.
        _permisos_cptcn = inicio.recuperar_permisos_cptcn(_auth_id)
        ' Without "Acceso" the form still opens, but with no menus, home tab or timer.
        If Not _permisos_cptcn.Contains(form_name) Then
            MsgBox("No tiene acceso a " & form_name)
        Else
            Me.WindowState = FormWindowState.Maximized
            Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or
                         ControlStyles.SupportsTransparentBackColor, True)


            ' id_asunto_ is set by neither constructor, so it is 0 here unless the caller assigned
            ' it before showing the form.
            Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
            menu_ = consulta.GetMenus
            AddHandler TCmenus.MouseClick, AddressOf evento_click_tabcontrol_menu
            AddHandler TCmenus.DrawItem, AddressOf TabControl1_DrawItem
            ' menu_ must be filled before cargar_menu, because each of its rows becomes a tab.
            cargar_menu()
            datos_inicio()

            Dim asuntos As New DataTable
            asuntos = consulta.GetAsuntos()
            cargar_combobox(ComboBox1, asuntos)

            ' Returns the folder with a trailing backslash, so file names can be appended
            ' directly.
            _ruta = crear_directorio("C:\Solvirel_SeleccionPersonal")

            tmr_cerrarprograma.Interval = 1000
            tmr_cerrarprograma.Enabled = True
            tmr_cerrarprograma.Start()

            pg.Minimum = 0

            ' Hides the second pane, so the general layout shows only its first pane.
            spc_diseño_general.Panel2Collapsed = True
        End If
    End Sub

    ''' <summary>
    ''' Creates the folder and any missing parents only when absent, then appends "\"; for example
    ''' "C:\Solvirel_SeleccionPersonal" returns "C:\Solvirel_SeleccionPersonal\".
    ''' </summary>
    Private Function crear_directorio(ruta As String) As String
        If Not Directory.Exists(ruta) Then
            Directory.CreateDirectory(ruta)
        End If

        crear_directorio = ruta & "\"
    End Function

    ''' <summary>
    ''' Opens the shared connection if it is closed, stamps fecha_salida with the database's Now()
    ''' on this session's access row, then ends the message loop, closing every form on this thread.
    ''' </summary>
    Private Sub SeleccionPersonal_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        Dim conec As New Conexion

        If Not conec.isOpen Then
            conec.abrirConexion()
        End If

        Dim sql As String
        sql = "UPDATE gstpr_acceso SET fecha_salida= Now() WHERE id_acceso = " & id_acceso
        conec.manipuladorDatos(sql)
        conec.cerrarConexion()

        Application.ExitThread()
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread and touches only plain fields, never controls.
    ''' </summary>
    Private Sub Cargar_empleados_worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) _
        Handles Cargar_empleados_worker.DoWork

        Dim empleado As New Empleado(id_asunto_, _auth_id)
        Me.todosEmpleados = empleado.getEmpleados()
        Me.ids = empleado.ids
    End Sub

    ''' <summary>
    ''' Owner-draw handler shared by TCmenus and the home TabControl. It paints each tab's
    ''' background and centred text, then a 20-pixel close icon at the tab's top-left corner.
    ''' </summary>
    Private Sub TabControl1_DrawItem(sender As Object, e As DrawItemEventArgs)
        '---------------------------------------'
        'FORMATO A TABCONTROL DE MENUS PRINCIPAL'
        '---------------------------------------'
        Dim g As Graphics = e.Graphics
        Dim tp As TabPage = DirectCast(sender, TabControl).TabPages(e.Index)
        Dim br As Rectangle = DirectCast(sender, TabControl).GetTabRect(e.Index)
        Dim sb As New SolidBrush(SystemColors.Control)
        Dim tb As New SolidBrush(Color.Black)
        Dim sf As New StringFormat

        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        ' The selected tab is painted pale green and grown 2 pixels on each side so it stands out.
        If (e.State And DrawItemState.Selected) <> 0 Then
            sb.Color = Color.PaleGreen
            tb.Color = Color.Black
            br.Inflate(2, 2)
        End If

        ' For side tabs, the drawing origin moves to the tab centre and turns 270 degrees (left)
        ' or 90 degrees (right). The rectangle is then rebuilt around that origin with width and
        ' height swapped and 20 pixels trimmed. A 100x30 left tab becomes (5, -30, 10, 80).
        If (DirectCast(sender, TabControl).Alignment = TabAlignment.Left) Or
            (DirectCast(sender, TabControl).Alignment = TabAlignment.Right) Then
            ' The control is left- or right-aligned, rotate the text.
            Dim angle As Single = 90
            If DirectCast(sender, TabControl).Alignment = TabAlignment.Left Then
                angle = 270
            End If
            Dim pt As New PointF(br.Left + br.Width \ 2, br.Top + br.Height \ 2)
            e.Graphics.TranslateTransform(pt.X, pt.Y)
            e.Graphics.RotateTransform(angle)
            br = New Rectangle(0 - br.Height \ 2 + 20, 0 - br.Width \ 2 + 20, br.Height - 20, br.Width - 20)
        End If

        g.FillRectangle(sb, br)
        g.DrawString(tp.Text, e.Font, tb, br, sf)

        sb.Dispose()
        tb.Dispose()
        sf.Dispose()

        Dim img As Image = My.Resources.x_cerrar

        Dim RectangleBoton As Rectangle = DirectCast(sender, TabControl).GetTabRect(e.Index)
        RectangleBoton.Offset(2, 2)
        RectangleBoton.Width = 20
        RectangleBoton.Height = 20
        e.Graphics.DrawImage(img, RectangleBoton)
        img.Dispose()
        ' The transform is reset so that drawing the next tab starts unrotated.
        e.Graphics.ResetTransform()
    End Sub

    ''' <summary>
    ''' Rebuilds the menu tabs from menu_. Each tab holds a one-row table of flat buttons, one for
    ''' each submenu row, with each button placed in the column given by its ordinal.
    ''' </summary>
    Private Sub cargar_menu()
        For Each lista As TabPage In TCmenus.TabPages
            TCmenus.TabPages.Remove(lista)
        Next

        ' Name and Text both come from cod_menu, while Tag keeps id_menu for later lookups.
        For Each Menus In menu_.Rows
            Dim Tapa As New TabPage 'INGRESA PESTAÑAS AL TC_CENTRAL

            Tapa.Name = Menus("cod_menu")
            Tapa.Text = Menus("cod_menu")
            Tapa.Tag = Menus("id_menu")

            TCmenus.TabPages.Add(Tapa)

            '*********CREAR TABLAS DE APOYO PARA COLOCAR BTN CON IMAGENES, TEXTO **********

            Dim tbl_panel_botones As New TableLayoutPanel()
            tbl_panel_botones.Name = "controles_menu_" & Menus("cod_menu")
            tbl_panel_botones.RowCount = 1
            tbl_panel_botones.ColumnCount = 0
            tbl_panel_botones.AutoSizeMode = AutoSizeMode.GrowAndShrink
            tbl_panel_botones.AutoSize = True
            tbl_panel_botones.Dock = DockStyle.Fill

            Tapa.Controls.Add(tbl_panel_botones)

            '*****CREAR BTN PARA ASIGNAR EVENTO CLICK PARA CREAR TAB**********

            Dim Consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

            ' One submenu query runs for each menu row.
            submenu = Consulta.GetSubMenus(Menus("id_menu"))

            For Each subMenus In submenu.Rows

                ' Columns grow to the highest ordinal seen so far plus one; ordinals 0, 1 and 2
                ' give 3 columns.
                tbl_panel_botones.ColumnCount = subMenus("ordinal") + 1

                Dim bt_menu As New Button
                bt_menu.Dock = DockStyle.Fill
                ' The Name carries the addhandler_MouseClick value, which the shared MouseClick
                ' handler receives with the button.
                bt_menu.Name = subMenus("addhandler_MouseClick")
                bt_menu.Text = subMenus("cod_submenu")
                bt_menu.Tag = subMenus("tag")
                Dim name_image_button As String = subMenus("image_button")
                ' Image is looked up by resource name; an unknown name returns Nothing and the
                ' button has no background image.
                bt_menu.BackgroundImage = My.Resources.ResourceManager.GetObject(name_image_button)
                bt_menu.BackgroundImageLayout = ImageLayout.Zoom
                bt_menu.TextImageRelation = TextImageRelation.ImageAboveText

                bt_menu.FlatAppearance.MouseOverBackColor = Color.DarkGray
                bt_menu.FlatAppearance.BorderSize = 0
                bt_menu.Margin = New Padding(0)
                bt_menu.Padding = New Padding(0)
                bt_menu.FlatStyle = FlatStyle.Flat
                bt_menu.BackColor = Color.Transparent

                bt_menu.TextAlign = ContentAlignment.BottomCenter

                AddHandler bt_menu.MouseClick, AddressOf asignar_evento_dinamico_button_name

                tbl_panel_botones.Controls.Add(bt_menu, subMenus("ordinal"), 0)
            Next

            ' The loop bound is fixed when the loop starts, so raising ColumnCount inside it adds
            ' no extra passes. With 3 submenus, 3 styles are added, each an eighth of the current
            ' width, and ColumnCount ends at 6.
            For j = 0 To tbl_panel_botones.ColumnCount - 1
                tbl_panel_botones.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, tbl_panel_botones.Width / 8))

                If tbl_panel_botones.ColumnCount < 8 Then
                    tbl_panel_botones.ColumnCount += 1
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Adds an owner-drawn home TabControl to the main splitter's second pane. It then opens a tab
    ''' for general element 1 and fills it with process data when the user holds "Procesos".
    ''' </summary>
    Private Sub datos_inicio()
        Dim tcInicio As New TabControl

        tcInicio.Name = "TCInicio"

        tcInicio.Dock = DockStyle.Fill
        tcInicio.DrawMode = TabDrawMode.OwnerDrawFixed

        tcInicio.Padding = New Point(50, 6)
        AddHandler tcInicio.MouseDown, AddressOf cerrar_tabpage 'FUNCION GENERICA PARA CERRAR TABS, CON CRUZ ROJA
        AddHandler tcInicio.MouseClick, AddressOf evento_click_tabcontrol_menu
        AddHandler tcInicio.DrawItem, AddressOf TabControl1_DrawItem
        spc_gestion_principal.Panel2.Controls.Add(tcInicio)

        Dim id_elemento_general As Integer = 1
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim elementos_generales = consulta.consulta_datatable("SELECT * FROM cptcn_elementos_generales WHERE id_elemento_general = " & id_elemento_general)
        Dim datos_consulta As New DataTable 'aqui se van acapturar los datos en el momento de la consulta de caracteristicas cuando se tengan qeu cargar elementos
        Dim formato_dtg_metodo As Integer

        ' If several rows match, the last one wins; if none match, formato_dtg_metodo stays 0.
        For Each fila In elementos_generales.Rows
            formato_dtg_metodo = fila("formato_dtg_metodo")
        Next

        Dim texto_btn_tab = consulta.Gettag_texto(id_elemento_general) 'Se extrae uno del datagrid debido que a que se guarda un valor int mas largo de 9 cifras
        Dim tag As String = texto_btn_tab 'se usara para identificar la pestaña en caso de que exista y se cambiara el tab_index cuando se cree por primera vez
        ' The element id becomes the tab name "1", which the existing-tab branch below compares
        ' against.
        Dim nombre_pestaña As String = id_elemento_general

        Dim pag_inicio = existe_pestaña(tag)
        ' A result of 0 means no tab with this tag was found.
        If pag_inicio = 0 Then
            '--no existe entonces la creamos
            Dim splitContainer_pestaña As New SplitContainer
            ' The process-characteristics query is fetched for process 1 before the tab is built.
            datos_consulta = consulta.consulta_datatable(consulta.wm_caracteristicas_de_proceso_seleccion(1))
            splitContainer_pestaña = añadir_pestaña_tabcontrol(tag, nombre_pestaña, id_elemento_general)

            Dim permisos_cptcn As String = "Procesos"
            ' Without "Procesos" the tab still exists but stays empty.
            If Not _permisos_cptcn.Contains(permisos_cptcn) Then
                MsgBox("No tiene acceso a " & permisos_cptcn)
            Else
                llenar_datagridview(datos_consulta, splitContainer_pestaña, nombre_pestaña, formato_dtg_metodo)
            End If
        Else
            '-- existe entonces seleccionar la pestaña, no se deben crear mas de una pestaña del inicio
            For Each tbpagina As TabPage In tcInicio.TabPages
                If tbpagina.Name = id_elemento_general Then
                    Dim indice_tab As String = tbpagina.TabIndex
                    tcInicio.SelectedIndex = indice_tab
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Click handler that replaces the active tab splitter's first pane with the process-action
    ''' buttons from botones_datos_inicio, after checking "Procesos".
    ''' </summary>
    Public Sub filtro_inicio(sender As Object, e As EventArgs)
        Dim permisos_cptcn As String = "Procesos"
        If Not _permisos_cptcn.Contains(permisos_cptcn) Then
            MsgBox("No tiene acceso a " & permisos_cptcn)
        Else
            Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
            Dim bt As New Button
            bt = sender
            Dim splitcontainer_menus As New SplitContainer
            splitcontainer_menus = seleccinar_splitcontainer_activo()

            ' The pane is shown and emptied first, so repeated clicks do not stack button panels.
            splitcontainer_menus.Panel1Collapsed = False

            For Each cont_pan1 As Control In splitcontainer_menus.Panel1.Controls
                splitcontainer_menus.Panel1.Controls.Remove(cont_pan1)
            Next

            ' Fixes the button column at 250 pixels wide.
            splitcontainer_menus.SplitterDistance = 250
            Dim filtro As New TableLayoutPanel

            filtro = botones_datos_inicio()

            splitcontainer_menus.Panel1.Controls.Add(filtro)
        End If
    End Sub

    ''' <summary>
    ''' Builds one column of ten 75-pixel rows and fills only the first four rows with buttons. All
    ''' four buttons share the acciones_procesos_inicio Click handler and differ only in the name
    ''' and text passed to crear_cuadro_herramienta.
    ''' </summary>
    Public Function botones_datos_inicio() As TableLayoutPanel
        '*********CREAR TABLAS DE APOYO PARA COLOCAR BTN CON IMAGENES, TEXTO **********
        Dim tbl_filtro_dtg_asunto As New TableLayoutPanel()
        tbl_filtro_dtg_asunto.Name = "botones_inicio"
        tbl_filtro_dtg_asunto.RowCount = 10
        tbl_filtro_dtg_asunto.ColumnCount = 1
        tbl_filtro_dtg_asunto.AutoSizeMode = AutoSizeMode.GrowAndShrink
        tbl_filtro_dtg_asunto.AutoSize = True
        tbl_filtro_dtg_asunto.Dock = DockStyle.Fill

        For j = 0 To tbl_filtro_dtg_asunto.RowCount - 1
            tbl_filtro_dtg_asunto.RowStyles.Add(New RowStyle(SizeType.Absolute, 75))
        Next

        Dim bt_cerrar_proceso As New Button
        bt_cerrar_proceso = crear_cuadro_herramienta(5, "bt_cerrar_proceso", "Cerrar Proceso", 0, 1)
        AddHandler bt_cerrar_proceso.Click, AddressOf acciones_procesos_inicio
        tbl_filtro_dtg_asunto.Controls.Add(bt_cerrar_proceso, 0, 0)

        Dim bt_ver_procesos_cerrados As New Button
        bt_ver_procesos_cerrados = crear_cuadro_herramienta(5, "bt_ver_procesos_cerrados", "Ver Procesos Cerrados", 0, 1)
        AddHandler bt_ver_procesos_cerrados.Click, AddressOf acciones_procesos_inicio
        tbl_filtro_dtg_asunto.Controls.Add(bt_ver_procesos_cerrados, 0, 1)

        Dim bt_abrir_proceso As New Button
        bt_abrir_proceso = crear_cuadro_herramienta(5, "bt_abrir_proceso", "Abrir Proceso", 0, 1)
        AddHandler bt_abrir_proceso.Click, AddressOf acciones_procesos_inicio
        tbl_filtro_dtg_asunto.Controls.Add(bt_abrir_proceso, 0, 2)

        Dim bt_ver_procesos_abiertos As New Button
        bt_ver_procesos_abiertos = crear_cuadro_herramienta(5, "bt_ver_procesos_abiertos", "Ver Procesos Abiertos", 0, 1)
        AddHandler bt_ver_procesos_abiertos.Click, AddressOf acciones_procesos_inicio
        tbl_filtro_dtg_asunto.Controls.Add(bt_ver_procesos_abiertos, 0, 3)

        botones_datos_inicio = tbl_filtro_dtg_asunto

    End Function

End Class
