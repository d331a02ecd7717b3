''' <summary>
''' Procesos de selección de la ventana principal: lista (cerrar y reabrir), alta, modificación,
''' cambio de nombre, elementos secundarios y paneles genéricos, llamados como los llaman sus botones.
''' </summary>
Public Class ProcesosTests
    Implements IDisposable

    'Tras cada prueba sus procesos dejan de salir en la lista de procesos abiertos
    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit builds a new instance of this class for each test and disposes it afterwards, so
        ' this runs after every test. The rows are hidden by setting visible to '0' rather than
        ' deleted, so their characteristics and structure stay in the database, and CrearProceso
        ' makes them visible again on the next run.
        Ejecutar("UPDATE cptcn_proceso_seleccion SET visible = '0' WHERE id_proceso_seleccion IN (92010, 92011, 92012, 92013, 92020, 92030)")
    End Sub

    'Procesos propios de las pruebas (rango 92000-92999): uno para cerrar y reabrir, otro para modificar
    Private Const LISTA As Integer = 92010
    Private Const MODIFICAR As Integer = 92011

    ''' <summary>
    ''' Runs a statement through Consulta and discards the returned table. It is used wherever only
    ''' the side effect on the database matters.
    ''' </summary>
    Friend Shared Sub Ejecutar(sql As String)
        Consulta(sql)
    End Sub

    Friend Shared Sub CrearProceso(id As Integer, nombre As String)
        ' INSERT IGNORE leaves an existing row with the same id untouched. The UPDATE that follows
        ' is what puts the name, visibility and subject back, so calling this twice with one id
        ' ends in the same state as calling it once.
        Ejecutar($"INSERT IGNORE INTO cptcn_proceso_seleccion (id_proceso_seleccion, cod_proceso_seleccion, id_asunto, visible, e_crear, f_crear) VALUES ({id}, '{nombre}', 1, '1', 1, NOW())")
        Ejecutar($"UPDATE cptcn_proceso_seleccion SET cod_proceso_seleccion = '{nombre}', visible = '1', id_asunto = 1 WHERE id_proceso_seleccion = {id}")
        ' Characteristic 1 with today's date is added only when the process has no live
        ' characteristic row at all, whatever its id. A process that already has versioned
        ' characteristics therefore keeps them and gets no duplicate start date.
        Ejecutar($"INSERT INTO cptcn_datos_caracteristicas_proceso_seleccion (id_proceso_seleccion, id_caracteristica, id_valor, valor, e_crear, f_crear)
                   SELECT {id}, 1, 0, DATE_FORMAT(CURDATE(), '%Y-%m-%d'), 1, NOW() FROM DUAL WHERE NOT EXISTS
                   (SELECT 1 FROM cptcn_datos_caracteristicas_proceso_seleccion WHERE id_proceso_seleccion = {id} AND f_eliminar IS NULL)")
    End Sub

    Friend Shared Function Principal() As SeleccionPersonal
        ' Closing every window first means each test works against a single freshly shown main
        ' form. Earlier grids and tabs cannot answer FirstOrDefault or Last lookups made later.
        CerrarVentanas()
        ' _auth_id is set in the initializer, before Show runs, so the form's load code already
        ' sees the demo user.
        Dim p As New SeleccionPersonal With {._auth_id = DEMO}
        ' Show is wrapped in Contestando, as every action that may raise a dialog is in this
        ' class, so any message shown on load is answered rather than left waiting.
        Contestando(Sub() p.Show())
        Return p
    End Function

    'Un clic de ratón como lo da Mono: Click con EventArgs vacíos y después MouseClick
    Friend Shared Sub Pulsar(bt As Button)
        ' OnClick and OnMouseClick are protected on Control, so they are reached by reflection and
        ' called on the button instance. Calling both fires handlers wired to either the Click or
        ' the MouseClick event.
        Dim tipo = GetType(Control)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        tipo.GetMethod("OnClick", flags).Invoke(bt, {EventArgs.Empty})
        tipo.GetMethod("OnMouseClick", flags).Invoke(bt, {Clic()})
    End Sub

    'Botón del menú (su Name es el método, su Tag el elemento)
    Friend Shared Sub PulsarMenu(p As SeleccionPersonal, metodo As String, Optional tag As String = Nothing)
        ' Searches the buttons of every menu tab page and presses the first whose Name matches,
        ' and also whose Tag text matches when a tag is given. First throws when nothing matches,
        ' which fails the test instead of silently doing nothing.
        Pulsar(p.TCmenus.TabPages.Cast(Of TabPage).SelectMany(Function(t) ControlesDe(Of Button)(t)).First(Function(b) b.Name = metodo AndAlso (tag Is Nothing OrElse CStr(b.Tag) = tag)))
    End Sub

    Friend Shared Function Clic() As MouseEventArgs
        ' Left button, one click, at point (5,5) inside the button, with no wheel delta.
        Return New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
    End Function

    Friend Shared Function Panel(p As SeleccionPersonal) As SplitContainer
        ' The form's own method picks the SplitContainer of the active tab. The tests read buttons
        ' and inputs from its Panel1 and result grids from its Panel2.
        Return p.seleccinar_splitcontainer_activo()
    End Function

    Friend Shared Function BotonDe(c As Control, nombre As String) As Button
        ' Finds the first button with this Name among the controls of c, as ControlesDe returns
        ' them, and throws if there is none.
        Return ControlesDe(Of Button)(c).First(Function(b) b.Name = nombre)
    End Function

    'Rejilla de resultados de la pestaña activa (Panel2) y su fila del proceso, seleccionada
    Friend Shared Function SeleccionarFila(p As SeleccionPersonal, id As Integer) As DataGridView
        ' Last is taken because Panel2 may hold more than one grid. The results grid is the last
        ' one returned by ControlesDe.
        Dim dgv = ControlesDe(Of DataGridView)(Panel(p).Panel2).Last
        ' Clearing first leaves at most one selected row. Passing an id that no row has, as with
        ' -1, therefore leaves the grid with nothing selected.
        dgv.ClearSelection()
        ' The cell value is converted with CInt, so every row is expected to carry a numeric id.
        ' Callers that pass 1 only want the refreshed grid back, and the selection does not matter
        ' to them.
        Dim fila = dgv.Rows.Cast(Of DataGridViewRow).FirstOrDefault(Function(r) CInt(r.Cells("id_proceso_seleccion").Value) = id)
        If fila IsNot Nothing Then fila.Selected = True
        Return dgv
    End Function

    Friend Shared Function Ids(dgv As DataGridView) As List(Of Integer)
        ' Returns the process ids in the order the rows appear, for Contains and DoesNotContain
        ' checks.
        Return dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("id_proceso_seleccion").Value)).ToList
    End Function

    <Fact>
    Public Sub Lista_de_procesos_cierra_y_reabre_un_proceso()
        CrearProceso(LISTA, "PRUEBA PROCESOS LISTA")
        Dim p = Principal()
        PulsarMenu(p, "filtro_inicio")
        Dim botones = Panel(p).Panel1
        ' The four list buttons are checked by text and in their order inside Panel1.
        Assert.Equal({"Cerrar Proceso", "Ver Procesos Cerrados", "Abrir Proceso", "Ver Procesos Abiertos"}, ControlesDe(Of Button)(botones).Select(Function(b) b.Text).ToArray)

        ' The close button acts on the selected grid row, so the row for LISTA is selected before
        ' it is pressed.
        SeleccionarFila(p, LISTA)
        Pulsar(BotonDe(botones, "bt_cerrar_proceso"))
        ' visible is stored as text, so it is read with CStr and compared with "0".
        Assert.Equal("0", CStr(Escalar($"SELECT visible FROM cptcn_proceso_seleccion WHERE id_proceso_seleccion = {LISTA}")))
        ' After closing, the grid still shows open processes, so LISTA must be gone from it.
        Assert.DoesNotContain(LISTA, Ids(SeleccionarFila(p, 1)))

        Pulsar(BotonDe(botones, "bt_ver_procesos_cerrados"))
        ' The list of closed processes must now include LISTA. SeleccionarFila also selects that
        ' row for the reopen button that follows.
        Assert.Contains(LISTA, Ids(SeleccionarFila(p, LISTA)))
        Pulsar(BotonDe(botones, "bt_abrir_proceso"))
        Assert.Equal("1", CStr(Escalar($"SELECT visible FROM cptcn_proceso_seleccion WHERE id_proceso_seleccion = {LISTA}")))
        ' The grid is still showing closed processes, so the reopened LISTA drops out of it.
        Assert.DoesNotContain(LISTA, Ids(SeleccionarFila(p, 1)))

        Pulsar(BotonDe(botones, "bt_ver_procesos_abiertos"))
        Assert.Contains(LISTA, Ids(SeleccionarFila(p, 1)))
        CerrarVentanas()
    End Sub

    'Panel "Nuevo proceso": pulsa (MouseClick) los botones de las características dadas y rellena sus controles
    Private Shared Function PanelNuevoProceso(p As SeleccionPersonal, Optional caracteristicas As String() = Nothing) As TableLayoutPanel
        ' Opens the new-process panel through the menu. This same panel also carries the modify
        ' and rename buttons used in a later test.
        PulsarMenu(p, "crear_panel_submenu_sin_tabpage")
        ' The panel's layout is found by the tlp_ prefix of its name, inside Panel1 of the active
        ' tab.
        Dim tlp = ControlesDe(Of TableLayoutPanel)(Panel(p).Panel1).First(Function(t) t.Name.StartsWith("tlp_"))
        ' A Nothing argument becomes an empty array, so the panel can be opened without pressing
        ' any characteristic button.
        For Each cod In If(caracteristicas, {})
            ' Each characteristic button is named bt plus its code. Pressing it marks that
            ' characteristic for inclusion, and the incomplete-process test shows that a
            ' characteristic whose button is not pressed is reported as missing.
            Pulsar(BotonDe(tlp, "bt" & cod))
        Next
        Return tlp
    End Function

    Private Shared Function Combo(tlp As TableLayoutPanel, cod As String) As ComboBox
        ' Combo boxes and date pickers share the cb prefix. The type filter is what tells them
        ' apart.
        Return ControlesDe(Of ComboBox)(tlp).First(Function(c) c.Name = "cb" & cod)
    End Function

    Private Shared Function Fecha(tlp As TableLayoutPanel, cod As String) As DateTimePicker
        Return ControlesDe(Of DateTimePicker)(tlp).First(Function(c) c.Name = "cb" & cod)
    End Function

    <Fact>
    Public Sub Nuevo_proceso_escribe_elemento_caracteristicas_subcapitulo_estado_y_raiz()
        ' Eight uppercase hexadecimal characters from a new GUID make the name unique per run. The
        ' lookup by name below then finds only this run's row.
        Dim nombre = "PRUEBA NUEVO " & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
        Dim p = Principal()
        Dim tlp = PanelNuevoProceso(p, {"Inicio", "fin", "Tipo_turnos", "Asunto"})
        Fecha(tlp, "Inicio").Value = Today.AddDays(-3)
        Fecha(tlp, "fin").Value = Today.AddDays(30)
        ' SelectedValue picks the list entry by its key. The key, not the visible text, is what
        ' ends up in id_valor.
        Combo(tlp, "Tipo_turnos").SelectedValue = 2
        Combo(tlp, "Asunto").SelectedValue = 2

        ' The queued name answers the program's input prompt for the new process, and the
        ' collected dialog texts come back in textos.
        Dim textos = Contestando(Sub() Pulsar(BotonDe(tlp, "bt_nuevo_proceso")), New Queue(Of String)({nombre}))
        ' Exactly one dialog is expected, namely the name prompt, so any extra warning fails the
        ' test.
        Assert.Single(textos)

        Dim id = CInt(Escalar($"SELECT id_proceso_seleccion FROM cptcn_proceso_seleccion WHERE cod_proceso_seleccion = '{nombre}'"))
        Assert.Equal(2, CInt(Escalar($"SELECT id_asunto FROM cptcn_proceso_seleccion WHERE id_proceso_seleccion = {id}")))
        Dim caracteristicas = Consulta($"SELECT id_caracteristica, id_valor, valor FROM cptcn_datos_caracteristicas_proceso_seleccion WHERE f_eliminar IS NULL AND id_proceso_seleccion = {id} ORDER BY id_caracteristica")
        ' Each row is formatted as characteristic:value id:value, with the rows ordered by
        ' characteristic. For example, the start date three days back becomes "1:0:" followed by
        ' that date in yyyy-MM-dd form. The two combo characteristics store key 2 together with
        ' the entry's text.
        Assert.Equal({"1:0:" & Today.AddDays(-3).ToString("yyyy-MM-dd"), "2:0:" & Today.AddDays(30).ToString("yyyy-MM-dd"), "3:2:TARDE", "4:2:MANTENIMIENTO PUERTO BCN"},
                     caracteristicas.Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)}:{r(1)}:{r(2)}").ToArray)
        ' Creating a process also creates a default subchapter whose name is "generico " followed
        ' by the process name.
        Assert.Equal("generico " & nombre, CStr(Escalar($"SELECT cod_subcapitulo FROM cptcn_subcapitulos WHERE id_proceso_seleccion = {id}")))
        Assert.Equal(2, CInt(Escalar($"SELECT id_estado_activo FROM cptcn_datos_estados_proceso_seleccion WHERE f_eliminar IS NULL AND id_proceso_seleccion = {id}")))
        ' The root is the only structure row without a parent. Single fails if creation wrote none
        ' or more than one.
        Dim raiz = Consulta($"SELECT n.tag, n.nombre FROM cptcn_nodo_estructura AS e JOIN cptcn_nodos AS n ON n.id_nodo = e.id_nodo WHERE e.id_padre IS NULL AND e.id_proceso_seleccion = {id}")
        Assert.Equal("0", CStr(raiz.Rows.Cast(Of DataRow).Single()("tag")))
        Assert.Equal(nombre, CStr(raiz.Rows(0)("nombre")))
        Assert.Contains(id, Ids(SeleccionarFila(p, id)))
        CerrarVentanas()
        ' The rows are removed only after the windows are closed, so no open form still refers to
        ' the process.
        Borrar(id)
    End Sub

    'Quita las filas que escribió Nuevo_proceso para el proceso de la prueba
    Private Shared Sub Borrar(id As Integer)
        ' Nodes are deleted first, through their join with the structure rows. Once
        ' cptcn_nodo_estructura has been emptied for this id, the nodes could no longer be found.
        Ejecutar($"DELETE n FROM cptcn_nodos AS n JOIN cptcn_nodo_estructura AS e ON e.id_nodo = n.id_nodo WHERE e.id_proceso_seleccion = {id}")
        ' cptcn_proceso_seleccion comes last in the list, after every table that refers to the
        ' process by id.
        For Each tabla In {"cptcn_nodo_estructura", "cptcn_datos_estados_proceso_seleccion", "cptcn_subcapitulos", "cptcn_datos_caracteristicas_proceso_seleccion", "cptcn_proceso_seleccion"}
            Ejecutar($"DELETE FROM {tabla} WHERE id_proceso_seleccion = {id}")
        Next
    End Sub

    <Fact>
    Public Sub Nuevo_proceso_incompleto_se_rechaza_con_el_mensaje_del_programa()
        Dim nombre = "PRUEBA INCOMPLETO " & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
        Dim p = Principal()
        'Sin asunto elegido
        Dim tlp = PanelNuevoProceso(p, {"Inicio", "fin", "Tipo_turnos", "Asunto"})
        Dim textos = Contestando(Sub() Pulsar(BotonDe(tlp, "bt_nuevo_proceso")), New Queue(Of String)({nombre}))
        ' Only the program's message is checked, through a substring of its text. The queued name
        ' is there in case a prompt appears.
        Assert.Contains(textos, Function(t) t.Contains("Asunto no valido"))

        'Con asunto pero sin pulsar el botón Inicio
        tlp = PanelNuevoProceso(p, {"fin", "Tipo_turnos", "Asunto"})
        Combo(tlp, "Asunto").SelectedValue = 1
        textos = Contestando(Sub() Pulsar(BotonDe(tlp, "bt_nuevo_proceso")), New Queue(Of String)({nombre}))
        Assert.Contains(textos, Function(t) t.Contains("Pulsar boton Inicio"))

        ' COUNT(*) comes back as a 64-bit integer, hence the Long comparison. Neither rejected
        ' attempt may have written the process.
        Assert.Equal(0L, CLng(Escalar($"SELECT COUNT(*) FROM cptcn_proceso_seleccion WHERE cod_proceso_seleccion = '{nombre}'")))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Modificar_proceso_versiona_caracteristicas_y_estado_y_cambiar_nombre_lo_renombra()
        CrearProceso(MODIFICAR, "PRUEBA PROCESOS MODIFICAR")
        Dim p = Principal()
        Dim tlp = PanelNuevoProceso(p, {"fin", "Tipo_turnos"})
        ' A random 45 to 144 days ahead makes the end date differ from whatever an earlier run
        ' stored, so saving must write a new version.
        Dim fin = Today.AddDays(45 + New Random().Next(100))
        Fecha(tlp, "fin").Value = fin
        Combo(tlp, "Tipo_turnos").SelectedValue = 3
        ' Modify acts on the process selected in the results grid.
        SeleccionarFila(p, MODIFICAR)
        ' Rows are counted including the soft-deleted ones, because modifying keeps old versions
        ' and marks them with f_eliminar.
        Dim antes = CLng(Escalar($"SELECT COUNT(*) FROM cptcn_datos_caracteristicas_proceso_seleccion WHERE id_proceso_seleccion = {MODIFICAR}"))
        Pulsar(BotonDe(tlp, "bt_modificar_proceso"))

        Dim vigentes = Consulta($"SELECT id_caracteristica, valor FROM cptcn_datos_caracteristicas_proceso_seleccion WHERE f_eliminar IS NULL AND id_proceso_seleccion = {MODIFICAR} ORDER BY id_caracteristica")
        ' Characteristic 1 keeps the date CrearProceso wrote, since its button was not pressed
        ' here. Characteristics 2 and 3 take the new values, and 3 stores the text of the entry
        ' keyed 3.
        Assert.Equal({"1:" & Today.ToString("yyyy-MM-dd"), "2:" & fin.ToString("yyyy-MM-dd"), "3:NOCHE"}, vigentes.Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)}:{r(1)}").ToArray)
        ' Two new rows are written, one for each changed characteristic. For example, 5 rows
        ' before gives 7 after, because the replaced versions stay in the table.
        Assert.Equal(antes + 2, CLng(Escalar($"SELECT COUNT(*) FROM cptcn_datos_caracteristicas_proceso_seleccion WHERE id_proceso_seleccion = {MODIFICAR}")))
        Assert.Equal(2, CInt(Escalar($"SELECT id_estado_activo FROM cptcn_datos_estados_proceso_seleccion WHERE f_eliminar IS NULL AND id_proceso_seleccion = {MODIFICAR}")))

        'Cambiar nombre: escribe el texto editado en la rejilla de la fila seleccionada
        Dim dgv = SeleccionarFila(p, MODIFICAR)
        ' The rename handler reads the edited cell of the selected row, so the grid cell is
        ' written directly, as a user edit would leave it.
        dgv.SelectedRows(0).Cells("cod_proceso_seleccion").Value = "PRUEBA PROCESOS RENOMBRADO"
        Pulsar(BotonDe(tlp, "bt_cambiar_nombre"))
        Assert.Equal("PRUEBA PROCESOS RENOMBRADO", CStr(Escalar($"SELECT cod_proceso_seleccion FROM cptcn_proceso_seleccion WHERE id_proceso_seleccion = {MODIFICAR}")))

        'Sin fila seleccionada se avisa y no se escribe nada
        SeleccionarFila(p, -1)
        Dim textos = Contestando(Sub() Pulsar(BotonDe(tlp, "bt_cambiar_nombre")))
        Assert.Contains(textos, Function(t) t.Contains("No ha seleccionado nada"))
        CerrarVentanas()
    End Sub

    'Abre la pestaña del proceso como el doble clic de la lista (configurar_proyecto)
    Friend Shared Sub AbrirProceso(p As SeleccionPersonal, id As Integer)
        ' SelectedRows(0) throws when the id is not in the list, which fails the test early.
        Dim dgv = SeleccionarFila(p, id)
        Dim fila = dgv.SelectedRows(0).Index
        ' Column 1 and the selected row index are the arguments a cell double-click would pass to
        ' configurar_proyecto.
        p.configurar_proyecto(dgv, New DataGridViewCellEventArgs(1, fila))
    End Sub

    <Fact>
    Public Sub Secundarios_de_un_proceso_muestran_categorias_y_guardan_documentacion()
        CrearProceso(MODIFICAR, "PRUEBA PROCESOS MODIFICAR")
        ' The category row for category 3, with 7 required and 2 reserved, is inserted only if it
        ' is missing, so repeated runs keep a single row.
        Ejecutar($"INSERT INTO cptcn_datos_caracteristicas_categorias (id_proceso_seleccion, id_categoria, requerido, reservas, e_crear)
                   SELECT {MODIFICAR}, 3, 7, 2, 1 FROM DUAL WHERE NOT EXISTS (SELECT 1 FROM cptcn_datos_caracteristicas_categorias WHERE id_proceso_seleccion = {MODIFICAR} AND id_categoria = 3)")
        Dim p = Principal()
        AbrirProceso(p, MODIFICAR)
        ' The process tab is named by the process id followed by "#1".
        Assert.Equal(MODIFICAR & "#1", p.seleccionar_tabpage_activo(p.seleccionar_tcinicio(p.spc_gestion_principal)).Name)

        ' The tag "2" picks the categories button among the menu buttons that share this name.
        PulsarMenu(p, "Seleccionar_secundarios_sin_caracteristicas", "2")
        Dim panel1 = Panel(p).Panel1
        Assert.Equal("7", ControlesDe(Of TextBox)(panel1).First(Function(t) t.Name = "bt_3_requerido").Text)
        Assert.Equal("2", ControlesDe(Of TextBox)(panel1).First(Function(t) t.Name = "bt_3_reserva").Text)
        ' Both text boxes show the values saved above, and the category button is painted
        ' PaleGreen.
        Assert.Equal(Color.PaleGreen, BotonDe(panel1, "bt_3").BackColor)

        ' Tag "5" opens the documentation panel of the same process.
        PulsarMenu(p, "Seleccionar_secundarios_sin_caracteristicas", "5")
        panel1 = Panel(p).Panel1
        Dim casillas = ControlesDe(Of CheckBox)(panel1)
        Assert.Contains("RECONOCIMIENTO MEDICO", casillas.Select(Function(c) c.Text))
        For Each c In casillas
            ' Exactly one box is left checked and all the others are unchecked.
            c.Checked = (c.Name = "ck_92003")
        Next
        Pulsar(BotonDe(panel1, "bt_guardar_documentacion"))
        Assert.Equal(1, CInt(Escalar($"SELECT requerido FROM cptcn_datos_caracteristicas_documentacion WHERE f_eliminar IS NULL AND id_proceso_seleccion = {MODIFICAR} AND id_documentacion = 92003")))
        ' Saving writes a row for an unchecked document as well, with requerido 0, rather than
        ' leaving it out.
        Assert.Equal(0, CInt(Escalar($"SELECT requerido FROM cptcn_datos_caracteristicas_documentacion WHERE f_eliminar IS NULL AND id_proceso_seleccion = {MODIFICAR} AND id_documentacion = 92001")))

        'Al volver a abrirla, la casilla guardada sale marcada
        PulsarMenu(p, "Seleccionar_secundarios_sin_caracteristicas", "5")
        Assert.True(ControlesDe(Of CheckBox)(Panel(p).Panel1).First(Function(c) c.Name = "ck_92003").Checked)
        ' The refresh button is pressed only to run its handler against the saved data, and
        ' nothing is asserted after it.
        Pulsar(BotonDe(Panel(p).Panel1, "bt_refrescar_documentacion"))
        CerrarVentanas()
    End Sub

    'Procesos propios de las pruebas de categorías, subperiodos y subcapítulo
    Private Const SECUNDARIOS_A As Integer = 92012
    Private Const SECUNDARIOS_B As Integer = 92013

    <Fact>
    Public Sub Categorias_guardan_solicitado_y_reserva_que_se_ven_al_reabrir_la_pestaña()
        CrearProceso(SECUNDARIOS_A, "PRUEBA PROCESOS SECUNDARIOS A")
        ' Clearing earlier category rows makes the values typed below the only non-empty boxes
        ' that should appear later.
        Ejecutar($"DELETE FROM cptcn_datos_caracteristicas_categorias WHERE id_proceso_seleccion = {SECUNDARIOS_A}")
        Dim p = Principal()
        AbrirProceso(p, SECUNDARIOS_A)
        PulsarMenu(p, "Seleccionar_secundarios_sin_caracteristicas", "2")
        Dim cajas = ControlesDe(Of TextBox)(Panel(p).Panel1)
        For Each valor In {"bt_1_requerido=5", "bt_1_reserva=2", "bt_3_requerido=3", "bt_3_reserva=1"}
            ' Each "name=value" pair is split on '=': the part before names the text box and the
            ' part after is typed into it.
            cajas.First(Function(t) t.Name = valor.Split("="c)(0)).Text = valor.Split("="c)(1)
        Next
        Pulsar(BotonDe(Panel(p).Panel1, "bt_guardar_categorias"))

        'En otra ventana, reabierta la pestaña del proceso, las dos categorías muestran lo guardado
        p = Principal()
        AbrirProceso(p, SECUNDARIOS_A)
        PulsarMenu(p, "Seleccionar_secundarios_sin_caracteristicas", "2")
        ' Only the non-empty boxes are compared, in the order ControlesDe returns them.
        Assert.Equal({"bt_1_requerido=5", "bt_1_reserva=2", "bt_3_requerido=3", "bt_3_reserva=1"},
                     ControlesDe(Of TextBox)(Panel(p).Panel1).Where(Function(t) t.Text <> "").Select(Function(t) t.Name & "=" & t.Text).ToArray)
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Subperiodos_guardan_dos_subperiodos_de_un_proceso_y_con_dos_procesos_solo_avisan()
        CrearProceso(SECUNDARIOS_A, "PRUEBA PROCESOS SECUNDARIOS A")
        CrearProceso(SECUNDARIOS_B, "PRUEBA PROCESOS SECUNDARIOS B")
        ' These subperiod ids are cleared first so that each save below starts from nothing.
        Ejecutar("DELETE FROM cptcn_subperiodos WHERE id_subperiodo IN (92101, 92102, 92103)")
        Dim p = Principal()
        ' The tag picks the subperiod panel among the menu buttons named
        ' crear_panel_submenu_sin_tabpage.
        PulsarMenu(p, "crear_panel_submenu_sin_tabpage", "92001")
        Dim tlp = ControlesDe(Of TableLayoutPanel)(Panel(p).Panel1).First(Function(t) t.Name.StartsWith("tlp_"))
        ' Single requires exactly one grid in the subperiod panel.
        Dim rejilla = ControlesDe(Of DataGridView)(Panel(p).Panel1).Single
        ' Selects exactly the rows whose id is in the given array and clears every other row.
        Dim Elegir = Sub(ids As Integer())
                         For Each r As DataGridViewRow In rejilla.Rows
                             r.Selected = ids.Contains(CInt(r.Cells("id_proceso_seleccion").Value))
                         Next
                     End Sub
        Elegir({SECUNDARIOS_A})
        'El 92102 se guarda dos veces: la segunda sustituye a la primera
        For Each par In {(92101, 1), (92102, 3), (92102, 2)}
            Combo(tlp, "Subperiodo").Text = CStr(par.Item1)
            ' Each subperiod runs from day 1 to day 20 of the paired month. The second save of
            ' 92102 uses month 2, and that is the one expected below.
            Fecha(tlp, "Inicio_subperiodo").Value = New Date(2027, par.Item2, 1)
            Fecha(tlp, "Fin_subperiodo").Value = New Date(2027, par.Item2, 20)
            Pulsar(BotonDe(tlp, "bt_guardar_subperiodo"))
        Next
        Dim filas = Consulta($"SELECT id_subperiodo, f_inicio, f_fin FROM cptcn_subperiodos WHERE f_eliminar IS NULL AND id_proceso_seleccion = {SECUNDARIOS_A} ORDER BY id_subperiodo")
        ' Only two live rows may remain, and 92102 must carry the dates of its last save.
        Assert.Equal({"92101:01/01/2027:20/01/2027", "92102:01/02/2027:20/02/2027"},
                     filas.Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)}:{CDate(r(1)):dd/MM/yyyy}:{CDate(r(2)):dd/MM/yyyy}").ToArray)

        'Con dos procesos elegidos, el aviso del programa y nada guardado
        Elegir({SECUNDARIOS_A, SECUNDARIOS_B})
        Combo(tlp, "Subperiodo").Text = "92103"
        Dim textos = Contestando(Sub() Pulsar(BotonDe(tlp, "bt_guardar_subperiodo")))
        Assert.Contains(textos, Function(t) t.Contains("Solo puede seleccionar un proceso"))
        ' Nothing may be written for the new subperiod id or for the second process.
        Assert.Equal(0L, CLng(Escalar($"SELECT COUNT(*) FROM cptcn_subperiodos WHERE id_subperiodo = 92103 OR id_proceso_seleccion = {SECUNDARIOS_B}")))
        CerrarVentanas()
        ' The subperiods are cleaned up again after the windows are closed.
        Ejecutar("DELETE FROM cptcn_subperiodos WHERE id_subperiodo IN (92101, 92102, 92103)")
    End Sub

    <Fact>
    Public Sub Añadir_subcapitulo_tras_abrir_categorias_lo_guarda_y_lo_muestra_en_la_estructura()
        CrearProceso(SECUNDARIOS_A, "PRUEBA PROCESOS SECUNDARIOS A")
        Dim nombre = "PRUEBA SUBCAPITULO " & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
        Dim p = Principal()
        AbrirProceso(p, SECUNDARIOS_A)
        PulsarMenu(p, "Seleccionar_secundarios_sin_caracteristicas", "2")
        ' The categories panel shows no group box yet, so the subchapter group checked below comes
        ' from adding the subchapter.
        Assert.Empty(ControlesDe(Of GroupBox)(Panel(p).Panel1))

        ' The queued text answers the prompt for the subchapter name, and the confirmation text is
        ' collected.
        Dim textos = Contestando(Sub() PulsarMenu(p, "Añadir_subcapitulo"), New Queue(Of String)({nombre}))
        Assert.Contains(textos, Function(t) t.Contains("Se ha añadido un nuevo subcapitulo"))
        Assert.Equal(1L, CLng(Escalar($"SELECT COUNT(*) FROM cptcn_subcapitulos WHERE f_eliminar IS NULL AND id_proceso_seleccion = {SECUNDARIOS_A} AND cod_subcapitulo = '{nombre}'")))
        Dim subcapitulos = ControlesDe(Of GroupBox)(Panel(p).Panel1).First(Function(g) g.Text = "SUBCAPITULOS")
        ' The new subchapter appears as a button inside the SUBCAPITULOS group of the open panel.
        Assert.Contains(nombre, ControlesDe(Of Button)(subcapitulos).Select(Function(b) b.Text))
        CerrarVentanas()
        Ejecutar($"DELETE FROM cptcn_subcapitulos WHERE id_proceso_seleccion = {SECUNDARIOS_A}")
    End Sub

    <Fact>
    Public Sub Panel_generico_con_pestaña_abre_la_pestaña_del_asunto_con_su_panel_y_su_rejilla()
        Dim p = Principal()
        PulsarMenu(p, "crear_panel_submenu_con_tabpage")
        Dim tp = p.seleccionar_tabpage_activo(p.seleccionar_tcinicio(p.spc_gestion_principal))
        ' The generic tab's text ends in "#PROCESOS".
        Assert.EndsWith("#PROCESOS", tp.Text)
        Dim spc = Panel(p)
        Assert.False(spc.Panel1Collapsed)
        Assert.Contains("bt_nuevo_proceso", ControlesDe(Of Button)(spc.Panel1).Select(Function(b) b.Name))
        Dim rejillas = ControlesDe(Of DataGridView)(spc)
        ' The tab holds exactly two grids, and both must list process 1.
        Assert.Equal(2, rejillas.Count)
        Assert.All(rejillas, Sub(g) Assert.Contains(1, Ids(g)))

        'Pulsarlo otra vez no abre otra pestaña
        Dim pestañas = p.seleccionar_tcinicio(p.spc_gestion_principal).TabPages.Count
        PulsarMenu(p, "crear_panel_submenu_con_tabpage")
        Assert.Equal(pestañas, p.seleccionar_tcinicio(p.spc_gestion_principal).TabPages.Count)
        CerrarVentanas()
    End Sub

    '================================================================ estructura, candidatos y ficha

    Private Const ESTRUCTURA As Integer = 92020

    'Proceso con su nodo raíz y su subcapítulo "generico"; lo que colgaba de la raíz se da de baja
    Friend Shared Sub ProcesoConRaiz(id As Integer, nombre As String)
        CrearProceso(id, nombre)
        ' The root, its node and the default subchapter are created only when the process has no
        ' root yet, so repeated calls keep one of each.
        If CLng(Escalar($"SELECT COUNT(*) FROM cptcn_nodo_estructura WHERE id_padre IS NULL AND id_proceso_seleccion = {id}")) = 0 Then
            Ejecutar($"INSERT INTO cptcn_nodos (tabla, campo_id, tag, nombre, id_proceso_seleccion, e_crear) VALUES ('cptcn_proceso_seleccion', 'id_proceso_seleccion', '0', '{nombre}', {id}, 1)")
            ' MAX(id_nodo) picks the newest tag-0 node of the process, which is the one just
            ' inserted.
            Ejecutar($"INSERT INTO cptcn_nodo_estructura (id_proceso_seleccion, id_nodo, id_padre, orden, e_crear) SELECT {id}, MAX(id_nodo), NULL, 0, 1 FROM cptcn_nodos WHERE id_proceso_seleccion = {id} AND tag = '0'")
            ' This gives the same "generico" subchapter that creating a process through the panel
            ' produces.
            Ejecutar($"INSERT INTO cptcn_subcapitulos (cod_subcapitulo, id_proceso_seleccion, e_crear) VALUES ('generico {nombre}', {id}, 1)")
        End If
        ' Every structure row except the root is soft-deleted, and so is every listado of the
        ' process. Each test then starts from a bare root.
        Ejecutar($"UPDATE cptcn_nodo_estructura SET f_eliminar = NOW() WHERE f_eliminar IS NULL AND id_padre IS NOT NULL AND id_proceso_seleccion = {id}")
        Ejecutar($"UPDATE cptcn_listados SET f_eliminar = NOW() WHERE f_eliminar IS NULL AND id_proceso_seleccion = {id}")
    End Sub

    Friend Shared Function Arbol(p As SeleccionPersonal) As TreeView
        ' The structure tree is taken as the last TreeView in Panel1.
        Return ControlesDe(Of TreeView)(Panel(p).Panel1).Last
    End Function

    Friend Shared Function Nodos(tree As TreeView) As List(Of TreeNode)
        Dim lista As New List(Of TreeNode)
        ' The walk is depth-first with an explicit stack and reaches every node. Children are
        ' pushed in order and popped in reverse, so a root with children A then B yields root, B,
        ' A.
        Dim pila As New Stack(Of TreeNode)(tree.Nodes.Cast(Of TreeNode))
        While pila.Count > 0
            Dim n = pila.Pop
            lista.Add(n)
            For Each h As TreeNode In n.Nodes
                pila.Push(h)
            Next
        End While
        Return lista
    End Function

    Friend Shared Function Nodo(p As SeleccionPersonal, texto As String) As TreeNode
        ' The match is on a prefix because node texts may carry a suffix, such as a date. When
        ' several nodes match, the first in the order Nodos produces wins.
        Return Nodos(Arbol(p)).First(Function(n) n.Text.StartsWith(texto))
    End Function

    'Botón de un grupo de la estructura, pulsado con MouseDown como lo une configurar_proyecto
    Friend Shared Sub PulsarEstructura(p As SeleccionPersonal, grupo As String, texto As String, Optional boton As MouseButtons = MouseButtons.Left)
        ' The group box is found by its caption and the button by its text, both within Panel1 of
        ' the active tab.
        Dim gb = ControlesDe(Of GroupBox)(Panel(p).Panel1).First(Function(g) g.Text = grupo)
        Dim bt = ControlesDe(Of Button)(gb).First(Function(b) b.Text = texto)
        ' The structure buttons are driven through MouseDown, so OnMouseDown is invoked with the
        ' chosen button. Right is used for the empty-slot prompt.
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(bt, {New MouseEventArgs(boton, 1, 5, 5, 0)})
    End Sub

    Friend Shared Sub ClicNodo(p As SeleccionPersonal, n As TreeNode, Optional boton As MouseButtons = MouseButtons.Left)
        Dim args As New TreeNodeMouseClickEventArgs(n, boton, 1, 5, 5)
        ' The right-button handler and ver_datos_empleado both receive the same node click, in
        ' this order. Clicking a node this way makes it the parent for the structure button
        ' pressed next.
        p.rightbutton_treeview(n.TreeView, args)
        p.ver_datos_empleado(n.TreeView, args)
    End Sub

    'Candidato de la rejilla de la pestaña del proceso, añadido con "Añadir a proceso" bajo el nodo elegido
    Friend Shared Sub AñadirCandidato(p As SeleccionPersonal, padre As TreeNode, cod As Integer)
        ' The parent node is clicked first so that the candidate is added under it.
        ClicNodo(p, padre)
        ' The candidate search grid is the one with a codigo column among the Panel2 grids.
        Dim dgv = ControlesDe(Of DataGridView)(Panel(p).Panel2).First(Function(g) g.Columns.Contains("codigo"))
        Dim fila = dgv.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("codigo").Value) = cod).Index
        ' A right click on the candidate's row, in column 1, sets up the context menu action that
        ' follows.
        p.rightbutton_menu_candidatos(dgv, New DataGridViewCellMouseEventArgs(1, fila, 5, 5, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)))
        Contestando(Sub() p.añadir_nodo_empleado())
        ' ToList copies OpenForms before the Listado windows are disposed. Disposing them changes
        ' the collection, which would break the enumeration.
        For Each f In Application.OpenForms.OfType(Of Listado).ToList
            f.Dispose()
        Next
    End Sub

    Friend Shared Function FilaListado(id_proceso As Integer, cod As Integer) As DataRow
        ' Single requires exactly one live listado row for this process and employee, and throws
        ' on zero or several.
        Return Consulta($"SELECT * FROM cptcn_listados WHERE f_eliminar IS NULL AND id_proceso_seleccion = {id_proceso} AND cod_empleado = {cod}").Rows.Cast(Of DataRow).Single
    End Function

    <Fact>
    Public Sub Estructura_del_proceso_con_candidatos_orden_y_hueco_vacio()
        ProcesoConRaiz(ESTRUCTURA, "PRUEBA PROCESOS ESTRUCTURA")
        Dim p = Principal()
        AbrirProceso(p, ESTRUCTURA)
        Dim raiz = Arbol(p).Nodes(0)
        Assert.Equal("0", CStr(raiz.Tag))
        ' ProcesoConRaiz left the root with no children.
        Assert.Equal(0, raiz.Nodes.Count)

        'Raíz > subcapítulo > turno > categoría
        ClicNodo(p, raiz)
        PulsarEstructura(p, "SUBCAPITULOS", "generico PRUEBA PROCESOS ESTRUCTURA")
        ClicNodo(p, Nodo(p, "generico PRUEBA"))
        PulsarEstructura(p, "TURNOS", "TARDE")
        ClicNodo(p, Nodo(p, "TARDE"))
        PulsarEstructura(p, "CATEGORIA", "TUBERO")
        Dim arbol_bd = Consulta($"SELECT n.tag FROM cptcn_nodo_estructura AS e JOIN cptcn_nodos AS n ON n.id_nodo = e.id_nodo WHERE e.f_eliminar IS NULL AND e.id_proceso_seleccion = {ESTRUCTURA} ORDER BY e.id_estructura")
        ' The tags are listed in insertion order: the root, then one tag for each level added.
        Assert.Equal({"0", "2", "4", "3"}, arbol_bd.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray)

        'Una categoría no puede colgar de la raíz (bloqueo_nodo con la lista fija de la raíz)
        ClicNodo(p, raiz)
        Dim textos = Contestando(Sub() PulsarEstructura(p, "CATEGORIA", "AYUDANTE"))
        Assert.Contains(textos, Function(t) t.Contains("no se puede insertar"))
        ' The refused insert leaves the four structure rows unchanged.
        Assert.Equal(4L, CLng(Escalar($"SELECT COUNT(*) FROM cptcn_nodo_estructura WHERE f_eliminar IS NULL AND id_proceso_seleccion = {ESTRUCTURA}")))

        'Dos candidatos de la búsqueda bajo la categoría, con su listado
        Dim categoria = Nodo(p, "TUBERO")
        AñadirCandidato(p, categoria, 92001)
        AñadirCandidato(p, categoria, 92002)
        Assert.Equal(2, categoria.Nodes.Count)
        Dim l1 = FilaListado(ESTRUCTURA, 92001)
        ' The listado takes its category and turn from the node's ancestors, TUBERO and TARDE.
        Assert.Equal(3, CInt(l1("id_categoria")))
        Assert.Equal(2, CInt(l1("id_turno")))

        'Cambiar orden: la ventana Ordenar_Nodo_Arbol intercambia los dos y el árbol refrescado lo sigue
        ClicNodo(p, categoria)
        p.ordenar_nodo()
        Dim orden = Ventana(Of Ordenar_Nodo_Arbol)()
        For Each r As DataRow In orden.dt.Rows
            ' 3 minus the current order swaps two entries: order 1 becomes 2 and order 2 becomes
            ' 1.
            r("nuevo_orden") = 3 - CInt(r("orden_actual"))
        Next
        Contestando(Sub() orden.bt_ordenar.PerformClick())
        ' The first candidate's structure row now holds order 2, so subtracting 1 gives 1.
        Assert.Equal(1, CInt(Escalar($"SELECT orden FROM cptcn_nodo_estructura WHERE f_eliminar IS NULL AND id_estructura = {CInt(l1("id_estructura"))}")) - 1)
        PulsarMenu(p, "refrescar_arbol")
        ' After the refresh the tree follows the new order, so the other candidate comes first
        ' under the category.
        Assert.StartsWith("PROCESOS PRUEBA, BEATRIZ", Nodo(p, "TUBERO").Nodes(0).Text)

        'Hueco vacío: botón derecho sobre PENDIENTE DEFINIR, uno; luego "Definir Empleado Vacio" con fecha
        ClicNodo(p, Nodo(p, "TUBERO"))
        ' The queued "1" answers how many empty slots to add.
        Contestando(Sub() PulsarEstructura(p, "EMPLEADO_VACIO", "PENDIENTE DEFINIR", MouseButtons.Right), New Queue(Of String)({"1"}))
        Dim hueco = Nodo(p, "PENDIENTE DEFINIR")
        ' The empty slot carries tag "1001".
        Assert.Equal("1001", CStr(hueco.Tag))
        ClicNodo(p, hueco, MouseButtons.Right)
        ' The menu handler is called directly, with no sender, after the right click on the slot.
        p.llamar_definir_empleado_vacio(Nothing, EventArgs.Empty)
        Dim definir = Ventana(Of Form_empl_pte_definir)()
        ' The checked node is the slot that Fecha_incorp fills in.
        hueco.Checked = True
        definir.dtp_fecha.Value = New Date(2027, 3, 1)
        textos = Contestando(Sub() definir.Fecha_incorp.PerformClick())
        Assert.Contains(textos, Function(t) t.Contains("1 empleados vacios"))
        ' The slot node's Name holds its id_estructura, which is used here to find its listado.
        Dim vacio = Consulta($"SELECT inicio, cod_empleado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_estructura = {CInt(hueco.Name)}").Rows(0)
        Assert.Equal(New Date(2027, 3, 1), CDate(vacio("inicio")))
        ' An empty slot has a start date but no employee code.
        Assert.True(IsDBNull(vacio("cod_empleado")))
        Assert.StartsWith("PENDIENTE DEFINIR 01/03/2027", hueco.Text)
        CerrarVentanas()
    End Sub

    ''' <summary>Proceso ESTRUCTURA con subcapítulo, turnos TARDE y NOCHE, TUBERO en TARDE y los candidatos 92001 y 92002 en él.</summary>
    Private Function EstructuraConDosCandidatos() As SeleccionPersonal
        ProcesoConRaiz(ESTRUCTURA, "PRUEBA PROCESOS ESTRUCTURA")
        Dim p = Principal()
        AbrirProceso(p, ESTRUCTURA)
        ClicNodo(p, Arbol(p).Nodes(0))
        PulsarEstructura(p, "SUBCAPITULOS", "generico PRUEBA PROCESOS ESTRUCTURA")
        ClicNodo(p, Nodo(p, "generico PRUEBA"))
        PulsarEstructura(p, "TURNOS", "TARDE")
        ' The subchapter is clicked again so that NOCHE becomes a sibling of TARDE rather than its
        ' child.
        ClicNodo(p, Nodo(p, "generico PRUEBA"))
        PulsarEstructura(p, "TURNOS", "NOCHE")
        ClicNodo(p, Nodo(p, "TARDE"))
        PulsarEstructura(p, "CATEGORIA", "TUBERO")
        AñadirCandidato(p, Nodo(p, "TUBERO"), 92001)
        AñadirCandidato(p, Nodo(p, "TUBERO"), 92002)
        Return p
    End Function

    <Fact>
    Public Sub Arrastrar_borrar_y_dar_de_baja_nodos_del_arbol()
        Dim p = EstructuraConDosCandidatos()
        ClicNodo(p, Nodo(p, "NOCHE"))
        PulsarEstructura(p, "CATEGORIA", "AYUDANTE")

        'Arrastrar el primer candidato a AYUDANTE de NOCHE: nueva estructura allí y su listado con ese turno y categoría
        Dim tree = Arbol(p)
        Dim candidato = Nodo(p, "PROCESOS PRUEBA, ALBERTO")
        tree.SelectedNode = Nodo(p, "AYUDANTE")
        ' The selected node acts as the drop target. The dragged node is wrapped in a DataObject
        ' with Move as both the allowed and the chosen effect.
        p.trw_DragDrop(tree, New DragEventArgs(New DataObject(candidato), 0, 0, 0, DragDropEffects.Move, DragDropEffects.Move))
        Assert.Same(Nodo(p, "AYUDANTE"), candidato.Parent)
        ' The moved listado takes the turn and category of its new ancestors.
        Assert.Equal(3, CInt(FilaListado(ESTRUCTURA, 92001)("id_turno")))
        Assert.Equal(4, CInt(FilaListado(ESTRUCTURA, 92001)("id_categoria")))

        'Soltar una categoría dentro de un candidato se rechaza
        tree.SelectedNode = Nodo(p, "PROCESOS PRUEBA, BEATRIZ")
        Dim textos = Contestando(Sub() p.trw_DragDrop(tree, New DragEventArgs(New DataObject(Nodo(p, "AYUDANTE")), 0, 0, 0, DragDropEffects.Move, DragDropEffects.Move)))
        Assert.Contains(textos, Function(t) t.Contains("no se puede insertar"))

        'Baja (menú PROCESO): el candidato marcado pasa a BAJAS > categoría y su listado queda con baja = 1
        'Los candidatos añadidos quedan marcados: se deja marcado solo el segundo
        For Each n In Nodos(tree)
            ' Every node is unchecked except the second candidate's.
            n.Checked = n.Text.StartsWith("PROCESOS PRUEBA, BEATRIZ")
        Next
        textos = Contestando(Sub() PulsarMenu(p, "bt_baja_Click"))
        Assert.Contains(textos, Function(t) t.Contains("satisfactoriamente"))
        Assert.Equal(1, CInt(FilaListado(ESTRUCTURA, 92002)("baja")))
        ' The join climbs from the candidate's listado to its structure row and from there to that
        ' row's parent node.
        Dim padres = Consulta($"SELECT n2.tag, n2.nombre FROM cptcn_listados AS l JOIN cptcn_nodo_estructura AS e ON e.id_estructura = l.id_estructura
                               JOIN cptcn_nodo_estructura AS e2 ON e2.id_estructura = e.id_padre JOIN cptcn_nodos AS n2 ON n2.id_nodo = e2.id_nodo
                               WHERE l.f_eliminar IS NULL AND l.cod_empleado = 92002 AND l.id_proceso_seleccion = {ESTRUCTURA}").Rows(0)
        ' The parent carries tag "3", the tag the category level had in the structure test.
        Assert.Equal("3", CStr(padres("tag")))
        ' The first candidate was not checked, so its listado keeps baja 0.
        Assert.Equal(0, CInt(FilaListado(ESTRUCTURA, 92001)("baja")))

        'Eliminar (menú del árbol): borra el nodo marcado, sus hijos y su listado
        PulsarMenu(p, "refrescar_arbol")
        Dim noche = Nodo(p, "NOCHE")
        noche.Checked = True
        ClicNodo(p, noche, MouseButtons.Right)
        ' eliminar_nodo is private, so it is invoked by reflection, and ContestandoSi gives the
        ' confirmation.
        textos = ContestandoSi(Sub() GetType(SeleccionPersonal).GetMethod("eliminar_nodo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(p, Nothing))
        ' The first candidate sat under NOCHE, so deleting NOCHE removes its live listado as well.
        Assert.Empty(Consulta($"SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND cod_empleado = 92001 AND id_proceso_seleccion = {ESTRUCTURA}").Rows)
        Assert.DoesNotContain(Nodos(Arbol(p)), Function(n) n.Text.StartsWith("NOCHE"))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Panel_del_candidato_se_llena_al_pulsar_un_empleado_y_sus_botones_cambian_el_listado()
        Dim p = EstructuraConDosCandidatos()

        ' Panel2 must hold exactly one candidate panel.
        Dim candidatos = ControlesDe(Of empleados_para_proceso)(Panel(p).Panel2).Single
        Dim candidato = Nodo(p, "PROCESOS PRUEBA, ALBERTO")
        ClicNodo(p, candidato)
        ' The search box shows the employee code padded to six digits in parentheses.
        Assert.StartsWith("(092001)", candidatos.tb_buscar_empleado.Text)

        ' The confirm, zone and incorporated buttons act on the checked candidate.
        candidato.Checked = True
        Contestando(Sub() candidatos.bt_confirmado.PerformClick())
        Assert.Equal("Confirmado", CStr(FilaListado(ESTRUCTURA, 92001)("confirmado")))
        ' The zone button saves the text of the observations box.
        candidatos.tb_observaciones.Text = "ZONA SUR"
        Contestando(Sub() candidatos.bt_zona.PerformClick())
        Assert.Equal("ZONA SUR", CStr(FilaListado(ESTRUCTURA, 92001)("zona")))
        Contestando(Sub() candidatos.bt_incorporado.PerformClick())
        Assert.Equal(1, CInt(FilaListado(ESTRUCTURA, 92001)("incorporado")))
        CerrarVentanas()
    End Sub

    'Panel del candidato del proceso con el empleado escrito en su buscador y "Seleccionar" pulsado
    Private Function PanelConEmpleado(cod As Integer) As empleados_para_proceso
        ProcesoConRaiz(ESTRUCTURA, "PRUEBA PROCESOS ESTRUCTURA")
        Dim p = Principal()
        AbrirProceso(p, ESTRUCTURA)
        Dim candidatos = ControlesDe(Of empleados_para_proceso)(Panel(p).Panel2).Single
        ' The {cod:000000} format builds the same text the panel shows for a node, so 92001
        ' becomes "(092001) EMPLEADO".
        candidatos.tb_buscar_empleado.Text = $"({cod:000000}) EMPLEADO"
        Contestando(Sub() candidatos.bt_seleccionar_empleado.PerformClick())
        Return candidatos
    End Function

    <Fact>
    Public Sub Panel_del_candidato_no_cuenta_las_incidencias_eliminadas()
        ' Rows from earlier runs are removed so that each run inserts exactly one live and one
        ' soft-deleted incident.
        Ejecutar("DELETE FROM cptcn_incidencias WHERE titulo = 'PRUEBA CUENTA' AND cod_empleado = 92001")
        Ejecutar("INSERT INTO cptcn_incidencias (cod_empleado, abierta_por, f_incidencia, titulo, e_crear, f_eliminar) VALUES
                  (92001, 1, '2025-03-14', 'PRUEBA CUENTA', 1, NULL), (92001, 1, '2025-04-14', 'PRUEBA CUENTA', 1, NOW())")
        ' The expected figure is the live count taken straight from the database, so any other
        ' live incident of the employee is counted too.
        Dim activas = CLng(Escalar("SELECT COUNT(*) FROM cptcn_incidencias WHERE f_eliminar IS NULL AND cod_empleado = 92001"))
        Assert.Equal(CStr(activas), PanelConEmpleado(92001).lb_cuenta_incidencias.Text)
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Panel_del_candidato_muestra_el_detalle_de_la_llamada_aunque_no_sea_su_primera_caracteristica()
        Ejecutar("DELETE c, d FROM cptcn_conversacion AS c JOIN cptcn_datos_caracteristicas_conversacion AS d ON d.id_conversacion = c.id_conversacion WHERE c.cod_empleado = 92001 AND d.valor = 'DETALLE PRUEBA'")
        ' The statements share one query: LAST_INSERT_ID is kept in @c for both characteristic
        ' rows, and the final SELECT returns it. Characteristic 8 is inserted second, after 11.
        Dim id = CInt(Consulta($"INSERT INTO cptcn_conversacion (cod_empleado, id_proceso_seleccion, id_asunto, e_crear) VALUES (92001, {ESTRUCTURA}, 1, 1);
                               SET @c = LAST_INSERT_ID();
                               INSERT INTO cptcn_datos_caracteristicas_conversacion (id_conversacion, id_caracteristica, id_valor, valor, e_crear) VALUES (@c, 11, 0, 'no_contesta', 1), (@c, 8, 0, 'DETALLE PRUEBA', 1);
                               SELECT @c").Rows(0)(0))
        ' The call grid is bound through a BindingSource whose source is a DataTable.
        Dim llamadas = CType(CType(PanelConEmpleado(92001).dtg_llamadas.DataSource, BindingSource).DataSource, DataTable)
        ' The detail column must hold characteristic 8 even though it is not the first
        ' characteristic of the conversation.
        Assert.Equal("DETALLE PRUEBA", CStr(llamadas.Rows.Cast(Of DataRow).Single(Function(r) CInt(r("id_conversacion")) = id)("detalle_llamada")))
        CerrarVentanas()
    End Sub

    'Botón verde del panel del candidato: la rueda lo lleva a la entrada "(id) ..." y el clic lo marca
    Private Shared Sub ElegirVerde(bt As Button, id As Integer)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' At most ten wheel steps are tried. When none of them reaches the entry, the click still
        ' happens on whatever is showing.
        For i = 1 To 10
            If bt.Text.StartsWith($"({id})") Then Exit For
            ' A delta of -120 is one wheel notch down, which moves the button to the next entry.
            GetType(Control).GetMethod("OnMouseWheel", flags).Invoke(bt, {New MouseEventArgs(MouseButtons.None, 0, 5, 5, -120)})
        Next
        GetType(Control).GetMethod("OnMouseClick", flags).Invoke(bt, {Clic()})
    End Sub

    'Marca los candidatos, pone en verde el subcapítulo y el turno NOCHE y pulsa Mover Empleado; devuelve el subcapítulo
    Private Function MoverCandidatosANoche(p As SeleccionPersonal) As Integer
        For Each n In Nodos(Arbol(p))
            ' Every node tagged "1000" is checked and every other node is unchecked.
            n.Checked = CStr(n.Tag) = "1000"
        Next
        Dim candidatos = ControlesDe(Of empleados_para_proceso)(Panel(p).Panel2).Single
        ' MAX picks the newest subchapter of the process.
        Dim subcapitulo = CInt(Escalar($"SELECT MAX(id_subcapitulo) FROM cptcn_subcapitulos WHERE id_proceso_seleccion = {ESTRUCTURA}"))
        ElegirVerde(candidatos.bt_subcapitulo_observ, subcapitulo)
        ' 3 is the turn id that the listado took after the earlier drop under NOCHE.
        ElegirVerde(candidatos.bt_turno_observ, 3)
        Contestando(Sub() candidatos.bt_mover_empleado.PerformClick())
        Return subcapitulo
    End Function

    <Fact>
    Public Sub Mover_empleado_lleva_los_marcados_al_turno_elegido()
        Dim p = EstructuraConDosCandidatos()
        Dim subcapitulo = MoverCandidatosANoche(p)
        For Each cod In {92001, 92002}
            Dim l = FilaListado(ESTRUCTURA, cod)
            Assert.Equal(3, CInt(l("id_turno")))
            Assert.Equal(subcapitulo, CInt(l("id_subcapitulo")))
        Next
        ' The first 24 characters drop the suffix of each node's text, and sorting removes any
        ' dependence on node order.
        Assert.Equal({"PROCESOS PRUEBA, ALBERTO", "PROCESOS PRUEBA, BEATRIZ"}, Nodo(p, "NOCHE").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text.Substring(0, 24)).OrderBy(Function(t) t).ToArray)
        Assert.Empty(Nodo(p, "TUBERO").Nodes)
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Mover_empleado_sin_listado_vigente_mueve_los_demas_sin_fallar()
        Dim p = EstructuraConDosCandidatos()
        ' The first candidate's listado is soft-deleted before moving, so the move has to skip it
        ' and still update the other candidate.
        Ejecutar($"UPDATE cptcn_listados SET f_eliminar = Now() WHERE id_proceso_seleccion = {ESTRUCTURA} AND cod_empleado = 92001")
        MoverCandidatosANoche(p)
        Assert.Equal(3, CInt(FilaListado(ESTRUCTURA, 92002)("id_turno")))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Candidatos_filtran_y_paginan_y_el_listado_muestra_los_empleados_del_proceso()
        Dim p = Principal()
        PulsarMenu(p, "submenu_candidato")
        Dim spc = Panel(p)
        Dim pag = ControlesDe(Of dgv_paginado)(spc.Panel2).Single
        Assert.Contains(92002, pag.dgv_datos.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("codigo").Value)))
        Assert.Contains("En Cartera", pag.dgv_datos.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("estado_empleado").Value)))

        'CAND deja solo los candidatos sin histórico
        Pulsar(ControlesDe(Of Button)(spc.Panel1).First(Function(b) b.Text = "CAND"))
        ' The paginated grid is fetched again after filtering instead of reusing the earlier
        ' reference.
        pag = ControlesDe(Of dgv_paginado)(spc.Panel2).Single
        Assert.Contains(92002, pag.dgv_datos.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("codigo").Value)))
        Assert.All(pag.dgv_datos.Rows.Cast(Of DataGridViewRow), Sub(r) Assert.Equal("Sin Histórico", CStr(r.Cells("estado_empleado").Value)))

        'Páginas de 2 registros: la segunda página empieza en el tercero
        Dim total = pag.dt_copy.Rows.Count
        pag.tb_registros_pg.Text = "2"
        ' The page size is applied when the text box loses focus, so OnLostFocus is invoked to
        ' trigger it.
        GetType(Control).GetMethod("OnLostFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pag.tb_registros_pg, {EventArgs.Empty})
        Assert.Equal(2, pag.dgv_datos.Rows.Count)
        ' The page count is the total divided by the page size, rounded up. For example, 5 rows
        ' give 3 pages.
        Assert.Equal(CStr(Math.Ceiling(total / 2)), pag.lb_total.Text)
        pag.bt_siguiente.PerformClick()
        Assert.Equal("2", pag.lb_pagina.Text)
        ' Page 2 starts at index 2 of the full copy, which is the third record.
        Assert.Equal(CStr(pag.dt_copy.Rows(2)("codigo")), CStr(pag.dgv_datos.Rows(0).Cells("codigo").Value))
        CerrarVentanas()

        'Listado: desde la pestaña de un proceso, sus empleados
        p = Principal()
        AbrirProceso(p, 1)
        PulsarMenu(p, "submenu_listado")
        Dim tp = p.seleccionar_tabpage_activo(p.seleccionar_tcinicio(p.spc_gestion_principal))
        ' The listado tab opened from process 1 is named "1#3".
        Assert.Equal("1#3", tp.Name)
        Dim codigos = ControlesDe(Of dgv_paginado)(tp).Single.dgv_datos.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("codigo").Value)).ToList
        Assert.Contains(1001, codigos)
        Assert.Contains(1005, codigos)
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Ficha_del_candidato_guarda_conversacion_y_baja_definitiva()
        ProcesoConRaiz(ESTRUCTURA, "PRUEBA PROCESOS ESTRUCTURA")
        ' Earlier definitive leaves of this employee are soft-deleted, so the single value read
        ' later comes from this run.
        Ejecutar("UPDATE cptcn_bajasdefinitivas SET f_eliminar = NOW() WHERE f_eliminar IS NULL AND cod_empleado = 92002")
        Dim p = Principal()
        AbrirProceso(p, ESTRUCTURA)
        Dim dgv = ControlesDe(Of DataGridView)(Panel(p).Panel2).First(Function(g) g.Columns.Contains("codigo"))
        Dim fila = dgv.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("codigo").Value) = 92002).Index
        ' The record opens as a tab named after the employee code.
        p.ficha_individual(dgv, New DataGridViewCellEventArgs(1, fila))
        Dim ficha = p.seleccionar_tabpage_activo(p.seleccionar_tcinicio(p.spc_gestion_principal))
        Assert.Equal("92002", ficha.Name)
        Assert.Equal({"Llamadas", "Procesos", "Listados", "Incidencias"}, ControlesDe(Of TabControl)(ficha).Single.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToArray)

        Dim nueva = ControlesDe(Of Button)(ficha).First(Function(b) CStr(b.Tag) = "crear_conversacion")
        Contestando(Sub() Pulsar(nueva))
        ' After the press, the button's text begins with the new conversation id, followed by '#'.
        Dim id = CInt(nueva.Text.Split("#"c)(0))
        Assert.Equal(ESTRUCTURA, CInt(Escalar($"SELECT id_proceso_seleccion FROM cptcn_conversacion WHERE id_conversacion = {id} AND cod_empleado = 92002")))

        Dim nota = ControlesDe(Of TextBox)(ficha).First
        nota.Text = "Disponible en marzo"
        ' The note is saved when its box is left, so OnLeave is invoked after the text is set.
        GetType(Control).GetMethod("OnLeave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(nota, {EventArgs.Empty})
        Pulsar(ControlesDe(Of Button)(ficha).First(Function(b) b.Text = "no_contesta"))
        Pulsar(ControlesDe(Of Button)(ficha).First(Function(b) b.Text = "JUBILADO"))
        Dim datos = Consulta($"SELECT id_caracteristica, valor FROM cptcn_datos_caracteristicas_conversacion WHERE f_eliminar IS NULL AND id_conversacion = {id} ORDER BY id_caracteristica")
        ' The note is stored as characteristic 8 and the two pressed buttons as 11 and 13, and
        ' each row keeps the button's text.
        Assert.Equal({"8:Disponible en marzo", "11:no_contesta", "13:JUBILADO"}, datos.Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)}:{r(1)}").ToArray)
        Assert.Equal(2, CInt(Escalar("SELECT id_causa FROM cptcn_bajasdefinitivas WHERE f_eliminar IS NULL AND cod_empleado = 92002")))
        'El histórico de llamadas de la ficha se refresca con la nueva
        Assert.Contains(id, ControlesDe(Of DataGridView)(ficha).First(Function(g) g.Columns.Contains("id_conversacion")).Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("id_conversacion").Value)))
        CerrarVentanas()
        ' The definitive leave written by this test is soft-deleted again after the windows are
        ' closed.
        Ejecutar("UPDATE cptcn_bajasdefinitivas SET f_eliminar = NOW() WHERE f_eliminar IS NULL AND cod_empleado = 92002")
    End Sub
End Class
