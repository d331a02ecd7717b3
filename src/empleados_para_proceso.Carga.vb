' Gives a Windows Forms screen for finding an employee and adding them to the selection process
' shown in the parent form's active tab. On load it works out the process id from that tab's name
' and wires label, button and search-box handlers. A background worker fills the search list with
' the employee records it loads, then hooks the autocomplete handlers on the UI thread. Selecting
' an employee loads three tables into labels and two grids; label text changes then colour the
' panels and may block the add button. Adding an employee first re-reads the user's permissions
' and checks the search text before creating the node.
Imports MySqlConnector
Imports System.ComponentModel
Imports System.IO


Partial Public Class empleados_para_proceso
    Inherits System.Windows.Forms.Form


    ' EVENTOS -------------------------------------------------------------------------
    Private Sub empleados_para_proceso_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '...comprobación de permisos del usuario cca inicio
        Dim cca As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        tb_buscar_empleado.Focus()

        ' The worker starts before the handlers below are attached, so the search box has no
        ' autocomplete behaviour until DoWork finishes and its Invoke block runs.
        BackgroundWorker_empleados.RunWorkerAsync()

        '...correcto funcionamiento cuando se usa un tabcontrol
        '...recuperación del tabcontrol del padre
        Dim spc_gestion_principal As New SplitContainer
        ' The loop keeps the first SplitContainer named "spc_gestion_principal" in the calling
        ' form; if none matches, the fresh empty SplitContainer made above is what gets passed on.
        For Each nombre_cca As Control In cca.ObtenerControles(Of SplitContainer)(formllamador)
            If nombre_cca.Name = "spc_gestion_principal" Then
                spc_gestion_principal = nombre_cca
                Exit For
            End If
        Next

        '...captura del tabpage activo del tabcontrol del padre
        Dim tabcontrol_inicio As New TabControl
        tabcontrol_inicio = cca.seleccionar_tcinicio(spc_gestion_principal)
        Dim tabpage_activo As New TabPage
        tabpage_activo = cca.seleccionar_tabpage_activo(tabcontrol_inicio)
        ' The process id is the active tab name up to the first "#", so "14#Selección" gives "14";
        ' a name without "#" is used whole. It must be set here because the subcapitulo button's
        ' Tag query below embeds it.
        id_proceso_seleccion = tabpage_activo.Name.Split("#")(0)

        ' These labels are cleared before their TextChanged handlers are attached, so clearing
        ' them here fires no handler.
        lb_triple_a.Text = ""
        lb_motivo_no_contratar.Text = ""
        ' lb_triple_a and lb_motivo_no_contratar share one handler that can block adding;
        ' lb_f_incidencia only warns and recolours its panel.
        AddHandler lb_triple_a.TextChanged, AddressOf bloquear_incorporacion_a_listado
        AddHandler lb_f_incidencia.TextChanged, AddressOf aviso_de_incidencia_sin_bloquear
        AddHandler lb_motivo_no_contratar.TextChanged, AddressOf bloquear_incorporacion_a_listado
        AddHandler lb_categoria.TextChanged, AddressOf lb_textchanged

        Dim crearNodoconlabel As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        ' Every observation button gets the same wheel and click handlers from one shared
        ' ConsultasCaptador instance.
        AddHandler bt_estructura_observ.MouseWheel, AddressOf crearNodoconlabel.Button1_MouseWheel
        AddHandler bt_capitulo_turno_observ.MouseWheel, AddressOf crearNodoconlabel.Button1_MouseWheel

        '...añade texto del tag a los botones auxiliares de la gestión
        bt_subcapitulo_observ.Tag = "SELECT id_subcapitulo as id, cod_subcapitulo as cod FROM cptcn_subcapitulos WHERE f_eliminar IS NULL AND id_proceso_seleccion = " & id_proceso_seleccion

        AddHandler bt_subcapitulo_observ.MouseWheel, AddressOf crearNodoconlabel.Button1_MouseWheel
        AddHandler bt_categoria_observ.MouseWheel, AddressOf crearNodoconlabel.Button1_MouseWheel
        AddHandler bt_turno_observ.MouseWheel, AddressOf crearNodoconlabel.Button1_MouseWheel

        '...selección de los botones principales del listado
        AddHandler bt_estructura_observ.MouseClick, AddressOf crearNodoconlabel.seleccionar_boton
        AddHandler bt_capitulo_turno_observ.MouseClick, AddressOf crearNodoconlabel.seleccionar_boton
        AddHandler bt_subcapitulo_observ.MouseClick, AddressOf crearNodoconlabel.seleccionar_boton
        AddHandler bt_categoria_observ.MouseClick, AddressOf crearNodoconlabel.seleccionar_boton
        AddHandler bt_turno_observ.MouseClick, AddressOf crearNodoconlabel.seleccionar_boton

        '...control de botones de la consulta a la b.d.
        AddHandler bt_confirmado.Click, AddressOf botones_listado
        AddHandler bt_pendiente.Click, AddressOf botones_listado
        AddHandler bt_zona.Click, AddressOf botones_listado
        AddHandler bt_inicio.Click, AddressOf botones_listado
        AddHandler bt_fin.Click, AddressOf botones_listado
        AddHandler bt_incorporado.Click, AddressOf botones_listado

    End Sub
    Private Function crear_directorio(ByVal ruta As String) As String
        If Not IO.Directory.Exists(ruta) Then
            IO.Directory.CreateDirectory(ruta)
        End If
        ' The returned path always ends in a backslash, so callers can append a file name
        ' directly; the folder exists once this returns.
        Return ruta & "\"
    End Function
    Private Sub Cargar_empleados_worker_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker_empleados.DoWork

        '...cargar el autocompletar con todas la personas dadas de baja de la b.d. en caso de cliente
        Dim cargar_empleados As New Empleado(id_asunto_, _auth_id, todos_datos)
        Dim recuperar_datos_de_dato As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        todosEmpleados = cargar_empleados.getEmpleados_bajasdefinitivas("1")

        ' DoWork runs off the UI thread, so the handlers are attached through Invoke on the form's
        ' thread.
        Me.Invoke(New MethodInvoker(Sub()
                                        AddHandler tb_buscar_empleado.TextChanged, AddressOf cargar_empleados.tb_TextChanged
                                        AddHandler tb_buscar_empleado.TextChanged, AddressOf limpiar
                                        AddHandler tb_buscar_empleado.Click, AddressOf cargar_empleados.input_Click
                                        AddHandler tb_buscar_empleado.GotFocus, AddressOf cargar_empleados.input_Click
                                        AddHandler lbx_buscar_empleado.KeyUp, AddressOf cargar_empleados.lista_autocomplete_KeyUp
                                    End Sub))

    End Sub
    Private Sub bt_seleccionar_empleado_Click(sender As Object, e As EventArgs) Handles bt_seleccionar_empleado.Click

        Dim recuperar_datos_de_dato As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' The database id is resolved from the search box text before anything on the form is
        ' cleared.
        Dim id_dato_crear_nodo As String = recuperar_datos_de_dato.id_dato(tb_buscar_empleado.Text)

        Dim dt_empleado As New DataTable
        Dim dt_empleado_proceso As New DataTable
        Dim dt_llamadas As New DataTable

        limpiar()

        ' Enabled here, before the labels are filled, so the TextChanged handlers set off by the
        ' fills below can still disable it.
        bt_añadir_a_listado.Enabled = True

        dt_empleado = datos_empleado(id_dato_crear_nodo)
        dt_empleado_proceso = datos_empleado_procesos(id_dato_crear_nodo)
        dt_llamadas = datos_empleado_llamadas(id_dato_crear_nodo)


        ' Labels are filled only when exactly one row comes back; any other count leaves them as
        ' limpiar left them. A DBNull column leaves its label untouched.
        If dt_empleado.Rows.Count = 1 Then
            For Each fila_u_c In dt_empleado.Rows
                If Not IsDBNull(fila_u_c("f_incidencia")) Then lb_f_incidencia.Text = fila_u_c("f_incidencia")
                If Not IsDBNull(fila_u_c("centro_trabajo")) Then lb_centro_trabajo.Text = fila_u_c("centro_trabajo")
                If Not IsDBNull(fila_u_c("abierta_por")) Then lb_abierta_por.Text = fila_u_c("abierta_por")
                If Not IsDBNull(fila_u_c("cuenta_inc")) Then lb_cuenta_incidencias.Text = fila_u_c("cuenta_inc")
                If Not IsDBNull(fila_u_c("categoria")) Then lb_categoria.Text = fila_u_c("categoria")
                If Not IsDBNull(fila_u_c("id_contrato")) Then lb_codigo_u_contrato.Text = fila_u_c("id_contrato")
                If Not IsDBNull(fila_u_c("f_alta")) Then lb_inicio_u_contrato.Text = fila_u_c("f_alta")
                If Not IsDBNull(fila_u_c("f_baja")) Then lb_fin_u_contrato.Text = fila_u_c("f_baja")
                If Not IsDBNull(fila_u_c("estado_empleado")) Then lb_estado.Text = fila_u_c("estado_empleado")
                If Not IsDBNull(fila_u_c("f_ult_puntuacion")) Then lb_f_ultima_puntuacion.Text = fila_u_c("f_ult_puntuacion")
                If Not IsDBNull(fila_u_c("punt_media")) Then lb_punt_media.Text = fila_u_c("punt_media")
                If Not IsDBNull(fila_u_c("punt_maxima")) Then lb_punt_maxima.Text = fila_u_c("punt_maxima")
                If Not IsDBNull(fila_u_c("punt_minima")) Then lb_punt_minima.Text = fila_u_c("punt_minima")
                If Not IsDBNull(fila_u_c("puntuacion")) Then lb_ultima_puntuacion.Text = fila_u_c("puntuacion")
                If Not IsDBNull(fila_u_c("puntuador")) Then lb_ultimo_puntuador.Text = fila_u_c("puntuador")
                If Not IsDBNull(fila_u_c("cuenta")) Then lb_cuenta.Text = fila_u_c("cuenta")
                If Not IsDBNull(fila_u_c("asunto")) Then lb_ultimo_asunto.Text = fila_u_c("asunto")
                If Not IsDBNull(fila_u_c("centro_cotizacion")) Then lb_centro_cotizacion_u_c.Text = fila_u_c("centro_cotizacion")
            Next
        End If

        ' Each grid is formatted before its BindingSource is attached: 1 for processes, 2 for
        ' calls.
        formato_dtg(1, dtg_procesos_seleccion)

        Dim bs_tn As New BindingSource
        bs_tn.DataSource = dt_empleado_proceso
        dtg_procesos_seleccion.DataSource = bs_tn

        formato_dtg(2, dtg_llamadas)

        Dim bs_llamadas As New BindingSource
        bs_llamadas.DataSource = dt_llamadas
        dtg_llamadas.DataSource = bs_llamadas

    End Sub

    Private Sub bt_limpiar_datos_Click(sender As Object, e As EventArgs) Handles bt_limpiar_datos.Click
        limpiar()
    End Sub
    Private Sub bt_añadir_a_listado_Click(sender As Object, e As EventArgs) Handles bt_añadir_a_listado.Click

        Dim crear_y_localizar_nodo As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim contenido As String = "Generar estructura"
        Dim pi As New Panel_Inicio

        '...comprobación de permisos
        _permisos_cptcn = pi.recuperar_permisos_cptcn(_auth_id)
        ' Permissions are reloaded on every click, so a change made since the form opened takes
        ' effect here. "Generar estructura" must be among them.
        If Not _permisos_cptcn.Contains(contenido) Then
            MsgBox("No tiene acceso a " & contenido)
            Exit Sub
        End If

        '...campos del proceso
        If tb_buscar_empleado.Text.Length = 0 Then
            MsgBox("No hay datos para añadir al proceso de selección")
            Exit Sub
        End If

        ' The node name is the text between the first and second ")". For example "(12) Nombre"
        ' gives " Nombre" with its leading space. Text without a ")" is rejected first.
        If Not tb_buscar_empleado.Text.Contains(")") Then
            MsgBox("No hay datos para añadir al proceso de selección")
            Exit Sub
        End If
        Dim nombre_nodo As String = tb_buscar_empleado.Text.Split(")")(1)
        Dim id_dato_crear_nodo As String = crear_y_localizar_nodo.id_dato(tb_buscar_empleado.Text)

        ' Stops unless the id resolved from the text is numeric, so free text with a ")" but no
        ' matching record is turned away.
        If Not IsNumeric(id_dato_crear_nodo) Then
            MsgBox("No hay datos para añadir al proceso de selección")
            Exit Sub
        End If

        '...llamada con los permisos del usuario
        Dim cca As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        With crear_y_localizar_nodo
            ' The variables are renamed on the SeleccionPersonal instance built just above, before
            ' añadir_nodo_empleado runs, with the form's ParentForm as the target.
            cca.renombrar_variables(nombre_nodo, id_dato_crear_nodo, Me.ParentForm)
            cca.añadir_nodo_empleado()

        End With

    End Sub
    ''' <summary>
    ''' Used for both blocking labels. Non-empty text disables adding and turns the parent red; a
    ''' Tag above 0 overrides that with orange and re-enables adding. For example, text "Sí" with
    ''' Tag 2 leaves the button enabled on an orange panel.
    ''' </summary>
    Private Sub bloquear_incorporacion_a_listado(sender As Object, e As EventArgs)

        Dim solicitar_baja As New Label
        ' The sender is taken as a Label, so this handler can only be attached to Label controls.
        solicitar_baja = sender

        If solicitar_baja.Text.Length <> 0 Then
            bt_añadir_a_listado.Enabled = False
            solicitar_baja.Parent.BackColor = Color.Red
            If solicitar_baja.Tag > 0 Then
                bt_añadir_a_listado.Enabled = True
                solicitar_baja.Parent.BackColor = Color.Orange
            End If
        Else
            bt_añadir_a_listado.Enabled = True
            ' Empty text undoes both the block and the colour, which happens when a label is
            ' cleared.
            solicitar_baja.Parent.BackColor = SystemColors.Control
        End If

    End Sub
    ''' <summary>
    ''' Shows a message and colours the panel khaki each time the incident date gets text, but never
    ''' changes the add button.
    ''' </summary>
    Private Sub aviso_de_incidencia_sin_bloquear(sender As Object, e As EventArgs)

        Dim incidencia As New Label
        incidencia = sender
        If incidencia.Text.Length <> 0 Then
            MsgBox("El empleado tiene incidencias, consulta si procede su inclusión en el listado")
            incidencia.Parent.BackColor = Color.Khaki
        Else
            incidencia.Parent.BackColor = SystemColors.Control
        End If

    End Sub

End Class
