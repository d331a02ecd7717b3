' Records and reviews employee incidents in a Windows form. On load it checks permission strings,
' wires the grid handlers and starts a background worker. The worker loads the employee,
' delegation, client and workplace lists and, on the UI thread, attaches one Empleado helper per
' autocomplete box. Choosing an employee fills the detail boxes through datos_empleado and binds
' that employee's incidents; double-clicking a grid row loads one incident back into the form.
' Saving writes cptcn_incidencias and, when asked, upserts the A/AA/AAA rating and the
' permanent-leave record, and lifting closes an incident. Every database call builds a fresh
' ConsultasCaptador from id_asunto_, _auth_id and id_cliente_.
Imports SeleccionPersonal.ConsultasCaptador
Imports SeleccionPersonal.ModuloConexiones
Imports SeleccionPersonal.ModuloGeneral

Public Class Incidencias

    Public _auth_id As String
    Public id_acceso As Integer
    Public _permisos As ArrayList
    Public _permisos_cptcn As ArrayList
    Public _ruta_alta As String = ""
    Public asunto_ As String
    Public id_asunto_ As Integer
    Public cliente_ As String
    Public id_cliente_ As Integer
    Dim list_cc As New List(Of String)
    Dim categoria_doraemon As Integer = -1
    Public todosEmpleados As List(Of String)
    ''' <summary>
    ''' Holds only the list from the most recent worker query; each Empleado helper gets the value
    ''' the field holds when that helper is constructed.
    ''' </summary>
    Public todos_datos As List(Of String)
    Public todos_puestos As List(Of String)


    ''' <summary>
    ''' id_asunto_ is not set here, so it stays 0 unless a caller assigns the public field before
    ''' the form loads.
    ''' </summary>
    Public Sub New(asunto As String, _auth_id As String, id_cliente As String, permisos_cptcn As ArrayList)

        ' Cette procédure est requise par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.asunto_ = asunto
        Me._auth_id = _auth_id
        ' CInt throws on a non-numeric client id, so a bad value fails while the form is being
        ' built, before Load runs.
        Me.id_cliente_ = CInt(id_cliente)
        Me._permisos_cptcn = permisos_cptcn


    End Sub

    ''' <summary>
    ''' Sets no fields; the ids, the auth id and the permission list keep their defaults unless
    ''' assigned through the public fields.
    ''' </summary>
    Public Sub New()

        ' Cette procédure est requise par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

    Private Sub Incidencias_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        tb_buscar_empleado.Focus()


        ' RunWorkerAsync returns at once. Autocomplete handlers are attached later from the
        ' worker, so text typed before a box's Invoke block runs gets no suggestions.
        BackgroundWorker_empleados.RunWorkerAsync()
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        AddHandler Me.bt_causa_bajadefinitiva.MouseWheel, AddressOf consultas.Button1_MouseWheel


        '''formateamos el data_grid
        formato_dtg(1, dtg_incidencias)


        ' All three buttons start disabled so that only the permission checks below can enable
        ' them. For example, a list with only "Generar_incidencias" enables the add button and
        ' leaves both listing buttons off.
        bt_añadir_incidencia.Enabled = False
        bt_todas_incidencias.Enabled = False
        bt_limpiar_incidencias.Enabled = False

        Dim _permiso As String = "Tabla_incidencias"
        ' ArrayList.Contains compares with Equals, so the permission text must match exactly,
        ' including case. Without it the grid keeps its designer visibility.
        If _permisos_cptcn.Contains(_permiso) Then
            dtg_incidencias.Visible = True
            bt_todas_incidencias.Enabled = True
            bt_limpiar_incidencias.Enabled = True
        End If

        _permiso = "Generar_incidencias"

        If _permisos_cptcn.Contains(_permiso) Then
            bt_añadir_incidencia.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' Creates the folder only when it is missing and always returns the path with a trailing
    ''' backslash, e.g. "C:\altas" becomes "C:\altas\".
    ''' </summary>
    Private Function crear_directorio(ruta As String) As String
        If System.IO.Directory.Exists(ruta) = False Then
            System.IO.Directory.CreateDirectory(ruta)

        End If
        '''devolvemos ruta creada
        Return ruta & "\"

    End Function

    ''' <summary>
    ''' Runs on a worker thread. The four queries run here, and every change to controls is pushed
    ''' to the UI thread through Me.Invoke, because WinForms controls may only be touched on the
    ''' thread that created them.
    ''' </summary>
    Private Sub Cargar_empleados_worker_DoWork(sender As Object, e As ComponentModel.DoWorkEventArgs) Handles BackgroundWorker_empleados.DoWork

        '''asignas el evento appkeydonw al cuadro texto de buscar empleado

        Dim buscador_empleados = New Empleado(id_asunto_, _auth_id, todos_datos)
        ' One ConsultasCaptador serves all three list queries below.
        Dim consultas = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Me.todosEmpleados = buscador_empleados.getEmpleados()


        '''buscar empleados
        Me.Invoke(New MethodInvoker(Sub()
                                        AddHandler tb_buscar_empleado.TextChanged, AddressOf buscador_empleados.tb_TextChanged
                                        AddHandler tb_buscar_empleado.Click, AddressOf buscador_empleados.input_Click
                                        AddHandler tb_buscar_empleado.GotFocus, AddressOf buscador_empleados.input_Click
                                        AddHandler lbx_buscar_empleado.KeyUp, AddressOf buscador_empleados.lista_autocomplete_KeyUp


                                        '''abierta por
                                        AddHandler tb_abierta_por.TextChanged, AddressOf buscador_empleados.tb_TextChanged
                                        AddHandler tb_abierta_por.Click, AddressOf buscador_empleados.input_Click
                                        AddHandler tb_abierta_por.GotFocus, AddressOf buscador_empleados.input_Click
                                        AddHandler lbx_abierta_por.KeyUp, AddressOf buscador_empleados.lista_autocomplete_KeyUp

                                        AddHandler tb_levantar.TextChanged, AddressOf buscador_empleados.tb_TextChanged
                                        AddHandler tb_levantar.Click, AddressOf buscador_empleados.input_Click
                                        AddHandler tb_levantar.GotFocus, AddressOf buscador_empleados.input_Click
                                        AddHandler lbx_levantar.KeyUp, AddressOf buscador_empleados.lista_autocomplete_KeyUp
                                    End Sub))

        '''consulta y carga de centros incidencia
        Dim _consulta9 = "SELECT d.id_delegacion as id, d.delegacion as cod FROM delegaciones as d WHERE not d.id_empresa = 2 and d.cod_tipo = 'Delegacion'"
        Me.todos_datos = consultas.consulta_lista_string(_consulta9)

        Dim dat As New Empleado(id_asunto_, _auth_id, todos_datos)


        Me.Invoke(New MethodInvoker(Sub()
                                        AddHandler tb_centro_incidencia.TextChanged, AddressOf dat.tb_TextChanged
                                        AddHandler tb_centro_incidencia.Click, AddressOf dat.input_Click
                                        AddHandler tb_centro_incidencia.GotFocus, AddressOf dat.input_Click
                                        AddHandler lbx_centro_incidencia.KeyUp, AddressOf dat.lista_autocomplete_KeyUp
                                    End Sub))

        '''consulto y cargo los clientes
        _consulta9 = "SELECT c.id_cliente as id, c.cliente as cod FROM clientes as c"
        Me.todos_datos = consultas.consulta_lista_string(_consulta9)

        Dim dat1 As New Empleado(id_asunto_, _auth_id, todos_datos)

        Me.Invoke(New MethodInvoker(Sub()
                                        AddHandler tb_cliente.TextChanged, AddressOf dat1.tb_TextChanged
                                        AddHandler tb_cliente.Click, AddressOf dat1.input_Click
                                        AddHandler tb_cliente.GotFocus, AddressOf dat1.input_Click
                                        AddHandler lbx_cliente.KeyUp, AddressOf dat1.lista_autocomplete_KeyUp
                                    End Sub))


        ' Only workplaces of companies 100 and 110 are offered.
        _consulta9 = "SELECT c.id_centro_trabajo as id, c.centro_trabajo as cod FROM centros_trabajo as c WHERE c.cod_empresa IN (100,110)"
        Me.todos_datos = consultas.consulta_lista_string(_consulta9)

        Dim dat2 As New Empleado(id_asunto_, _auth_id, todos_datos)

        Me.Invoke(New MethodInvoker(Sub()
                                        AddHandler tb_centro_trabajo.TextChanged, AddressOf dat2.tb_TextChanged
                                        AddHandler tb_centro_trabajo.Click, AddressOf dat2.input_Click
                                        AddHandler tb_centro_trabajo.GotFocus, AddressOf dat2.input_Click
                                        AddHandler lbx_centro_trabajo.KeyUp, AddressOf dat2.lista_autocomplete_KeyUp
                                    End Sub))

    End Sub

    Private Sub bt_seleccionar_empleado_Click(sender As Object, e As EventArgs) Handles bt_seleccionar_empleado.Click
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' Both parentheses are required; plain text without a bracketed code does nothing.
        If tb_buscar_empleado.Text.Contains("(") And tb_buscar_empleado.Text.Contains(")") Then


            ' Leading zeros are stripped from the extracted code, e.g. "000123" becomes "123". A
            ' code of only zeros becomes "", which valor_numerico_sql turns into NULL, so no
            ' employee matches.
            Dim cod_empleado As String = consultas.id_dato(tb_buscar_empleado.Text).TrimStart(New Char() {"0"c})




            ' The code is taken before limpiar, because limpiar empties tb_buscar_empleado.
            limpiar()

            Dim resulta_busqueda As Integer = datos_empleado(cod_empleado)

            ' The grid is rebound only when exactly one employee row was found; otherwise the form
            ' stays cleared and the grid keeps its previous rows.
            If resulta_busqueda = 1 Then

                Dim bindingsource2 As New BindingSource()
                bindingsource2.DataSource = actualizar_tabla_incidencias(cod_empleado)

                Me.dtg_incidencias.DataSource = bindingsource2

            End If
        Else

        End If
    End Sub



    ''' <summary>
    ''' Resets the incident and employee fields and sets the date to now. The lift box and lift date
    ''' are left as they are.
    ''' </summary>
    Private Sub limpiar()
        tb_dni.ResetText()
        tb_buscar_empleado.ResetText()
        tb_categoria.ResetText()
        tb_estado.ResetText()
        tb_delegacion.ResetText()

        tb_abierta_por.ResetText()
        tb_titulo.ResetText()
        tb_centro_incidencia.ResetText()
        tb_incidencia.ResetText()
        tb_cliente.ResetText()
        tb_centro_trabajo.ResetText()

        dtp_f_incidencia.Value = Now()
        ck_no_contratar.Checked = False

        Dim rbt As New RadioButton
        ' Rating buttons end up unchecked and disabled; only a double-click on the group enables
        ' them again.
        For Each ctrl As Control In gb_tripleA.Controls
            If TypeOf ctrl Is RadioButton Then
                rbt = CType(ctrl, RadioButton)
                rbt.Checked = False
                rbt.Enabled = False
            End If
        Next

    End Sub

    Private Sub bt_empleado_sin_codigo_Click(sender As Object, e As EventArgs) Handles bt_empleado_sin_codigo.Click

        limpiar()



    End Sub

    Private Sub gb_tripleA_DoubleClick(sender As Object, e As EventArgs) Handles gb_tripleA.DoubleClick
        Dim _origen As New GroupBox
        _origen = CType(sender, GroupBox)


        Dim rbt As New RadioButton

        ' "(000123) " is nine characters, so the text must hold at least one character beyond a
        ' padded code before the ratings can be changed.
        If tb_buscar_empleado.Text.Length > 9 Then

            For Each ctrl As Control In _origen.Controls
                If TypeOf ctrl Is RadioButton Then
                    rbt = CType(ctrl, RadioButton)
                    rbt.Enabled = True
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Saves a rating as soon as a button is clicked. Text outside "A", "AA" and "AAA" leaves
    ''' id_triple_a at 0.
    ''' </summary>
    Private Sub rbutton_clic(sender As RadioButton, e As EventArgs)

        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim rbutton_objeto As New RadioButton

        rbutton_objeto = sender

        Dim codigo_triple_a As String = ""

        Dim _grupo As New GroupBox
        _grupo = CType(rbutton_objeto.Parent, GroupBox)


        Dim id_triple_a As Integer
        Select Case rbutton_objeto.Text
            Case "A"
                id_triple_a = 1
            Case "AA"
                id_triple_a = 2
            Case "AAA"
                id_triple_a = 3

        End Select


        Dim cod_empleado As String = consulta.id_dato(tb_buscar_empleado.Text)

        Dim tb_empleado As New DataTable
        tb_empleado.Columns.Add("cod_empleado")
        tb_empleado.Columns.Add("id_triple_a")
        tb_empleado.Columns.Add("e_crear")
        tb_empleado.Columns.Add("f_crear")


        tb_empleado.Rows.Add(cod_empleado, id_triple_a, _auth_id, Now())
        ' Looks up the employee's active rating row (f_eliminar IS NULL). If none is found it
        ' inserts one; otherwise it passes the found id to update_insert_select_tabla.
        codigo_triple_a = consulta.consulta_string("SELECT id_incidencia_AAA FROM cptcn_incidencias_triple_AAA WHERE f_eliminar IS NULL AND cod_empleado = " & valor_numerico_sql(cod_empleado), "id_incidencia_AAA")
        'existe y tiene alguna triple A
        If IsDBNull(codigo_triple_a) Or codigo_triple_a = "" Then
            'no existe triple A
            codigo_triple_a = (consulta.insert_tabla(tb_empleado, "cptcn_incidencias_triple_AAA"))
        Else
            'existe triple A
            codigo_triple_a = consulta.update_insert_select_tabla(tb_empleado, "cptcn_incidencias_triple_AAA", "id_incidencia_AAA", codigo_triple_a)
        End If

        Dim boton_deshabilitar As New RadioButton

        ' Locks the group again after saving, so a second change needs another double-click.
        For Each ctrl As Control In _grupo.Controls
            If TypeOf ctrl Is RadioButton Then
                boton_deshabilitar = CType(ctrl, RadioButton)
                boton_deshabilitar.Enabled = False
            End If
        Next

    End Sub

    ''' <summary>
    ''' Reads the form, checks the required fields and asks for confirmation. It then writes the
    ''' incident, the optional rating and the optional permanent leave, in that order, and rebinds
    ''' the grid when the insert result is not -1.
    ''' </summary>
    Private Sub bt_añadir_incidencia_Click(sender As Object, e As EventArgs) Handles bt_añadir_incidencia.Click


        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        '''añadir incidencias

        Dim cod_abierta_por As String = consulta.id_dato(tb_abierta_por.Text)
        Dim cod_centro_incidenica As String = consulta.id_dato(tb_centro_incidencia.Text)
        ' The date is sent as text in yyyy-MM-dd form.
        Dim f_incidencia As String = dtp_f_incidencia.Value.ToString("yyyy-MM-dd")
        Dim titulo As String = tb_titulo.Text
        Dim descripcion As String = Me.tb_incidencia.Text
        Dim cod_empleado = consulta.id_dato(tb_buscar_empleado.Text)
        Dim no_contratar As Integer = 0
        If ck_no_contratar.Checked Then
            no_contratar = 1
        End If
        Dim id_cliente As String = ""
        'comprobación de que el cliente tiene elementos en su por ojo con el null
        If tb_cliente.Text.Length > 1 Then
            id_cliente = consulta.id_dato(tb_cliente.Text)
        End If


        'comprobación de que el centro de trabajo tiene elementos en su por ojo con el null
        Dim id_centro_trabajo As String = ""
        If tb_centro_trabajo.Text.Length > 1 Then
            id_centro_trabajo = consulta.id_dato(tb_centro_trabajo.Text)
        End If


        ' Buttons in the same group are mutually exclusive, so at most one is checked, and
        ' FirstOrDefault gives Nothing when none is.
        Dim rb_bt = From bt As RadioButton In gb_tripleA.Controls.OfType(Of RadioButton)() _
         Where bt.Checked = True _
         Select bt
        Dim rb As RadioButton = rb_bt.FirstOrDefault

        ' Stays empty when no rating is checked, which insert_tabla writes as NULL; otherwise it
        ' takes the Tag "1", "2" or "3".
        Dim id_triple_a As String = ""
        If Not IsNothing(rb) Then
            'comprobacion triple A
            If Not IsDBNull(rb.Tag) Then
                id_triple_a = rb.Tag

            End If

        End If


        Dim id_incidencia = ""
        Dim id As String = ""

        Dim tb_incidencia As New DataTable
        tb_incidencia.Columns.Add("cod_empleado")
        tb_incidencia.Columns.Add("abierta_por")
        tb_incidencia.Columns.Add("centro_incidencia")
        tb_incidencia.Columns.Add("f_incidencia")
        tb_incidencia.Columns.Add("titulo")
        tb_incidencia.Columns.Add("descripcion")
        tb_incidencia.Columns.Add("id_triple_a")
        tb_incidencia.Columns.Add("id_cliente")
        tb_incidencia.Columns.Add("id_centro_trabajo")
        tb_incidencia.Columns.Add("no_contratar")
        tb_incidencia.Columns.Add("e_crear")
        tb_incidencia.Columns.Add("f_crear")

        ' f_incidencia is a formatted date and is never empty. The other five fields must hold
        ' non-blank text or nothing is written.
        If cod_empleado.Trim.Length = 0 Or cod_abierta_por.Trim.Length = 0 Or cod_centro_incidenica.Trim.Length = 0 Or f_incidencia.Trim.Length = 0 Or titulo.Trim.Length = 0 Or descripcion.Trim.Length = 0 Then
            MsgBox("Faltan datos necesarios como cod_empleado, abierta_por, centro_incidencia, f_incidencia, titulo, descripcion. Proceso cancelado")
        Else
            ' Values are added in the same order as the columns above.
            tb_incidencia.Rows.Add(cod_empleado, cod_abierta_por, cod_centro_incidenica, f_incidencia, titulo, descripcion, id_triple_a, id_cliente, id_centro_trabajo, no_contratar, _auth_id, Now())

            ''pregunto si esta seguro de introducir la incidencia
            'preparamos tabla para añadir triple A en caso de que lo haya y el check este marcado

            Dim tb_triple_A As New DataTable
            tb_triple_A.Columns.Add("cod_empleado")
            tb_triple_A.Columns.Add("id_triple_a")
            tb_triple_A.Columns.Add("e_crear")
            tb_triple_A.Columns.Add("f_crear")

            tb_triple_A.Rows.Add(cod_empleado, id_triple_a, _auth_id, Now())


            ' Only Yes continues; No and Cancel both leave without writing anything.
            If MsgBox("Va a generar una incidencia al empleado " & tb_buscar_empleado.Text & ". ¿Desea continuar?", MsgBoxStyle.YesNoCancel, "INCIDENCIAS") = MsgBoxResult.Yes Then

                id_incidencia = insertar_incidencia(tb_incidencia)
                If Not IsNothing(rb) Then
                    ' The rating is saved only if the checked button is still enabled.
                    ' datos_empleado disables the button for the stored rating and limpiar
                    ' disables all of them, so a rating is written only after the group was
                    ' unlocked by double-click and a button chosen.
                    If rb.Enabled = True Then

                        id = insertar_incidencia_aaa(tb_triple_A, cod_empleado)

                    End If
                End If


                'si se recibe baja definitiva
                If no_contratar = 1 Then
                    ' The leave cause code is read from the text of bt_causa_bajadefinitiva, the
                    ' control that is only visible while "No contratar" is checked.
                    Dim cod_causa_bajadefinitiva As String = consulta.id_dato(bt_causa_bajadefinitiva.Text)


                    Dim tb_bajadefinitiva As New DataTable
                    tb_bajadefinitiva.Columns.Add("cod_empleado")
                    tb_bajadefinitiva.Columns.Add("id_causa")
                    tb_bajadefinitiva.Columns.Add("e_crear")
                    tb_bajadefinitiva.Columns.Add("f_crear")
                    tb_bajadefinitiva.Rows.Add(cod_empleado, cod_causa_bajadefinitiva, _auth_id, Now())

                    ' This runs before the -1 check below, so the leave record is written whatever
                    ' the incident insert returned.
                    insertar_bajadefinitiva(tb_bajadefinitiva, cod_empleado)
                End If
                ' The grid is refreshed only for the employee just saved.
                If id_incidencia <> -1 Then
                    MsgBox("Incidencia generada")
                    Dim bindingsource2 As New BindingSource()
                    bindingsource2.DataSource = actualizar_tabla_incidencias(cod_empleado)


                    Me.dtg_incidencias.DataSource = bindingsource2
                Else
                    MsgBox("No se ha guardado la incidencia")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Passes on insert_tabla's result unchanged; the caller compares it with -1.
    ''' </summary>
    Function insertar_incidencia(ByVal dt As DataTable) As String
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim id As String = ""
        id = consulta.insert_tabla(dt, "cptcn_incidencias")

        Return id
    End Function
    ''' <summary>
    ''' Same lookup-then-insert-or-update as rbutton_clic: an active rating row for the employee is
    ''' reused rather than another being added.
    ''' </summary>
    Function insertar_incidencia_aaa(ByVal dt As DataTable, cod_empleado As String) As String
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim id As String = ""

        id = consulta.consulta_string("SELECT id_incidencia_AAA FROM cptcn_incidencias_triple_AAA WHERE f_eliminar IS NULL AND cod_empleado = " & valor_numerico_sql(cod_empleado), "id_incidencia_AAA")

        'existe y tiene alguna triple A
        If IsDBNull(id) Or id = "" Then
            'no existe triple A
            id = consulta.insert_tabla(dt, "cptcn_incidencias_triple_AAA")
        Else
            'existe triple A
            id = consulta.update_insert_select_tabla(dt, "cptcn_incidencias_triple_AAA", "id_incidencia_AAA", id)
        End If
        Return id
    End Function


    ''' <summary>
    ''' Uses the same pattern for cptcn_bajasdefinitivas, keyed on id_bajadefinitiva and limited to
    ''' rows with no f_eliminar.
    ''' </summary>
    Function insertar_bajadefinitiva(ByVal dt As DataTable, cod_empleado As String) As String
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim id As String = ""

        id = consulta.consulta_string("SELECT id_bajadefinitiva FROM cptcn_bajasdefinitivas WHERE f_eliminar IS NULL AND cod_empleado = " & valor_numerico_sql(cod_empleado), "id_bajadefinitiva")

        If IsDBNull(id) Or id = "" Then
            id = consulta.insert_tabla(dt, "cptcn_bajasdefinitivas")
        Else
            id = consulta.update_insert_select_tabla(dt, "cptcn_bajasdefinitivas", "id_bajadefinitiva", id)

        End If

        Return id
    End Function

    ''' <summary>
    ''' Also fires when limpiar or recuperar_incidencia set Checked in code, so the cause control
    ''' follows those changes too.
    ''' </summary>
    Private Sub ck_no_contratar_CheckedChanged(sender As Object, e As EventArgs) Handles ck_no_contratar.CheckedChanged
        Dim check As New CheckBox
        check = CType(sender, CheckBox)
        If check.Checked Then
            bt_causa_bajadefinitiva.Visible = True
        ElseIf check.Checked = False Then
            bt_causa_bajadefinitiva.Visible = False

        End If

    End Sub

    Function actualizar_tabla_incidencias(cod_empleado As String) As DataTable
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tabla_incidencias As New DataTable

        Dim _condicion As String = ""
        ' An empty code means no employee filter, so every incident without f_eliminar is
        ' returned; bt_todas_incidencias relies on this.
        If cod_empleado <> "" Then
            _condicion = " AND i.cod_empleado = " & valor_numerico_sql(cod_empleado)
        Else

        End If

        ' LEFT JOINs keep an incident even when its employee, delegation, rating, client or
        ' workplace is missing; those columns then come back NULL.
        tabla_incidencias = consulta.consulta_datatable("SELECT i.id_incidencia, i.f_incidencia, UCASE(CONCAT_WS(', ',e.apellidos, e.nombre)) as nombre, e.cod_empleado, UCASE(d.delegacion) as centro_incidencia, UCASE(i.titulo) as titulo, 
t.cod_triple_a, if(i.no_contratar=1,'No contratar',NULL) as no_contratar, UCASE(CONCAT_WS(', ',e1.apellidos, e1.nombre)) as abierta_por, UCASE(c.cliente) as cliente, UCASE(ct.centro_trabajo) as centro_trabajo
FROM cptcn_incidencias as i
LEFT JOIN empleados as e on e.cod_empleado=i.cod_empleado
LEFT JOIN empleados as e1 on e1.cod_empleado=i.abierta_por
LEFT JOIN delegaciones as d on d.id_delegacion=i.centro_incidencia
LEFT JOIN cptcn_incidencias_definicion_triple_AAA as t on t.id_triple_a=i.id_triple_a
LEFT JOIN clientes as c on c.id_cliente=i.id_cliente
LEFT JOIN centros_trabajo as ct on ct.id_centro_trabajo=i.id_centro_trabajo
WHERE i.f_eliminar IS NULL " & _condicion & ";")


        Return tabla_incidencias

    End Function

    ''' <summary>
    ''' Only id 1 does anything. The handlers are added on every call, so calling it twice for the
    ''' same grid would make each event run twice.
    ''' </summary>
    Sub formato_dtg(id_ As Integer, dtg As DataGridView)

        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Select Case id_
            Case 1 'listado incidencias

                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_solo_alternar_color_filas
                AddHandler dtg.CellDoubleClick, AddressOf recuperar_incidencia


        End Select

    End Sub

    Sub dgv_DataBindingComplete_solo_alternar_color_filas(ByVal sender As DataGridView, ByVal e As DataGridViewBindingCompleteEventArgs)
        Try

            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            For Each row As DataGridViewRow In sender.Rows
                ' Uses the last digit of the row index to alternate colours: row 20 ends in "0"
                ' and gets LightGray, row 13 ends in "3" and gets WhiteSmoke.
                If "0,2,4,6,8".Contains(row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)) Then

                    row.DefaultCellStyle.BackColor = Color.LightGray

                Else

                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke

                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    Sub recuperar_incidencia(sender As DataGridView, e As DataGridViewCellEventArgs)

        ' Header clicks have RowIndex -1 and are ignored.
        If e.RowIndex < 0 Then
            Exit Sub
        End If

        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim sen As New DataGridView
        sen = sender
        ' The form is cleared first so values from a previous incident do not stay when this one
        ' has a NULL client or workplace.
        limpiar()

        Dim id_incidencia As Integer = CType(sen.Rows(e.RowIndex).Cells("id_incidencia").Value, Integer)


        Dim datos As New DataTable
        ' Builds each lookup value as "(code) NAME", with employee codes padded to six digits,
        ' e.g. 123 becomes "(000123) ...". This is the same bracketed form the save path reads
        ' codes back from.
        datos = consulta.consulta_datatable("SELECT i.id_incidencia, i.f_incidencia, UCASE(CONCAT('(', LPAD(e.cod_empleado, 6, '0'), ') ', e.apellidos, ',', e.nombre)) as nombre,
UCASE(CONCAT('(', i.centro_incidencia, ') ', d.delegacion)) as centro_incidencia, UCASE(i.titulo) as titulo, i.descripcion, i.id_triple_a, if(i.no_contratar=1, 'No contratar', NULL) as no_contratar, 
UCASE(CONCAT('(', LPAD(e1.cod_empleado, 6, '0'), ') ', e1.apellidos, ',', e1.nombre)) as abierta_por, UCASE(CONCAT('(', i.id_cliente, ') ', c.cliente)) as cliente, UCASE(CONCAT('(', i.id_centro_trabajo, ') ', ct.centro_trabajo)) as centro_trabajo
FROM cptcn_incidencias as i
LEFT JOIN empleados as e on e.cod_empleado=i.cod_empleado
LEFT JOIN empleados as e1 on e1.cod_empleado=i.abierta_por
LEFT JOIN delegaciones as d on d.id_delegacion=i.centro_incidencia
LEFT JOIN cptcn_incidencias_definicion_triple_AAA as t on t.id_triple_a=i.id_triple_a
LEFT JOIN clientes as c on c.id_cliente=i.id_cliente
LEFT JOIN centros_trabajo as ct on ct.id_centro_trabajo=i.id_centro_trabajo
WHERE i.f_eliminar IS NULL AND i.id_incidencia = " & id_incidencia & " LIMIT 1")

        Dim nombre As String = ""
        Dim abierta_por As String = ""
        Dim centro_incidencia As String = ""
        Dim f_incidencia As String = ""
        Dim titulo As String = ""
        Dim descripcion As String = ""
        Dim id_triple_a As String = ""

        Dim id_cliente As String = ""
        Dim centro_trabajo As String = ""

        Dim no_contratar As String = ""

        ' LIMIT 1 means the loop runs at most once; with no row every variable stays "".
        For Each fila In datos.Rows
            nombre = fila("nombre")
            abierta_por = fila.Item("abierta_por")
            centro_incidencia = fila.Item("centro_incidencia")
            f_incidencia = fila.Item("f_incidencia")
            titulo = fila.Item("titulo")
            descripcion = fila.Item("descripcion")
            If Not IsDBNull(fila.Item("id_triple_a")) Then
                id_triple_a = fila.Item("id_triple_a")
            End If
            If Not IsDBNull(fila.Item("cliente")) Then
                id_cliente = fila.Item("cliente")
            End If
            If Not IsDBNull(fila.Item("centro_trabajo")) Then
                centro_trabajo = fila.Item("centro_trabajo")
            End If
            If Not IsDBNull(fila.Item("no_contratar")) Then
                no_contratar = "1"
            End If

        Next

        If nombre <> "" Then
            Me.tb_buscar_empleado.Text = nombre
        End If

        ' The bracketed code is parsed as an integer, e.g. "000123" gives 123. It is passed on to
        ' datos_empleado's String parameter as "123".
        Dim cod_empleado As Integer = Integer.Parse(consulta.id_dato(nombre))

        ' datos_empleado rewrites tb_buscar_empleado and checks the stored rating; the incident's
        ' own rating below then overrides that choice within the group.
        Dim resultado_busqueda As Integer = datos_empleado(cod_empleado)

        '''Introducimos los datos en empleado

        If abierta_por <> "" Then
            Me.tb_abierta_por.Text = abierta_por
        End If
        Me.tb_centro_incidencia.Text = centro_incidencia
        Me.dtp_f_incidencia.Value = CDate(f_incidencia)
        Me.tb_titulo.Text = titulo
        Me.tb_incidencia.Text = descripcion
        If id_cliente <> "" Then
            Me.tb_cliente.Text = id_cliente
        End If
        If centro_trabajo <> "" Then
            Me.tb_centro_trabajo.Text = centro_trabajo
        End If


        ' The incident's rating is matched by Tag against id_triple_a, whereas datos_empleado
        ' matches button Text against cod_triple_a.
        If id_triple_a <> "" Then
            For Each ctrl As Control In gb_tripleA.Controls
                If TypeOf ctrl Is RadioButton Then
                    Dim _radio As New RadioButton
                    _radio = CType(ctrl, RadioButton)
                    If _radio.Tag = id_triple_a Then
                        _radio.Checked = True
                    End If

                End If
            Next
        End If

        If no_contratar = "1" Then
            ck_no_contratar.Checked = True
        End If

    End Sub

    Private Sub bt_todas_incidencias_Click(sender As Object, e As EventArgs) Handles bt_todas_incidencias.Click
        Dim bindingsource2 As New BindingSource()
        ' Passing "" removes the employee filter, so the grid shows all open incidents.
        bindingsource2.DataSource = actualizar_tabla_incidencias("")
        Me.dtg_incidencias.DataSource = bindingsource2
    End Sub

    Private Sub bt_limpiar_incidencias_Click(sender As Object, e As EventArgs) Handles bt_limpiar_incidencias.Click
        Dim bindingsource2 As New BindingSource()
        ' Binding an empty BindingSource clears the grid without touching the database.
        bindingsource2.DataSource = Nothing
        Me.dtg_incidencias.DataSource = bindingsource2
    End Sub

    ''' <summary>
    ''' Closes the selected incident with the lift date and the lifting employee. When "No
    ''' contratar" is checked it also updates that employee's active permanent-leave record.
    ''' </summary>
    Private Sub bt_levantar_Click(sender As Object, e As EventArgs) Handles bt_levantar.Click
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim cod_empleado_levantar As String = consultas.id_dato(tb_levantar.Text)

        Dim cod_empleado_bajadefinitiva = ""
        Dim id_incidencia = 0
        'recuperamos el cod_empleado dela incidencia que tiene baja_definitiva en si levantada = 0
        ' The incident id is taken only when exactly one grid row is selected, otherwise it stays
        ' 0. The employee code for the baja definitiva is taken only when "No contratar" is also
        ' checked, otherwise it stays empty.
        For Each row In dtg_incidencias.SelectedRows
            If dtg_incidencias.SelectedRows.Count = 1 Then
                id_incidencia = CInt(dtg_incidencias.Rows(row.Index).Cells("id_incidencia").Value)
                If Me.ck_no_contratar.Checked Then
                    cod_empleado_bajadefinitiva = dtg_incidencias.Rows(row.Index).Cells("cod_empleado").Value
                End If
            End If
        Next


        Dim f_levantar As String = dtp_f_levantar.Value.ToString("yyyy-MM-dd")

        Dim _datos_empleado As New DataTable

        ' Row layout for the leave update: e_crear gets the auth id, f_crear gets the lift date,
        ' e_eliminar the auth id, f_eliminar now, and e_levantar_bajadefinitiva the lifting
        ' employee's code.
        _datos_empleado.Columns.Add("e_crear")
        _datos_empleado.Columns.Add("f_crear")
        _datos_empleado.Columns.Add("e_eliminar")
        _datos_empleado.Columns.Add("f_eliminar")
        _datos_empleado.Columns.Add("e_levantar_bajadefinitiva")

        _datos_empleado.Rows.Add(_auth_id, f_levantar, _auth_id, Now(), cod_empleado_levantar)

        ' With an empty employee code, valor_numerico_sql yields NULL, the lookup matches nothing
        ' and no leave record changes.
        Dim resultado_bajadefinitva As String = levantar_bajadefinitiva(_datos_empleado, cod_empleado_bajadefinitiva)

        'eliminar incidencia

        Dim lista As New List(Of Hashtable)

        ' Keys are column names of cptcn_incidencias. id_incidencia is also the key column named
        ' in the update call, and it is 0 when exactly one row was not selected.
        Dim tb As New Hashtable()

        tb.Add("f_levantar", f_levantar)
        tb.Add("e_levantar", cod_empleado_levantar)
        tb.Add("id_incidencia", id_incidencia)
        tb.Add("e_eliminar", _auth_id)
        tb.Add("f_eliminar", Now())

        lista.Add(tb)

        If lista.Count <> 0 Then

            Dim _datatable As New DataTable

            consultas.update_multiple_tabla(lista, "cptcn_incidencias", "id_incidencia", _datatable)

        End If
        MsgBox("Proceso terminado")

    End Sub

    ''' <summary>
    ''' Updates only an existing active leave row; when none is found it returns "" and writes
    ''' nothing.
    ''' </summary>
    Function levantar_bajadefinitiva(ByVal dt As DataTable, cod_empleado As String) As String
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim id As String = ""

        id = consulta.consulta_string("SELECT id_bajadefinitiva FROM cptcn_bajasdefinitivas WHERE f_eliminar IS NULL AND cod_empleado = " & valor_numerico_sql(cod_empleado), "id_bajadefinitiva")

        If id <> "" Then
            id = consulta.update_tabla(dt, "cptcn_bajasdefinitivas", "id_bajadefinitiva", id)
        End If

        Return id

    End Function

    ''' <summary>
    ''' Returns 1 and fills the detail boxes when the employee exists, otherwise 0. LIMIT 1 keeps
    ''' the row count at 0 or 1.
    ''' </summary>
    Function datos_empleado(cod_empleado As String) As Integer
        Dim resultado As Integer = 0
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        '''recuperamos datos base del empleado
        Dim tabla_empleado As New DataTable()

        ' The contract join keeps only a contract active now, so the status works out as: no
        ' active contract gives all-NULL columns and "SIN HISTÓRICO"; an active contract with no
        ' f_baja gives "ALTA"; a future f_baja gives "ALTA (CON BAJA PLANIFICADA)".
        tabla_empleado = consultas.consulta_datatable("SELECT LPAD(e.cod_empleado, 6, '0') as cod_empleado, UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS nombre_completo, 
concat(puesto_solvirel, ' (', LPAD(id_puesto, 3, '0'), ')') as puesto_solvirel,
d.delegacion as delegacion_gestion,
UCASE(If(hc.f_baja IS NULL, if(hc.f_alta > Now(), 'Prevision de entrada', If(hc.f_alta <= Now(),'Alta', 'Sin Histórico')),if(hc.f_baja < Now(),'En Cartera', 'Alta (con Baja planificada)'))) as estado_empleado,
e.dni_sf, da.cod_triple_a FROM empleados as e 
LEFT JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado AND (Now() >= hc.f_alta AND (Now() <= hc.f_baja OR hc.f_baja IS NULL)) 
LEFT JOIN excel_empleados_categoria_superior AS c ON c.id_empleado=e.cod_empleado
LEFT JOIN empleados_dlg_gestion AS g ON g.id_empleado=e.cod_empleado AND g.f_fin IS NULL 
LEFT JOIN delegaciones AS d ON d.id_delegacion=g.id_delegacion
LEFT JOIN cptcn_incidencias_triple_AAA AS a ON a.cod_empleado=e.cod_empleado and a.f_eliminar IS NULL
LEFT JOIN cptcn_incidencias_definicion_triple_AAA AS da ON da.id_triple_a=a.id_triple_a
WHERE e.cod_empleado = " & valor_numerico_sql(cod_empleado) & " LIMIT 1")

        If tabla_empleado.Rows.Count = 1 Then

            For Each fila In tabla_empleado.Rows
                If Not IsDBNull(fila.Item("nombre_completo")) Then
                    ' Replaces the search text with "(code) SURNAME, NAME", the form id_dato reads
                    ' the employee code back from.
                    Me.tb_buscar_empleado.Text = "(" & fila.Item("cod_empleado") & ") " & fila.Item("nombre_completo")
                End If
                If Not IsDBNull(fila.Item("puesto_solvirel")) Then
                    Me.tb_categoria.Text = fila.Item("puesto_solvirel")
                End If
                If Not IsDBNull(fila.Item("estado_empleado")) Then
                    Me.tb_estado.Text = fila.Item("estado_empleado")
                End If

                If Not IsDBNull(fila.Item("delegacion_gestion")) Then
                    Me.tb_delegacion.Text = fila.Item("delegacion_gestion")
                End If

                If Not IsDBNull(fila.Item("dni_sf")) Then
                    Me.tb_dni.Text = fila.Item("dni_sf")
                End If
                ' The stored rating is checked and disabled, which keeps it from being saved again
                ' unless the group is unlocked by double-click.
                If Not IsDBNull(fila.Item("cod_triple_a")) Then

                    Dim radio As New RadioButton
                    For Each ctrl As Control In gb_tripleA.Controls
                        If TypeOf ctrl Is RadioButton Then
                            radio = CType(ctrl, RadioButton)
                            If radio.Text = fila.Item("cod_triple_a") Then
                                radio.Checked = True
                                radio.Enabled = False
                            End If
                        End If

                    Next

                End If

            Next

            resultado = 1

        End If

        Return resultado

    End Function

    ''' <summary>
    ''' Builds a numeric SQL literal from text, e.g. "007" becomes "7". Empty or non-numeric text
    ''' becomes NULL, and "= NULL" matches no rows.
    ''' </summary>
    Private Function valor_numerico_sql(valor As String) As String
        Dim numero As Long
        If Long.TryParse(valor, numero) Then
            Return numero.ToString(Globalization.CultureInfo.InvariantCulture)
        End If
        Return "NULL"
    End Function

End Class
