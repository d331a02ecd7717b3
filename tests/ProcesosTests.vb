''' <summary>
''' Procesos de selección de la ventana principal: lista (cerrar y reabrir), alta, modificación,
''' cambio de nombre, elementos secundarios y paneles genéricos, llamados como los llaman sus botones.
''' </summary>
Public Class ProcesosTests

    'Procesos propios de las pruebas (rango 92000-92999): uno para cerrar y reabrir, otro para modificar
    Private Const LISTA As Integer = 92010
    Private Const MODIFICAR As Integer = 92011

    Private Shared Sub Ejecutar(sql As String)
        Consulta(sql)
    End Sub

    Private Shared Sub CrearProceso(id As Integer, nombre As String)
        Ejecutar($"INSERT IGNORE INTO cptcn_proceso_seleccion (id_proceso_seleccion, cod_proceso_seleccion, id_asunto, visible, e_crear, f_crear) VALUES ({id}, '{nombre}', 1, '1', 1, NOW())")
        Ejecutar($"UPDATE cptcn_proceso_seleccion SET cod_proceso_seleccion = '{nombre}', visible = '1', id_asunto = 1 WHERE id_proceso_seleccion = {id}")
        Ejecutar($"INSERT INTO cptcn_datos_caracteristicas_proceso_seleccion (id_proceso_seleccion, id_caracteristica, id_valor, valor, e_crear, f_crear)
                   SELECT {id}, 1, 0, DATE_FORMAT(CURDATE(), '%Y-%m-%d'), 1, NOW() FROM DUAL WHERE NOT EXISTS
                   (SELECT 1 FROM cptcn_datos_caracteristicas_proceso_seleccion WHERE id_proceso_seleccion = {id} AND f_eliminar IS NULL)")
    End Sub

    Private Function Principal() As SeleccionPersonal
        CerrarVentanas()
        Dim p As New SeleccionPersonal With {._auth_id = DEMO}
        Contestando(Sub() p.Show())
        Return p
    End Function

    'Un clic de ratón como lo da Mono: Click con EventArgs vacíos y después MouseClick
    Private Shared Sub Pulsar(bt As Button)
        Dim tipo = GetType(Control)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        tipo.GetMethod("OnClick", flags).Invoke(bt, {EventArgs.Empty})
        tipo.GetMethod("OnMouseClick", flags).Invoke(bt, {Clic()})
    End Sub

    'Botón del menú (su Name es el método, su Tag el elemento)
    Private Shared Sub PulsarMenu(p As SeleccionPersonal, metodo As String, Optional tag As String = Nothing)
        Pulsar(p.TCmenus.TabPages.Cast(Of TabPage).SelectMany(Function(t) ControlesDe(Of Button)(t)).First(Function(b) b.Name = metodo AndAlso (tag Is Nothing OrElse CStr(b.Tag) = tag)))
    End Sub

    Private Shared Function Clic() As MouseEventArgs
        Return New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
    End Function

    Private Shared Function Panel(p As SeleccionPersonal) As SplitContainer
        Return p.seleccinar_splitcontainer_activo()
    End Function

    Private Shared Function BotonDe(c As Control, nombre As String) As Button
        Return ControlesDe(Of Button)(c).First(Function(b) b.Name = nombre)
    End Function

    'Rejilla de resultados de la pestaña activa (Panel2) y su fila del proceso, seleccionada
    Private Shared Function SeleccionarFila(p As SeleccionPersonal, id As Integer) As DataGridView
        Dim dgv = ControlesDe(Of DataGridView)(Panel(p).Panel2).Last
        dgv.ClearSelection()
        Dim fila = dgv.Rows.Cast(Of DataGridViewRow).FirstOrDefault(Function(r) CInt(r.Cells("id_proceso_seleccion").Value) = id)
        If fila IsNot Nothing Then fila.Selected = True
        Return dgv
    End Function

    Private Shared Function Ids(dgv As DataGridView) As List(Of Integer)
        Return dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("id_proceso_seleccion").Value)).ToList
    End Function

    <Fact>
    Public Sub Lista_de_procesos_cierra_y_reabre_un_proceso()
        CrearProceso(LISTA, "PRUEBA PROCESOS LISTA")
        Dim p = Principal()
        PulsarMenu(p, "filtro_inicio")
        Dim botones = Panel(p).Panel1
        Assert.Equal({"Cerrar Proceso", "Ver Procesos Cerrados", "Abrir Proceso", "Ver Procesos Abiertos"}, ControlesDe(Of Button)(botones).Select(Function(b) b.Text).ToArray)

        SeleccionarFila(p, LISTA)
        Pulsar(BotonDe(botones, "bt_cerrar_proceso"))
        Assert.Equal("0", CStr(Escalar($"SELECT visible FROM cptcn_proceso_seleccion WHERE id_proceso_seleccion = {LISTA}")))
        Assert.DoesNotContain(LISTA, Ids(SeleccionarFila(p, 1)))

        Pulsar(BotonDe(botones, "bt_ver_procesos_cerrados"))
        Assert.Contains(LISTA, Ids(SeleccionarFila(p, LISTA)))
        Pulsar(BotonDe(botones, "bt_abrir_proceso"))
        Assert.Equal("1", CStr(Escalar($"SELECT visible FROM cptcn_proceso_seleccion WHERE id_proceso_seleccion = {LISTA}")))
        Assert.DoesNotContain(LISTA, Ids(SeleccionarFila(p, 1)))

        Pulsar(BotonDe(botones, "bt_ver_procesos_abiertos"))
        Assert.Contains(LISTA, Ids(SeleccionarFila(p, 1)))
        CerrarVentanas()
    End Sub

    'Panel "Nuevo proceso": pulsa (MouseClick) los botones de las características dadas y rellena sus controles
    Private Shared Function PanelNuevoProceso(p As SeleccionPersonal, Optional caracteristicas As String() = Nothing) As TableLayoutPanel
        PulsarMenu(p, "crear_panel_submenu_sin_tabpage")
        Dim tlp = ControlesDe(Of TableLayoutPanel)(Panel(p).Panel1).First(Function(t) t.Name.StartsWith("tlp_"))
        For Each cod In If(caracteristicas, {})
            Pulsar(BotonDe(tlp, "bt" & cod))
        Next
        Return tlp
    End Function

    Private Shared Function Combo(tlp As TableLayoutPanel, cod As String) As ComboBox
        Return ControlesDe(Of ComboBox)(tlp).First(Function(c) c.Name = "cb" & cod)
    End Function

    Private Shared Function Fecha(tlp As TableLayoutPanel, cod As String) As DateTimePicker
        Return ControlesDe(Of DateTimePicker)(tlp).First(Function(c) c.Name = "cb" & cod)
    End Function

    <Fact>
    Public Sub Nuevo_proceso_escribe_elemento_caracteristicas_subcapitulo_estado_y_raiz()
        Dim nombre = "PRUEBA NUEVO " & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
        Dim p = Principal()
        Dim tlp = PanelNuevoProceso(p, {"Inicio", "fin", "Tipo_turnos", "Asunto"})
        Fecha(tlp, "Inicio").Value = Today.AddDays(-3)
        Fecha(tlp, "fin").Value = Today.AddDays(30)
        Combo(tlp, "Tipo_turnos").SelectedValue = 2
        Combo(tlp, "Asunto").SelectedValue = 2

        Dim textos = Contestando(Sub() Pulsar(BotonDe(tlp, "bt_nuevo_proceso")), New Queue(Of String)({nombre}))
        Assert.Single(textos)

        Dim id = CInt(Escalar($"SELECT id_proceso_seleccion FROM cptcn_proceso_seleccion WHERE cod_proceso_seleccion = '{nombre}'"))
        Assert.Equal(2, CInt(Escalar($"SELECT id_asunto FROM cptcn_proceso_seleccion WHERE id_proceso_seleccion = {id}")))
        Dim caracteristicas = Consulta($"SELECT id_caracteristica, id_valor, valor FROM cptcn_datos_caracteristicas_proceso_seleccion WHERE f_eliminar IS NULL AND id_proceso_seleccion = {id} ORDER BY id_caracteristica")
        Assert.Equal({"1:0:" & Today.AddDays(-3).ToString("yyyy-MM-dd"), "2:0:" & Today.AddDays(30).ToString("yyyy-MM-dd"), "3:2:TARDE", "4:2:MANTENIMIENTO PUERTO BCN"},
                     caracteristicas.Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)}:{r(1)}:{r(2)}").ToArray)
        Assert.Equal("generico " & nombre, CStr(Escalar($"SELECT cod_subcapitulo FROM cptcn_subcapitulos WHERE id_proceso_seleccion = {id}")))
        Assert.Equal(2, CInt(Escalar($"SELECT id_estado_activo FROM cptcn_datos_estados_proceso_seleccion WHERE f_eliminar IS NULL AND id_proceso_seleccion = {id}")))
        Dim raiz = Consulta($"SELECT n.tag, n.nombre FROM cptcn_nodo_estructura AS e JOIN cptcn_nodos AS n ON n.id_nodo = e.id_nodo WHERE e.id_padre IS NULL AND e.id_proceso_seleccion = {id}")
        Assert.Equal("0", CStr(raiz.Rows.Cast(Of DataRow).Single()("tag")))
        Assert.Equal(nombre, CStr(raiz.Rows(0)("nombre")))
        Assert.Contains(id, Ids(SeleccionarFila(p, id)))
        CerrarVentanas()
        Borrar(id)
    End Sub

    'Quita las filas que escribió Nuevo_proceso para el proceso de la prueba
    Private Shared Sub Borrar(id As Integer)
        Ejecutar($"DELETE n FROM cptcn_nodos AS n JOIN cptcn_nodo_estructura AS e ON e.id_nodo = n.id_nodo WHERE e.id_proceso_seleccion = {id}")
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
        Assert.Contains(textos, Function(t) t.Contains("Asunto no valido"))

        'Con asunto pero sin pulsar el botón Inicio
        tlp = PanelNuevoProceso(p, {"fin", "Tipo_turnos", "Asunto"})
        Combo(tlp, "Asunto").SelectedValue = 1
        textos = Contestando(Sub() Pulsar(BotonDe(tlp, "bt_nuevo_proceso")), New Queue(Of String)({nombre}))
        Assert.Contains(textos, Function(t) t.Contains("Pulsar boton Inicio"))

        Assert.Equal(0L, CLng(Escalar($"SELECT COUNT(*) FROM cptcn_proceso_seleccion WHERE cod_proceso_seleccion = '{nombre}'")))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Modificar_proceso_versiona_caracteristicas_y_estado_y_cambiar_nombre_lo_renombra()
        CrearProceso(MODIFICAR, "PRUEBA PROCESOS MODIFICAR")
        Dim p = Principal()
        Dim tlp = PanelNuevoProceso(p, {"fin", "Tipo_turnos"})
        Dim fin = Today.AddDays(45 + New Random().Next(100))
        Fecha(tlp, "fin").Value = fin
        Combo(tlp, "Tipo_turnos").SelectedValue = 3
        SeleccionarFila(p, MODIFICAR)
        Dim antes = CLng(Escalar($"SELECT COUNT(*) FROM cptcn_datos_caracteristicas_proceso_seleccion WHERE id_proceso_seleccion = {MODIFICAR}"))
        Pulsar(BotonDe(tlp, "bt_modificar_proceso"))

        Dim vigentes = Consulta($"SELECT id_caracteristica, valor FROM cptcn_datos_caracteristicas_proceso_seleccion WHERE f_eliminar IS NULL AND id_proceso_seleccion = {MODIFICAR} ORDER BY id_caracteristica")
        Assert.Equal({"1:" & Today.ToString("yyyy-MM-dd"), "2:" & fin.ToString("yyyy-MM-dd"), "3:NOCHE"}, vigentes.Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)}:{r(1)}").ToArray)
        Assert.Equal(antes + 2, CLng(Escalar($"SELECT COUNT(*) FROM cptcn_datos_caracteristicas_proceso_seleccion WHERE id_proceso_seleccion = {MODIFICAR}")))
        Assert.Equal(2, CInt(Escalar($"SELECT id_estado_activo FROM cptcn_datos_estados_proceso_seleccion WHERE f_eliminar IS NULL AND id_proceso_seleccion = {MODIFICAR}")))

        'Cambiar nombre: escribe el texto editado en la rejilla de la fila seleccionada
        Dim dgv = SeleccionarFila(p, MODIFICAR)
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
    Private Shared Sub AbrirProceso(p As SeleccionPersonal, id As Integer)
        Dim dgv = SeleccionarFila(p, id)
        Dim fila = dgv.SelectedRows(0).Index
        p.configurar_proyecto(dgv, New DataGridViewCellEventArgs(1, fila))
    End Sub

    <Fact>
    Public Sub Secundarios_de_un_proceso_muestran_categorias_y_guardan_documentacion()
        CrearProceso(MODIFICAR, "PRUEBA PROCESOS MODIFICAR")
        Ejecutar($"INSERT INTO cptcn_datos_caracteristicas_categorias (id_proceso_seleccion, id_categoria, requerido, reservas, e_crear)
                   SELECT {MODIFICAR}, 3, 7, 2, 1 FROM DUAL WHERE NOT EXISTS (SELECT 1 FROM cptcn_datos_caracteristicas_categorias WHERE id_proceso_seleccion = {MODIFICAR} AND id_categoria = 3)")
        Dim p = Principal()
        AbrirProceso(p, MODIFICAR)
        Assert.Equal(MODIFICAR & "#1", p.seleccionar_tabpage_activo(p.seleccionar_tcinicio(p.spc_gestion_principal)).Name)

        PulsarMenu(p, "Seleccionar_secundarios_sin_caracteristicas", "2")
        Dim panel1 = Panel(p).Panel1
        Assert.Equal("7", ControlesDe(Of TextBox)(panel1).First(Function(t) t.Name = "bt_3_requerido").Text)
        Assert.Equal("2", ControlesDe(Of TextBox)(panel1).First(Function(t) t.Name = "bt_3_reserva").Text)
        Assert.Equal(Color.PaleGreen, BotonDe(panel1, "bt_3").BackColor)

        PulsarMenu(p, "Seleccionar_secundarios_sin_caracteristicas", "5")
        panel1 = Panel(p).Panel1
        Dim casillas = ControlesDe(Of CheckBox)(panel1)
        Assert.Contains("RECONOCIMIENTO MEDICO", casillas.Select(Function(c) c.Text))
        For Each c In casillas
            c.Checked = (c.Name = "ck_92003")
        Next
        Pulsar(BotonDe(panel1, "bt_guardar_documentacion"))
        Assert.Equal(1, CInt(Escalar($"SELECT requerido FROM cptcn_datos_caracteristicas_documentacion WHERE f_eliminar IS NULL AND id_proceso_seleccion = {MODIFICAR} AND id_documentacion = 92003")))
        Assert.Equal(0, CInt(Escalar($"SELECT requerido FROM cptcn_datos_caracteristicas_documentacion WHERE f_eliminar IS NULL AND id_proceso_seleccion = {MODIFICAR} AND id_documentacion = 92001")))

        'Al volver a abrirla, la casilla guardada sale marcada
        PulsarMenu(p, "Seleccionar_secundarios_sin_caracteristicas", "5")
        Assert.True(ControlesDe(Of CheckBox)(Panel(p).Panel1).First(Function(c) c.Name = "ck_92003").Checked)
        Pulsar(BotonDe(Panel(p).Panel1, "bt_refrescar_documentacion"))

        'Secundario con características: un botón y un control por característica
        PulsarMenu(p, "Seleccionar_secundario", "92001")
        Assert.Equal({"btInicio_subperiodo", "btFin_subperiodo"}, ControlesDe(Of Button)(Panel(p).Panel1).Select(Function(b) b.Name).ToArray)
        Assert.Equal(2, ControlesDe(Of DateTimePicker)(Panel(p).Panel1).Count)
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Panel_generico_con_pestaña_abre_la_pestaña_del_asunto_con_su_panel_y_su_rejilla()
        Dim p = Principal()
        PulsarMenu(p, "crear_panel_submenu_con_tabpage")
        Dim tp = p.seleccionar_tabpage_activo(p.seleccionar_tcinicio(p.spc_gestion_principal))
        Assert.EndsWith("#PROCESOS", tp.Text)
        Dim spc = Panel(p)
        Assert.False(spc.Panel1Collapsed)
        Assert.Contains("bt_nuevo_proceso", ControlesDe(Of Button)(spc.Panel1).Select(Function(b) b.Name))
        Dim rejillas = ControlesDe(Of DataGridView)(spc)
        Assert.Equal(2, rejillas.Count)
        Assert.All(rejillas, Sub(g) Assert.Contains(1, Ids(g)))

        'Pulsarlo otra vez no abre otra pestaña
        Dim pestañas = p.seleccionar_tcinicio(p.spc_gestion_principal).TabPages.Count
        PulsarMenu(p, "crear_panel_submenu_con_tabpage")
        Assert.Equal(pestañas, p.seleccionar_tcinicio(p.spc_gestion_principal).TabPages.Count)
        CerrarVentanas()
    End Sub
End Class
