''' <summary>
''' Builds a notes form entirely in code when it loads. On it the logged-in user picks an employee,
''' writes dated notes about them, attaches or opens a CV or data-protection document, and sees
''' their own earlier notes for that employee. Load checks the user's form permissions, lays every
''' control into a 20 by 20 table panel and wires the events. No control is kept in a field, so each
''' handler finds its controls again by Name ("tlp_blocknotas", "tb_empleado", "tb_blocknotas",
''' "dtp_fecha", "gb_historico_notas"), and those names must stay in step. Saving a note and leaving
''' the employee box both rebuild the history panel from the database.
''' </summary>
Public Class blockNotas

    ''' <summary>
    ''' Identifier of the logged-in user, converted with CInt for the empleados lookup and the
    ''' history query, and written as the creator of notes and uploads.
    ''' </summary>
    Public _auth_id As String
    Public _permisos As ArrayList
    ''' <summary>
    ''' Names of the forms the user may open; load needs "BlockNotas" in it before it builds
    ''' anything.
    ''' </summary>
    Public _permisos_cptcn As ArrayList 'pasar a listado de permisos
    ''' <summary>
    ''' Passed, together with id_cliente_ and _auth_id, to every ConsultasCaptador, Empleado and
    ''' GestorDocumental this form creates.
    ''' </summary>
    Public id_asunto_ As Integer
    Public id_cliente_ As Integer
    ''' <summary>
    ''' Set at the end of load to the folder path from crear_directorio, including its trailing
    ''' backslash.
    ''' </summary>
    Public _ruta_consultas_llamadas As String = ""
    ''' <summary>
    ''' Employee rows read at load and handed to the Empleado object that runs the autocomplete on
    ''' the employee text box.
    ''' </summary>
    Public todos_datos As List(Of String)

    ''' <summary>
    ''' Runs once on Load. If the permission check fails it leaves through Exit Sub, so the form
    ''' stays empty and none of the handlers below are attached.
    ''' </summary>
    Private Sub Consultas_blockNotas(sender As Object, e As EventArgs) Handles Me.Load

        Dim nombre_form = "BlockNotas"
        Dim preguntas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        'recuperamos permisos
        Dim Pi As New Panel_Inicio
        ' Permissions are read fresh from Panel_Inicio on every load, so the list in
        ' _permisos_cptcn is replaced rather than merged with what was there before.
        _permisos_cptcn = Pi.recuperar_permisos_cptcn(_auth_id)

        'comprobamos permisos
        If Not _permisos_cptcn.Contains(nombre_form) Then
            MsgBox("No tiene acceso a " & nombre_form)
            Exit Sub
        End If

        'tlp principal
        Dim impr_tlp_blocknotas As New TableLayoutPanel
        ' The 20 by 20 grid built here holds the main layout; the column and row positions used
        ' further down refer to its cells.
        impr_tlp_blocknotas = crear_tlp_blocknotas()

        'Creamos los controles que van en el tlp
        'lb fecha
        Dim impr_lb_fecha As New Label
        impr_lb_fecha.Name = "lb_fecha"
        impr_lb_fecha.Text = "Fecha"
        impr_lb_fecha.Dock = DockStyle.Fill
        impr_lb_fecha.Margin = New Padding(1)
        impr_lb_fecha.TextAlign = ContentAlignment.MiddleCenter
        ' The label takes the form's own Tag.
        impr_lb_fecha.Tag = Me.Tag

        'dtp fecha
        Dim impr_dtp_fecha As New DateTimePicker
        impr_dtp_fecha.Name = "dtp_fecha"
        impr_dtp_fecha.Format = DateTimePickerFormat.Short
        impr_dtp_fecha.Dock = DockStyle.Fill

        'captador
        Dim impr_bt_captador As New Button
        impr_bt_captador.Name = "bt_captador"
        ' Three lines of text: the word "Captador", the raw user id, and the full name looked up
        ' in empleados by that id converted with CInt.
        impr_bt_captador.Text = "Captador " & vbNewLine & _auth_id & vbNewLine & preguntas.consulta_string("SELECT nombre_completo FROM empleados WHERE cod_empleado = " & CInt(_auth_id), "nombre_completo")
        impr_bt_captador.TextAlign = ContentAlignment.TopCenter
        impr_bt_captador.Dock = DockStyle.Fill
        impr_bt_captador.Margin = New Padding(1)

        'gb empleados
        Dim impr_gb_empleados As New GroupBox
        impr_gb_empleados = crear_groupbox_generico("gb_empleados", "Empleados", "Muestra todos los empleados que se pueden seleccionar de la BBDD, incluido los eliminados definitivamente")

        'tlp empleados
        Dim impr_tlp_empleados As New TableLayoutPanel
        ' One column and four rows with autoscroll on: the search box goes in row 0 and the
        ' suggestion list spans rows 1 to 3.
        impr_tlp_empleados = crear_tlp(1, 4, "tlp_empleados", 1)

        'Textbox empleado
        Dim impr_tb_empleado As New TextBox
        impr_tb_empleado.Name = "tb_empleado"
        impr_tb_empleado.Text = ""
        impr_tb_empleado.TextAlign = HorizontalAlignment.Center
        impr_tb_empleado.Dock = DockStyle.Fill
        impr_tb_empleado.Margin = New Padding(1)
        impr_tlp_empleados.Controls.Add(impr_tb_empleado, 0, 0)

        'listbox empleado
        ' Creamos la lista de empleados
        Dim impr_lbx_empleados As New ListBox
        impr_lbx_empleados.Name = "lbx_empleado"
        impr_lbx_empleados.Dock = DockStyle.Fill
        ' The list starts hidden.
        impr_lbx_empleados.Visible = False
        impr_tlp_empleados.Controls.Add(impr_lbx_empleados, 0, 1)
        impr_tlp_empleados.SetRowSpan(impr_lbx_empleados, 3)

        ' Volvemos a recuperar los datos para usarlos en la lista
        Dim dt = "WITH datos as (SELECT LPAD(e.cod_empleado, 6, '0') as id, e.cod_RRHH, UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS 
cod, hc.id_historico_contrato AS id_historico_contrato, hc.f_alta AS f_alta, hc.f_baja AS f_baja,	MAX(hc.f_alta) over w as ult_alta FROM empleados AS e 
LEFT JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado GROUP BY e.cod_empleado, hc.id_historico_contrato 
window w as (PARTITION BY e.cod_empleado ORDER BY hc.f_alta DESC)) SELECT d.* FROM datos as d GROUP BY d.id, d.ult_alta"

        ' One row per employee: the code padded to 6 digits, the cod_RRHH, the name as "APELLIDOS,
        ' NOMBRE", and the latest alta date found across their contracts. The window function,
        ' ordered by f_alta descending, gives that latest date, and the outer GROUP BY on id and
        ' ult_alta then leaves one row per employee.
        todos_datos = preguntas.consulta_lista_string(dt)
        ' Typing, clicking and focus on the employee box are handled by this Empleado object,
        ' which holds its own copy of the employee list passed in here.
        Dim control_empleados As New Empleado(id_asunto_, _auth_id, todos_datos)

        ' Añadimos los eventos al textbox
        AddHandler impr_tb_empleado.TextChanged, AddressOf control_empleados.tb_TextChanged
        AddHandler impr_tb_empleado.Click, AddressOf control_empleados.input_Click
        AddHandler impr_tb_empleado.GotFocus, AddressOf control_empleados.input_Click
        ' Leaving the employee box rebuilds the history panel, so it follows whichever employee
        ' was last entered.
        AddHandler impr_tb_empleado.LostFocus, AddressOf evento_actualizar_historico_notas

        ' Añadimos el evento KeyUp a la lista para detectar flechas arriba/abajo y Enter/Escape
        AddHandler impr_lbx_empleados.KeyUp, AddressOf control_empleados.lista_autocomplete_KeyUp

        impr_gb_empleados.Controls.Add(impr_tlp_empleados)
        ' ------------------

        'Textbox block notas 
        Dim impr_tb_blocknotas As New TextBox
        impr_tb_blocknotas.Name = "tb_blocknotas"
        impr_tb_blocknotas.Text = ""
        impr_tb_blocknotas.TextAlign = HorizontalAlignment.Left
        impr_tb_blocknotas.Dock = DockStyle.Fill
        impr_tb_blocknotas.Margin = New Padding(1)
        impr_tb_blocknotas.Multiline = True
        impr_tb_blocknotas.ScrollBars = ScrollBars.Both

        'Rb curriculo
        Dim impr_rb_curriculum As New RadioButton
        ' The codes 8 and 47 passed here are the document-type values that ver_documento and
        ' subir_documento read back from the Tag of the checked radio button.
        impr_rb_curriculum = preguntas.nuevo_objeto(8, "rb_curriculum", "CV", 8)
        'Rb proteccion de datos
        Dim impr_rb_proteccion_datos As New RadioButton
        ' Both radio buttons are later added to the same table panel, so WinForms lets only one of
        ' them be checked at a time.
        impr_rb_proteccion_datos = preguntas.nuevo_objeto(8, "rb_proteccion_datos", "Pd", 47)

        'Button ver documento
        Dim imagen As String = ""
        Dim impr_bt_ver_documento As New Button
        impr_bt_ver_documento.Name = "bt_ver"
        impr_bt_ver_documento.TextAlign = ContentAlignment.TopCenter
        impr_bt_ver_documento.Dock = DockStyle.Fill
        impr_bt_ver_documento.Margin = New Padding(1)
        imagen = "ojo"
        ' ResourceManager.GetObject returns Nothing for an unknown resource name, and the button
        ' is then shown without an image.
        impr_bt_ver_documento.BackgroundImage = My.Resources.ResourceManager.GetObject(imagen)
        impr_bt_ver_documento.BackgroundImageLayout = ImageLayout.Zoom
        impr_bt_ver_documento.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler impr_bt_ver_documento.Click, AddressOf ver_documento

        'Button subir documento
        Dim impr_bt_subir_documento As New Button
        impr_bt_subir_documento.Name = "bt_subir_documento"
        impr_bt_subir_documento.TextAlign = ContentAlignment.TopCenter
        impr_bt_subir_documento.Dock = DockStyle.Fill
        impr_bt_subir_documento.Margin = New Padding(1)
        imagen = "mas1"
        impr_bt_subir_documento.BackgroundImage = My.Resources.ResourceManager.GetObject(imagen)
        impr_bt_subir_documento.BackgroundImageLayout = ImageLayout.Zoom
        impr_bt_subir_documento.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler impr_bt_subir_documento.Click, AddressOf subir_documento

        'Button guardar notas
        Dim impr_bt_guardar_notas As New Button
        impr_bt_guardar_notas.Name = "bt_guardar_notas"
        impr_bt_guardar_notas.TextAlign = ContentAlignment.TopCenter
        impr_bt_guardar_notas.Dock = DockStyle.Fill
        impr_bt_guardar_notas.Margin = New Padding(1)
        imagen = "checkverde"
        impr_bt_guardar_notas.BackgroundImage = My.Resources.ResourceManager.GetObject(imagen)
        impr_bt_guardar_notas.BackgroundImageLayout = ImageLayout.Zoom
        impr_bt_guardar_notas.TextImageRelation = TextImageRelation.ImageAboveText
        ' Delegates run in the order they were added, so crear_nota inserts the note before
        ' evento_actualizar_historico_notas re-reads the history, and the new note appears
        ' straight away.
        AddHandler impr_bt_guardar_notas.Click, AddressOf crear_nota
        AddHandler impr_bt_guardar_notas.Click, AddressOf evento_actualizar_historico_notas


        'Gb  nuevo empleado
        Dim impr_gb_nuevo_empleado As New GroupBox
        impr_gb_nuevo_empleado = crear_groupbox_generico("gb_nuevo_empleado", "Nuevo empleado", "Añadimos un nuevo nombre a la BBDD, registramos un posible trabajador por el DNI como valor único")
        'tlp nuevo empleado
        Dim impr_tlp_nuevo_empleado As New TableLayoutPanel
        ' Builds the inputs for registering a new employee.
        impr_tlp_nuevo_empleado = crear_tlp_nuevo_empleado()
        impr_gb_nuevo_empleado.Controls.Add(impr_tlp_nuevo_empleado)

        'Groupbox mostrar notas
        Dim impr_gb_historico_notas As New GroupBox
        impr_gb_historico_notas = crear_groupbox_generico("gb_historico_notas", "Historico de notas del empleado", "Nos muestra todas las notas del empleado seleccionado y añadidas por el captador actual")

        'Creamos al tlp y añadimos cada control
        impr_tlp_blocknotas.Controls.Add(impr_bt_captador, 0, 0)
        ' Layout: the captador button sits at column 0 and the employee search at columns 1 to 3,
        ' both over rows 0 to 2. Date, radio buttons and document buttons fill columns 4 and 5,
        ' and save takes columns 8 and 9. The note box covers rows 3 to 8 across 10 columns, new
        ' employee starts at row 10, and the history box fills columns 10 to 19 over all 20 rows.
        impr_tlp_blocknotas.SetRowSpan(impr_bt_captador, 3)
        impr_tlp_blocknotas.Controls.Add(impr_gb_empleados, 1, 0)
        impr_tlp_blocknotas.SetRowSpan(impr_gb_empleados, 3)
        impr_tlp_blocknotas.SetColumnSpan(impr_gb_empleados, 3)
        impr_tlp_blocknotas.Controls.Add(impr_lb_fecha, 4, 0)
        impr_tlp_blocknotas.Controls.Add(impr_dtp_fecha, 5, 0)
        impr_tlp_blocknotas.Controls.Add(impr_tb_blocknotas, 0, 3)
        impr_tlp_blocknotas.SetColumnSpan(impr_tb_blocknotas, 10)
        impr_tlp_blocknotas.SetRowSpan(impr_tb_blocknotas, 6)
        impr_tlp_blocknotas.Controls.Add(impr_bt_guardar_notas, 8, 0)
        impr_tlp_blocknotas.SetColumnSpan(impr_bt_guardar_notas, 2)
        impr_tlp_blocknotas.SetRowSpan(impr_bt_guardar_notas, 3)
        impr_tlp_blocknotas.Controls.Add(impr_rb_curriculum, 4, 1)
        impr_tlp_blocknotas.Controls.Add(impr_rb_proteccion_datos, 5, 1)
        impr_tlp_blocknotas.Controls.Add(impr_bt_subir_documento, 4, 2)
        impr_tlp_blocknotas.Controls.Add(impr_bt_ver_documento, 5, 2)
        impr_tlp_blocknotas.Controls.Add(impr_gb_nuevo_empleado, 0, 10)
        impr_tlp_blocknotas.SetColumnSpan(impr_gb_nuevo_empleado, 6)
        impr_tlp_blocknotas.SetRowSpan(impr_gb_nuevo_empleado, 5)
        impr_tlp_blocknotas.Controls.Add(impr_gb_historico_notas, 10, 0)
        impr_tlp_blocknotas.SetColumnSpan(impr_gb_historico_notas, 10)
        impr_tlp_blocknotas.SetRowSpan(impr_gb_historico_notas, 20)

        Me.Controls.Add(impr_tlp_blocknotas)

        ' The returned folder path ends in a backslash.
        _ruta_consultas_llamadas = crear_directorio()

        'hemos creado todos los botones, les añadimos el tooplip
        Dim tooltip As New ToolTip
        ' Only CheckBox controls under the form get a tooltip, each one using its Tag as the text.
        For Each control In preguntas.ObtenerControles(Of CheckBox)(Me)
            Dim boton As New CheckBox
            boton = control
            tooltip.SetToolTip(boton, boton.Tag)
        Next

    End Sub

    ''' <summary>
    ''' Creates the fixed local folder when it is missing; CreateDirectory also creates any missing
    ''' parent folders. The returned path ends with a backslash so a file name can be appended
    ''' directly.
    ''' </summary>
    Private Function crear_directorio() As String
        Dim dir_ = "C:\Solvirel_SeleccionPersonal\Consultas_llamadas"
        If Not System.IO.Directory.Exists(dir_) Then

            System.IO.Directory.CreateDirectory(dir_)

        End If

        Return dir_ & "\"
    End Function

    'crear tlp blocknotas
    Public Function crear_tlp_blocknotas() As TableLayoutPanel

        Dim tlp_nuevo_tlp_blocknotas As New TableLayoutPanel

        tlp_nuevo_tlp_blocknotas = crear_tlp(20, 20, "tlp_blocknotas", 0)

        Return tlp_nuevo_tlp_blocknotas

    End Function
    'funciones genericas pasar a solicitud
    Public Function crear_tlp(col As Integer, fila As Integer, nombre As String, scroll_ As Integer) As TableLayoutPanel

        Dim nuevo_tlp As New TableLayoutPanel

        'generales
        nuevo_tlp.Location = New Point(1, 1)
        nuevo_tlp.Name = nombre
        nuevo_tlp.ColumnCount = col
        nuevo_tlp.RowCount = fila
        nuevo_tlp.AutoSize = True
        nuevo_tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        If scroll_ = 1 Then
            nuevo_tlp.AutoScroll = True
        End If

        For i = 0 To nuevo_tlp.ColumnCount - 1
            nuevo_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / col))
        Next

        For j = 0 To nuevo_tlp.RowCount - 1
            nuevo_tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / fila))
        Next
        nuevo_tlp.Dock = DockStyle.Fill

        Return nuevo_tlp

    End Function
    ''' <summary>
    ''' The Tag carries descriptive text. It gets no tooltip, because the tooltip loop at load only
    ''' covers CheckBox controls.
    ''' </summary>
    Public Function crear_groupbox_generico(nombre As String, txt As String, tag As String) As GroupBox
        Dim nuevo_gb As New GroupBox
        nuevo_gb.Name = nombre
        nuevo_gb.Text = txt
        nuevo_gb.Tag = tag
        nuevo_gb.Dock = DockStyle.Fill
        nuevo_gb.FlatStyle = System.Windows.Forms.FlatStyle.System
        Return nuevo_gb

    End Function


    'evento para revisar si existe documento
    Sub ver_documento(ByVal sender As Object, ByVal e As EventArgs)

        Dim preguntas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        'buscamos el empleado
        Dim impr_tb_empleado As New TextBox
        ' Searches the whole form by name. If nothing matches, the blank TextBox created above
        ' stays in place, and its empty text stops the method at the length check.
        For Each control In preguntas.ObtenerControles(Of TextBox)(Me)
            If control.Name = "tb_empleado" Then
                impr_tb_empleado = control
                Exit For
            End If
        Next

        'buscamos el tlp
        Dim impr_tlp_notas As New TableLayoutPanel
        For Each control In preguntas.ObtenerControles(Of TableLayoutPanel)(Me)
            If control.Name = "tlp_blocknotas" Then
                impr_tlp_notas = control
                Exit For
            End If
        Next

        ' Only emptiness is checked here. Text without a parsable id makes Integer.Parse below
        ' throw.
        If impr_tb_empleado.Text.Length = 0 Then
            MsgBox("Empleado no identificado. Proceso cancelado")
            Exit Sub
        End If

        Dim id_empleado = Integer.Parse(preguntas.id_dato(impr_tb_empleado.Text))

        ' Buscar el botón seleccionado y obtener su Tag
        Dim selectedButton = _
            impr_tlp_notas.Controls.OfType(Of RadioButton)().FirstOrDefault(Function(r) r.Checked)

        If IsNothing(selectedButton) Then
            MsgBox("Documento no identificado. Proceso cancelado")
            Exit Sub
        End If

        ' The Tag holds the document-type code, 8 or 47 for the two buttons created at load.
        Dim tipo_documento = CInt(selectedButton.Tag)

        Dim gestor_docs As New GestorDocumental(id_asunto_, _auth_id, id_cliente_, tipo_documento)
        gestor_docs.funcion_ver_documento(id_empleado, tipo_documento)

    End Sub
    ''' <summary>
    ''' Click handler for the upload button. It uses the same employee and document-type lookup as
    ''' ver_documento, refuses type 47, asks the user for a file, uploads it through
    ''' GestorDocumental, and then records the link between employee and upload.
    ''' </summary>
    Sub subir_documento(ByVal sender As Object, ByVal e As EventArgs)

        Dim preguntas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        'buscamos el empleado
        Dim impr_tb_empleado As New TextBox
        For Each control In preguntas.ObtenerControles(Of TextBox)(Me)
            If control.Name = "tb_empleado" Then
                impr_tb_empleado = control
                Exit For
            End If
        Next

        'buscamos el tlp
        Dim impr_tlp_notas As New TableLayoutPanel
        For Each control In preguntas.ObtenerControles(Of TableLayoutPanel)(Me)
            If control.Name = "tlp_blocknotas" Then
                impr_tlp_notas = control
                Exit For
            End If
        Next

        If impr_tb_empleado.Text.Length = 0 Then
            MsgBox("Empleado no identificado. Proceso cancelado")
            Exit Sub
        End If

        Dim id_empleado = Integer.Parse(preguntas.id_dato(impr_tb_empleado.Text))

        ' Buscar el botón seleccionado y obtener su Tag
        Dim selectedButton = _
            impr_tlp_notas.Controls.OfType(Of RadioButton)().FirstOrDefault(Function(r) r.Checked)

        If IsNothing(selectedButton) Then
            MsgBox("Documento no identificado. Proceso cancelado")
            Exit Sub
        End If

        Dim tipo_documento = CInt(selectedButton.Tag)

        ' Type 47 cannot be uploaded from here, because the message says it needs a digital
        ' signature, so only type 8 continues.
        If tipo_documento = 47 Then
            MsgBox("Es necesario la firma digital. Proceso cancelado")
            Exit Sub

        End If

        'le pedimos el documento que quiere subir
        Dim ruta_con_archivo = ""
        ' The Using block disposes the dialog. Cancelling ends the handler before anything is
        ' uploaded.
        Using dialogo As New OpenFileDialog
            If dialogo.ShowDialog() = DialogResult.OK Then
                ruta_con_archivo = dialogo.FileName
            Else
                Exit Sub

            End If

        End Using
        Dim gestor_docs As New GestorDocumental(id_asunto_, _auth_id, id_cliente_, tipo_documento)

        Dim id_upload As Integer = -1
        ' The -1 set on the line above is the "no upload" value checked before the insert further
        ' down.
        id_upload = gestor_docs.subir_documento_solo_uploads(ruta_con_archivo)

        Dim tabla_prov As New DataTable

        ' For a CV the row holds the employee, the upload id, the fixed cv type "personal", the
        ' uploading user and the current time.
        If tipo_documento = 8 Then
            tabla_prov.Columns.Add("id_empleado")
            tabla_prov.Columns.Add("id_upload")
            tabla_prov.Columns.Add("tipo_cv")
            tabla_prov.Columns.Add("id_empleado_creacion")
            tabla_prov.Columns.Add("fh_creacion")

            tabla_prov.Rows.Add(id_empleado, id_upload, "personal", _auth_id, Now())


        ElseIf tipo_documento = 47 Then
            tabla_prov.Columns.Add("id_empleado")
            tabla_prov.Columns.Add("id_upload")
            tabla_prov.Columns.Add("f_caducidad")
            tabla_prov.Columns.Add("id_firma")
            tabla_prov.Columns.Add("fh_firma")

            tabla_prov.Rows.Add(id_empleado, id_upload, "personal", _auth_id, Now())


        End If

        ' The target table is chosen by document type: 8 goes to empleados_uploads_cv.
        Dim tabla = ""
        If tipo_documento = 8 Then
            tabla = "empleados_uploads_cv"
        ElseIf tipo_documento = 47 Then
            tabla = "empleados_uploads_CPD"
        End If

        ' The link row is written only when the upload returned an id other than -1.
        If id_upload <> -1 Then
            preguntas.insert_tabla(tabla_prov, tabla)
        End If


    End Sub

    'tlp nuevo empleado
    Function crear_tlp_nuevo_empleado() As TableLayoutPanel

        Dim preguntas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim nuevo_tlp_nuevo_empleado As New TableLayoutPanel
        nuevo_tlp_nuevo_empleado = crear_tlp(11, 9, "tlp_nuevo_empleado", 1)

        ' crear lb nombre
        Dim impr_lb_nombre As New Label
        impr_lb_nombre = preguntas.nuevo_objeto(4, "lb_nombre", "Nombre", 1)

        ' crear lb apellidos
        Dim impr_lb_apellidos As New Label
        impr_lb_apellidos = preguntas.nuevo_objeto(4, "lb_apellidos", "Apellidos", 1)

        ' crear lb dni x
        Dim impr_lb_dni_x As New Label
        impr_lb_dni_x = preguntas.nuevo_objeto(4, "lb_dni_x", "X", 1)

        ' crear lb dni 
        Dim impr_lb_dni As New Label
        impr_lb_dni = preguntas.nuevo_objeto(4, "lb_dni", "DNI", 1)

        ' crear lb dni letra y final
        Dim impr_lb_dni_letra As New Label
        impr_lb_dni_letra = preguntas.nuevo_objeto(4, "lb_dni_letra", "Letra", 1)

        ' crear lb delegacion
        Dim impr_lb_delegacion As New Label
        impr_lb_delegacion = preguntas.nuevo_objeto(4, "lb_delegacion", "Delegación", 1)

        ' crear lb categoria
        Dim impr_lb_categoria As New Label
        impr_lb_categoria = preguntas.nuevo_objeto(4, "lb_categoria", "Categoria", 1)

        ' crear lb naf
        Dim impr_lb_naf As New Label
        impr_lb_naf = preguntas.nuevo_objeto(4, "lb_naf", "NAF", 1)

        ' crear bt nuevo empleado
        Dim imagen As String = ""
        Dim impr_bt_nuevo_empleado As New Button
        impr_bt_nuevo_empleado.Name = "bt_nuevo_empleado"
        impr_bt_nuevo_empleado.TextAlign = ContentAlignment.TopCenter
        impr_bt_nuevo_empleado.Dock = DockStyle.Fill
        impr_bt_nuevo_empleado.Margin = New Padding(1)
        imagen = "mas1"
        impr_bt_nuevo_empleado.BackgroundImage = My.Resources.ResourceManager.GetObject(imagen)
        impr_bt_nuevo_empleado.BackgroundImageLayout = ImageLayout.Zoom
        impr_bt_nuevo_empleado.TextImageRelation = TextImageRelation.ImageAboveText

        ' crear tb dni x 
        Dim impr_tb_dni_x As New TextBox
        impr_tb_dni_x = preguntas.nuevo_objeto(2, "tb_dni_x", "", 1)

        ' crear tb dni
        Dim impr_tb_dni As New TextBox
        impr_tb_dni = preguntas.nuevo_objeto(2, "tb_dni", "", 1)

        ' crear tb dni letra y final
        Dim impr_tb_dni_letra As New TextBox
        impr_tb_dni_letra = preguntas.nuevo_objeto(2, "tb_dni_letra", "", 1)

        ' crear tb nombre
        Dim impr_tb_nombre As New TextBox
        impr_tb_nombre = preguntas.nuevo_objeto(2, "tb_nombre", "", 1)

        ' crear tb apellidos
        Dim impr_tb_apellidos As New TextBox
        impr_tb_apellidos = preguntas.nuevo_objeto(2, "tb_apellidos", "", 1)

        ' crear tb delegacion
        Dim impr_tb_delegacion As New TextBox
        impr_tb_delegacion = preguntas.nuevo_objeto(2, "tb_delegacion", "", 1)

        ' crear lbx delegacion
        Dim impr_lbx_delegacion As New ListBox
        impr_lbx_delegacion = preguntas.nuevo_objeto(9, "lbx_delegacion", "", 1)

        ' crear tb categoria
        Dim impr_tb_categoria As New TextBox
        impr_tb_categoria = preguntas.nuevo_objeto(2, "tb_categoria", "", 1)

        ' crear lbx categoria
        Dim impr_lbx_categoria As New ListBox
        impr_lbx_categoria = preguntas.nuevo_objeto(9, "lbx_categoria", "", 1)
        ' Only the category list is hidden at creation.
        impr_lbx_categoria.Visible = False

        'recuperamos los puestos para la lista de categorias
        Dim sql_delega = "SELECT LPAD(e.id_puesto, 3, '0') as id, CONCAT(e.puesto, ' {', CONCAT_WS(', ', IFNULL(e.rama,''), IFNULL(e.especialidad,''), IFNULL(e.grupo_categoria,''))," &
            " '}') as cod FROM excel_puestos_solvirel as e ORDER BY cod"
        Dim categoria_ As New List(Of String)
        categoria_ = preguntas.consulta_lista_string(sql_delega)

        Dim recepcion = New Empleado(id_asunto_, _auth_id, categoria_)

        ' crear tb naf
        Dim impr_tb_naf As New TextBox
        impr_tb_naf = preguntas.nuevo_objeto(2, "tb_naf", "", 1)

        nuevo_tlp_nuevo_empleado.Controls.Add(impr_lb_dni_x, 0, 0)
        nuevo_tlp_nuevo_empleado.Controls.Add(impr_lb_dni, 1, 0)
        nuevo_tlp_nuevo_empleado.SetColumnSpan(impr_lb_dni, 3)
        nuevo_tlp_nuevo_empleado.Controls.Add(impr_lb_dni_letra, 4, 0)
        nuevo_tlp_nuevo_empleado.Controls.Add(impr_lb_naf, 5, 0)
        nuevo_tlp_nuevo_empleado.SetColumnSpan(impr_lb_naf, 4)

        nuevo_tlp_nuevo_empleado.Controls.Add(impr_tb_dni_x, 0, 1)
        nuevo_tlp_nuevo_empleado.Controls.Add(impr_tb_dni, 1, 1)
        nuevo_tlp_nuevo_empleado.SetColumnSpan(impr_tb_dni, 3)
        nuevo_tlp_nuevo_empleado.Controls.Add(impr_tb_dni_letra, 4, 1)
        nuevo_tlp_nuevo_empleado.Controls.Add(impr_tb_naf, 5, 1)
        nuevo_tlp_nuevo_empleado.SetColumnSpan(impr_tb_naf, 4)

        nuevo_tlp_nuevo_empleado.Controls.Add(impr_lb_nombre, 0, 2)
        nuevo_tlp_nuevo_empleado.SetColumnSpan(impr_lb_nombre, 3)
        nuevo_tlp_nuevo_empleado.Controls.Add(impr_lb_apellidos, 3, 2)
        nuevo_tlp_nuevo_empleado.SetColumnSpan(impr_lb_apellidos, 6)
        nuevo_tlp_nuevo_empleado.Controls.Add(impr_tb_nombre, 0, 3)
        nuevo_tlp_nuevo_empleado.SetColumnSpan(impr_tb_nombre, 3)
        nuevo_tlp_nuevo_empleado.Controls.Add(impr_tb_apellidos, 3, 3)
        nuevo_tlp_nuevo_empleado.SetColumnSpan(impr_tb_apellidos, 6)

        nuevo_tlp_nuevo_empleado.Controls.Add(impr_lb_categoria, 0, 4)
        nuevo_tlp_nuevo_empleado.SetColumnSpan(impr_lb_categoria, 6)

        nuevo_tlp_nuevo_empleado.Controls.Add(impr_tb_categoria, 0, 5)
        nuevo_tlp_nuevo_empleado.SetColumnSpan(impr_tb_categoria, 6)

        nuevo_tlp_nuevo_empleado.Controls.Add(impr_lbx_categoria, 0, 6)
        nuevo_tlp_nuevo_empleado.SetColumnSpan(impr_lbx_categoria, 6)
        nuevo_tlp_nuevo_empleado.SetRowSpan(impr_lbx_categoria, 3)

        nuevo_tlp_nuevo_empleado.Controls.Add(impr_lb_delegacion, 6, 4)
        nuevo_tlp_nuevo_empleado.SetColumnSpan(impr_lb_delegacion, 3)
        nuevo_tlp_nuevo_empleado.Controls.Add(impr_tb_delegacion, 6, 5)
        nuevo_tlp_nuevo_empleado.SetColumnSpan(impr_tb_delegacion, 3)
        nuevo_tlp_nuevo_empleado.Controls.Add(impr_lbx_delegacion, 6, 6)
        nuevo_tlp_nuevo_empleado.SetColumnSpan(impr_lbx_delegacion, 3)
        nuevo_tlp_nuevo_empleado.SetRowSpan(impr_lbx_delegacion, 3)

        nuevo_tlp_nuevo_empleado.Controls.Add(impr_bt_nuevo_empleado, 9, 0)
        nuevo_tlp_nuevo_empleado.SetColumnSpan(impr_bt_nuevo_empleado, 2)
        nuevo_tlp_nuevo_empleado.SetRowSpan(impr_bt_nuevo_empleado, 9)

        Return nuevo_tlp_nuevo_empleado

    End Function

    'funcion crear nota
    Sub crear_nota(ByVal sender As Object, ByVal e As EventArgs)

        Dim preguntas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim impr_tlp_notas As New TableLayoutPanel

        For Each control In preguntas.ObtenerControles(Of TableLayoutPanel)(Me)
            If control.Name = "tlp_blocknotas" Then
                impr_tlp_notas = control
                Exit For
            End If

        Next

        'guardamos la nota
        Dim nota As String = ""
        Dim impr_tb_blocknotas As New TextBox

        ' Spaces at both ends of the note are trimmed, so a note of only whitespace becomes empty
        ' and is skipped further down.
        For Each control In preguntas.ObtenerControles(Of TextBox)(impr_tlp_notas)
            If control.Name = "tb_blocknotas" Then
                impr_tb_blocknotas = control
                nota = impr_tb_blocknotas.Text
                nota = nota.TrimStart()
                nota = nota.TrimEnd()
                Exit For
            End If

        Next

        ' Textbox empleado
        Dim impr_tb_empleado As New TextBox
        For Each control In preguntas.ObtenerControles(Of TextBox)(impr_tlp_notas)
            If control.Name = "tb_empleado" Then
                impr_tb_empleado = control
                Exit For
            End If
        Next

        ' The employee text must contain "(" before id_dato is asked for the id. Otherwise the
        ' save stops with a message.
        If impr_tb_empleado.TextLength = 0 Or Not impr_tb_empleado.Text.Contains("(") Then
            MsgBox("Empleado no identificado. Proceso cancelado")
            Exit Sub
        End If

        Dim id_empleado = Integer.Parse(preguntas.id_dato(impr_tb_empleado.Text))

        'recuperamos la fecha
        Dim impr_dtp_fecha As New DateTimePicker

        For Each control In preguntas.ObtenerControles(Of DateTimePicker)(impr_tlp_notas)
            If control.Name = "dtp_fecha" Then
                impr_dtp_fecha = control
                Exit For
            End If

        Next

        ' The date is stored as short-date text in the current culture's format; the time part is
        ' dropped.
        Dim f_nota = impr_dtp_fecha.Value.ToShortDateString

        'creamos la tabla y la añadimos la información
        Dim tabla_cptcn_bloknotas As DataTable = New DataTable
        tabla_cptcn_bloknotas.Columns.Add("cod_empleado")
        tabla_cptcn_bloknotas.Columns.Add("nota")
        tabla_cptcn_bloknotas.Columns.Add("f_nota")
        tabla_cptcn_bloknotas.Columns.Add("e_crear")
        tabla_cptcn_bloknotas.Columns.Add("f_crear")

        ' The row is built before the empty check, but an empty note exits before the insert, so
        ' nothing is written to the database.
        tabla_cptcn_bloknotas.Rows.Add(id_empleado, nota, f_nota, _auth_id, Now())
        If nota.Length = 0 Then
            Exit Sub

        End If

        preguntas.insert_tabla(tabla_cptcn_bloknotas, "cptcn_blocknotas")
        ' The note box is cleared only after a successful insert call, so a skipped empty note
        ' leaves the box as it was.
        impr_tb_blocknotas.ResetText()
    End Sub

    'evento para
    Private Sub evento_actualizar_historico_notas(ByVal sender As Object, ByVal e As EventArgs)
        Dim preguntas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        ' Identificar si el evento fue activado por el textbox o el botón
        Dim boton As New Button
        Dim textbox As New TextBox
        ' The sender is sorted into a Button or a TextBox variable; nothing after this reads
        ' either of them.
        If TypeOf sender Is Button Then
            boton = sender
        ElseIf TypeOf sender Is TextBox Then
            textbox = sender
        End If

        Dim impr_tlp_blocknotas As New TableLayoutPanel
        For Each control In preguntas.ObtenerControles(Of TableLayoutPanel)(Me)
            If control.Name = "tlp_blocknotas" Then
                impr_tlp_blocknotas = control
                Exit For
            End If

        Next
        ' 1- Comprobamos si existe el gb_historico_notas
        Dim impr_gb_historico_notas As New GroupBox
        For Each control In preguntas.ObtenerControles(Of GroupBox)(impr_tlp_blocknotas)
            If control.Name = "gb_historico_notas" Then
                impr_gb_historico_notas = control
                Exit For
            End If
        Next

        ' 2- Comprobaremos si existe un impr_tlp_historico_notas, 
        ' Si existe, lo realizaremos, añadiremos los controles

        Dim impr_tlp_historico_notas As New TableLayoutPanel
        ' The old panel is removed before the new one is built. When crear_tlp_historico_notas
        ' returns Nothing, whether for no employee or no notes, the box is left without a history
        ' panel.
        For Each control In preguntas.ObtenerControles(Of TableLayoutPanel)(impr_gb_historico_notas)
            If control.Name = "tlp_historico_notas" Then
                impr_tlp_historico_notas = control

                ' Si hay algo en la impr_tlp_historico_notas, se borra
                If Not IsNothing(impr_tlp_historico_notas) Then
                    impr_gb_historico_notas.Controls.Remove(impr_tlp_historico_notas)
                End If
                Exit For
            End If
        Next

        'creamos el tlp y lo añadimos al gb
        impr_tlp_historico_notas = crear_tlp_historico_notas()
        impr_gb_historico_notas.Controls.Add(impr_tlp_historico_notas)

    End Sub

    ''' <summary>
    ''' Builds the history grid for the employee in tb_empleado. It returns Nothing when the box is
    ''' empty, has no "(" or the employee has no notes.
    ''' </summary>
    Function crear_tlp_historico_notas() As TableLayoutPanel
        Dim preguntas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim nuevo_tlp_historico_notas As New TableLayoutPanel
        Dim impr_tlp_blocknotas As New TableLayoutPanel
        For Each control In preguntas.ObtenerControles(Of TableLayoutPanel)(Me)
            If control.Name = "tlp_blocknotas" Then
                impr_tlp_blocknotas = control
                Exit For
            End If

        Next

        ' Textbox empleado
        Dim impr_tb_empleado As New TextBox
        For Each control In preguntas.ObtenerControles(Of TextBox)(impr_tlp_blocknotas)
            If control.Name = "tb_empleado" Then
                impr_tb_empleado = control
                Exit For
            End If
        Next

        'si el empleado no existe salimos sin crear el tlp
        If impr_tb_empleado.TextLength = 0 Or Not impr_tb_empleado.Text.Contains("(") Then
            nuevo_tlp_historico_notas = Nothing
            Return nuevo_tlp_historico_notas
        End If

        Dim id_empleado = Integer.Parse(preguntas.id_dato(impr_tb_empleado.Text))
        ' Hacemos la consulta en la tabla blocknotas, traemos todos los registros
        Dim sql = "SELECT f_nota, nota FROM cptcn_blocknotas WHERE e_crear = " & CInt(_auth_id) & " AND cod_empleado = " & id_empleado & " ORDER BY f_nota DESC, id_blocknotas DESC;"

        Dim tabla_blocknotas = New DataTable
        tabla_blocknotas = preguntas.consulta_datatable(sql)

        Dim numero_minimo_filas_historicos_notas = 10

        ' The grid always has at least 10 rows, so a few notes do not stretch to fill the box. For
        ' example, 3 notes give 10 rows with 7 left empty, and 15 notes give 16 rows.
        If tabla_blocknotas.Rows.Count > 10 Then
            numero_minimo_filas_historicos_notas = tabla_blocknotas.Rows.Count + 1
        ElseIf tabla_blocknotas.Rows.Count = 0 Then
            nuevo_tlp_historico_notas = Nothing
            Return nuevo_tlp_historico_notas
        End If
        'Creamos el nuevo tlp para incrustar en el gb_historico_notas
        nuevo_tlp_historico_notas = crear_tlp(2, numero_minimo_filas_historicos_notas, "tlp_historico_notas", 1)
        ' The equal percent columns from crear_tlp are replaced: column 0, for the date, gets a
        ' fixed 100 pixels, and column 1, for the note, takes the rest.
        nuevo_tlp_historico_notas.ColumnStyles.Clear()
        ' Ajustar la primera columna como fija y el resto flexibles
        For i As Integer = 0 To nuevo_tlp_historico_notas.ColumnCount - 1
            If i = 0 Then
                nuevo_tlp_historico_notas.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 100))
            Else
                nuevo_tlp_historico_notas.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1))
            End If
        Next


        ' Rellenamos el impr_tlp_historico_notas con los datos traidos desde la base de datos 
        Dim indice_fila = -1
        For Each fila_modificar In tabla_blocknotas.Rows
            ' IndexOf gives the row's position in the query result, so notes fill grid rows 0 to
            ' n-1 with the newest at the top.
            indice_fila = tabla_blocknotas.Rows.IndexOf(fila_modificar)
            'Creamos un control textbox para la fecha y lo configuramos
            Dim tb_f_nota As New TextBox
            ' Every date box gets the same Name, "tb_f_nota", and every note box the same
            ' "tb_nota", so a lookup by name here finds only the first match.
            tb_f_nota = preguntas.nuevo_objeto(2, "tb_f_nota", fila_modificar("f_nota"), 0)
            tb_f_nota.ReadOnly = True
            'Creamos un control textbox para la nota y lo configuramos
            Dim tb_nota As New TextBox
            tb_nota = preguntas.nuevo_objeto(2, "tb_nota", fila_modificar("nota"), 0)
            tb_nota.TextAlign = HorizontalAlignment.Left
            tb_nota.Multiline = True
            tb_nota.ScrollBars = ScrollBars.Both
            tb_nota.ReadOnly = True
            'añadimos los controles al impr_tlp_historico_notas
            nuevo_tlp_historico_notas.Controls.Add(tb_f_nota, 0, indice_fila)
            nuevo_tlp_historico_notas.Controls.Add(tb_nota, 1, indice_fila)
        Next

        Return nuevo_tlp_historico_notas
    End Function

End Class
