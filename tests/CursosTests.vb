''' <summary>Cursos y formación: Configurador_cursos, Formacion, Configuracion_generica_cursos y Asignar_roles.</summary>
Public Class CursosTests
    Implements IDisposable

    ''' <summary>
    ''' Cada acción del programa abre conexiones (New Panel_Inicio no las cierra); al acabar cada prueba
    ''' se cierran las ventanas y se devuelven al servidor, que es compartido, las conexiones del pool.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit disposes the instance after every test, including a failing one, so the windows
        ' are always closed.
        CerrarVentanas()
        GC.Collect()
        GC.WaitForPendingFinalizers()
        ' Collecting and waiting for finalizers runs before the pools are cleared, so connection
        ' objects that are no longer referenced are finalized first.
        MySqlConnector.MySqlConnection.ClearAllPools()
    End Sub

    ''' <summary>
    ''' This is the name prefix of the course each run creates. The first test deletes every course
    ''' that starts with it, and the search box later finds it even when typed in lower case.
    ''' </summary>
    Private Const NOMBRE_CURSO As String = "PRUEBA CURSOS AUTO"

    Private Function Principal() As SeleccionPersonal
        Dim p As New SeleccionPersonal With {._auth_id = DEMO}
        Contestando(Sub() p.Show())
        Return p
    End Function

    ''' <summary>Pulsa (MouseClick, como el programa lo une) el botón de menú que llama al método.</summary>
    Private Function PulsarMenu(p As SeleccionPersonal, metodo As String) As List(Of String)
        ' Finds the first menu tab that holds a button whose Name is the method name, and selects
        ' that tab. It then calls the dynamic handler with a left-button MouseEventArgs at (5, 5).
        ' First throws if no tab has such a button. The result is the list of texts Contestando
        ' collects.
        Dim pestaña = p.TCmenus.TabPages.Cast(Of TabPage).First(Function(t) ControlesDe(Of Button)(t).Any(Function(b) b.Name = metodo))
        p.TCmenus.SelectedTab = pestaña
        Dim boton = ControlesDe(Of Button)(pestaña).First(Function(b) b.Name = metodo)
        Return Contestando(Sub() p.asignar_evento_dinamico_button_name(boton, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)))
    End Function

    Private Function Control_(Of T As Control)(contenedor As Control, nombre As String) As T
        ' Searches nested controls by Name and takes the last match, so when a name repeats, the
        ' one found last wins. If nothing matches, Last throws.
        Return ControlesDe(Of T)(contenedor).Last(Function(c) c.Name = nombre)
    End Function

    ''' <summary>
    ''' Clicks inside Contestando and writes the button name and the texts, joined by " | ", to the
    ''' console. Each step's messages therefore appear in the test output.
    ''' </summary>
    Private Function Pulsar(boton As Button) As List(Of String)
        Dim textos = Contestando(Sub() boton.PerformClick())
        Console.WriteLine(boton.Name & " -> " & String.Join(" | ", textos))
        Return textos
    End Function

    Private Function Configurador(p As SeleccionPersonal) As Configurador_cursos
        ' The configurator is found among the main window's own controls, not as a separate
        ' window.
        PulsarMenu(p, "abrir_configurador_cursos")
        Return ControlesDe(Of Configurador_cursos)(p).First
    End Function

    Private Function Rejilla(conf As Configurador_cursos) As DataGridView
        Return Control_(Of DataGridView)(conf.gb_relacion_cursos, "dtg_relacion_cursos")
    End Function

    Private Function IdsEn(dgv As DataGridView) As List(Of Integer)
        ' Every row must carry an integer id_curso, since CInt fails on an empty cell.
        Return dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("id_curso").Value)).ToList
    End Function

    ''' <summary>Entra en la fila del curso como lo haría un clic (CellEnter rellena los datos principales).</summary>
    Private Sub ElegirCurso(conf As Configurador_cursos, id_curso As Integer)
        Dim dgv = Rejilla(conf)
        Dim fila = dgv.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("id_curso").Value) = id_curso)
        ' CurrentCell is cleared first, so entering the row raises CellEnter even when that row
        ' was already current. First throws if the course is not listed.
        dgv.CurrentCell = Nothing
        dgv.CurrentCell = fila.Cells(1)
    End Sub

    <Fact>
    Public Sub Curso_nuevo_se_modifica_se_le_pone_fin_y_se_busca_y_filtra_por_vigencia()
        ' This class has no constructor, so each test closes leftover windows itself.
        CerrarVentanas()
        ' Courses from earlier runs are deleted so the lookup by name below finds exactly one row.
        Consulta("DELETE FROM cursos WHERE curso LIKE '" & NOMBRE_CURSO & "%'")
        Dim p = Principal()
        Dim conf = Configurador(p)
        Dim datos = conf.gb_datos_principales

        Control_(Of TextBox)(datos, "tb_curso").Text = NOMBRE_CURSO & " SOLDADURA"
        Control_(Of TextBox)(datos, "tb_siglas").Text = "PCA"
        Control_(Of TextBox)(datos, "tb_horas_duracion").Text = "12"
        Control_(Of TextBox)(datos, "tb_nombre_mostar").Text = "PCA MOSTRAR"
        Control_(Of TextBox)(datos, "tb_periodo_validez").Text = "1 año"
        Control_(Of TextBox)(datos, "tb_tipo_curso").Text = "tecnico"
        ' The typed "1 año" becomes "(1) 1 AÑO", and the stored id_periodo_validez below is 1. In
        ' the same way, "tecnico" ends up as id_tipo_curso 2.
        Assert.Equal("(1) 1 AÑO", Control_(Of TextBox)(datos, "tb_periodo_validez").Text)
        Dim textos = Pulsar(Control_(Of Button)(conf.gb_botones, "bt_añadir"))
        Assert.Contains(textos, Function(t) t.Contains("Se ha añadido un nuevo curso"))
        Dim nuevo = Consulta("SELECT * FROM cursos WHERE curso = '" & NOMBRE_CURSO & " SOLDADURA'")
        Assert.Equal(1, nuevo.Rows.Count)
        Dim id As Integer = nuevo.Rows(0)("id_curso")
        Assert.Equal(12, CInt(nuevo.Rows(0)("horas_duracion")))
        Assert.Equal(1, CInt(nuevo.Rows(0)("id_periodo_validez")))
        Assert.Equal(2, CInt(nuevo.Rows(0)("id_tipo_curso")))
        Assert.True(IsDBNull(nuevo.Rows(0)("f_fin_vigencia")))
        ' The recorded creator is DEMO, the _auth_id given to the main window.
        Assert.Equal(DEMO, CInt(nuevo.Rows(0)("cod_empleado_creacion")))
        Assert.Contains(id, IdsEn(Rejilla(conf)))

        ' Al entrar en su fila se cargan sus datos; se cambia la descripción y se guarda.
        Control_(Of Button)(conf.gb_botones, "bt_limpiar").PerformClick()
        ' Clearing first means the fields checked next were filled by CellEnter and are not left
        ' over from typing.
        ElegirCurso(conf, id)
        Assert.Equal(CStr(id), Control_(Of TextBox)(datos, "tb_id_curso").Text)
        Assert.Equal("(1) 1 AÑO", Control_(Of TextBox)(datos, "tb_periodo_validez").Text)
        Control_(Of TextBox)(datos, "tb_descripcion").Text = "Descripción cambiada"
        textos = Pulsar(Control_(Of Button)(conf.gb_botones, "bt_actualizar"))
        Assert.Contains(textos, Function(t) t.Contains("Se han modificado los datos del curso"))
        Dim cambiado = Consulta("SELECT * FROM cursos WHERE id_curso = " & id).Rows(0)
        Assert.Equal("Descripción cambiada", cambiado("descripcion"))
        Assert.Equal(1, CInt(cambiado("id_periodo_validez")))
        Assert.Equal(DEMO, CInt(cambiado("cod_empleado_edicion")))

        ' Fecha de fin: sin la marca se cancela; con ella se guarda la fecha elegida.
        ElegirCurso(conf, id)
        ' Entering the row again reloads it after the update. With the check box unticked, the
        ' end-date button only reports that there is no date to change.
        textos = Pulsar(Control_(Of Button)(conf.gb_botones, "bt_f_fin_vigencia"))
        Assert.Contains(textos, Function(t) t.Contains("No hay fecha que modificar"))
        Dim marca = Control_(Of CheckBox)(datos, "ck_f_fin_vigencia")
        marca.Checked = True
        ' The handler is called directly after the box is ticked, and the test then checks that
        ' the date picker became visible.
        conf.chceked_f_fin_vigencia(marca, EventArgs.Empty)
        Assert.True(Control_(Of DateTimePicker)(datos, "dtp_f_fin_vigencia").Visible)
        Control_(Of DateTimePicker)(datos, "dtp_f_fin_vigencia").Value = Today.AddDays(-1)
        ' update_tabla solo escribe si algo cambia, y aquí lo único que cambia es fh_ult_edicion (al segundo).
        Threading.Thread.Sleep(1100)
        textos = Pulsar(Control_(Of Button)(conf.gb_botones, "bt_f_fin_vigencia"))
        Assert.Contains(textos, Function(t) t.Contains("fecha de fin de vigencia"))
        ' The stored date is yesterday's, the one chosen in the picker.
        Assert.Equal(Today.AddDays(-1), CDate(Escalar("SELECT f_fin_vigencia FROM cursos WHERE id_curso = " & id)))

        ' Buscar por texto y filtrar vigentes: el curso recién terminado y el 94003 caducado salen.
        Control_(Of TextBox)(conf.gb_botones, "tb_buscar_curso").Text = "prueba cursos auto"
        ' Lower-case search text finds the upper-case course name, and no other course matches.
        Assert.Equal({id}, IdsEn(Rejilla(conf)))
        Control_(Of Button)(conf.gb_botones, "bt_limpiar_buscador").PerformClick()
        ' Once the search is cleared, the full list includes the expired course 94003.
        Assert.Contains(94003, IdsEn(Rejilla(conf)))
        ' With only current courses shown, 94000 stays, while 94003 and the course that ended
        ' yesterday drop out.
        Control_(Of Button)(conf.gb_botones, "bt_ver_solo_vigentes").PerformClick()
        Dim vigentes = IdsEn(Rejilla(conf))
        Assert.Contains(94000, vigentes)
        Assert.DoesNotContain(94003, vigentes)
        Assert.DoesNotContain(id, vigentes)
        Control_(Of Button)(conf.gb_botones, "bt_ver_todos").PerformClick()
        Assert.Contains(id, IdsEn(Rejilla(conf)))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Empleados_de_un_curso_cuentan_compatibles_validados_y_se_exportan_a_excel()
        CerrarVentanas()
        Dim p = Principal()
        Dim conf = Configurador(p)
        ElegirCurso(conf, 94000)
        Pulsar(Control_(Of Button)(conf.gb_botones, "bt_empleados_curso"))
        Dim dgv = Control_(Of DataGridView)(conf.gb_otros_datos, "dtg_empleados_curso")
        Dim codigos = dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("cod_empleado").Value)).ToList
        ' 94000 lo tiene, 94001 tiene el compatible y 94003 vencido; la subida de 94004 no está validada.
        Assert.Equal({94000, 94001, 94003}, codigos.OrderBy(Function(c) c))
        ' Three employees count as having the course. Only two of them are current, since 94003's
        ' course has expired.
        Assert.Equal("3", Control_(Of TextBox)(conf.gb_otros_datos, "tb_total_empleados_curso").Text)
        Assert.Equal("2", Control_(Of TextBox)(conf.gb_otros_datos, "tb_total_empleados_curso_vigente").Text)

        ' The expected path joins _ruta_formacion, the name crear_fichero gives for course 94000,
        ' and ".xlsx". Any old file is removed first, so opening the workbook proves this export
        ' wrote it.
        Dim fichero = conf._ruta_formacion & conf.crear_fichero(94000) & ".xlsx"
        If IO.File.Exists(fichero) Then IO.File.Delete(fichero)
        Dim textos = Pulsar(Control_(Of Button)(conf.gb_botones, "bt_excel"))
        Assert.Contains(textos, Function(t) t.Contains("Excel generado correctamente"))
        Using libro As New ClosedXML.Excel.XLWorkbook(fichero)
            Dim hoja = libro.Worksheet("Listado")
            ' Headers are in row 1, with cod_empleado in column 2 and f_vencimiento in column 8.
            Assert.Equal("cod_empleado", hoja.Cell(1, 2).GetString())
            Assert.Equal("f_vencimiento", hoja.Cell(1, 8).GetString())
            ' Data rows 2 to 4 are keyed by the code in column 2, which is read as a number. A
            ' repeated code would make ToDictionary throw.
            Dim filas = Enumerable.Range(2, 3).ToDictionary(Function(f) CInt(hoja.Cell(f, 2).GetDouble()), Function(f) hoja.Row(f))
            Assert.Equal({94000, 94001, 94003}, filas.Keys.OrderBy(Function(c) c))
            ' An empty row 5 shows there are exactly three data rows.
            Assert.True(hoja.Cell(5, 1).IsEmpty())
            Assert.Equal("CURSOS PRUEBA, ALBA", filas(94000).Cell(3).GetString())
            ' For 94000, column 7 holds today minus 10 days and column 8 today plus 355, which are
            ' 365 days apart.
            Assert.Equal(Today.AddDays(-10), filas(94000).Cell(7).GetDateTime())
            Assert.Equal(Today.AddDays(355), filas(94000).Cell(8).GetDateTime())
        End Using

        ' Exportar otra vez el mismo resultado vuelve a generar el libro.
        IO.File.Delete(fichero)
        ' The file was deleted, so a second export of the same result must write it again.
        textos = Pulsar(Control_(Of Button)(conf.gb_botones, "bt_excel"))
        Assert.Contains(textos, Function(t) t.Contains("Excel generado correctamente"))
        Assert.True(IO.File.Exists(fichero))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Empleados_por_configuracion_generica_llevan_una_columna_por_curso()
        CerrarVentanas()
        Dim p = Principal()
        Dim conf = Configurador(p)
        ' The box takes a configuration as "(id) name", in the same shape as the validity text
        ' above.
        Control_(Of TextBox)(conf.gb_botones, "tb_configuraciones_genericas").Text = "(94000) CONF PRUEBA ANDAMIOS"
        Pulsar(Control_(Of Button)(conf.gb_botones, "bt_empleados_curso_conf_genericas"))
        Dim dgv = Control_(Of DataGridView)(conf.gb_otros_datos, "dtg_empleados_curso")
        ' Each course of the configuration becomes its own column, named after the course.
        Assert.True(dgv.Columns.Contains("ANDAMIOS PRUEBA"))
        ' Rows are keyed by employee code, and a repeated code would throw.
        Dim filas = dgv.Rows.Cast(Of DataGridViewRow).ToDictionary(Function(r) CInt(r.Cells("cod_empleado").Value))
        Assert.True(filas.ContainsKey(94000))
        ' El curso 94000 lleva la fecha de vencimiento de la subida de 94000 (sumada por el pivote: aaaammdd).
        Assert.Equal(Today.AddDays(355).ToString("yyyyMMdd"), CStr(filas(94000).Cells("TIG PRUEBA").Value))
        ' 94002 has no date for TIG PRUEBA, so its cell is DBNull.
        Assert.True(IsDBNull(filas(94002).Cells("TIG PRUEBA").Value))

        ' The total box must equal the number of rows in the grid.
        Assert.Equal(CStr(dgv.Rows.Count), Control_(Of TextBox)(conf.gb_otros_datos, "tb_total_empleados_curso").Text)
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Sin_curso_elegido_exportar_y_modificar_se_cancelan_sin_fallar()
        CerrarVentanas()
        Dim conf = Configurador(Principal())
        ' After clearing, no course id is set, so each of the next buttons must stop with a
        ' message.
        Control_(Of Button)(conf.gb_botones, "bt_limpiar").PerformClick()
        Assert.Equal("", Control_(Of TextBox)(conf.gb_datos_principales, "tb_id_curso").Text)
        Assert.Contains(Pulsar(Control_(Of Button)(conf.gb_botones, "bt_excel")), Function(t) t.Contains("Busque primero los empleados"))
        Assert.Contains(Pulsar(Control_(Of Button)(conf.gb_botones, "bt_actualizar")), Function(t) t.Contains("Seleccione primero un curso"))
        ' The box is ticked so the end-date button does not stop at the "no date" message seen in
        ' the first test and reports the missing course instead.
        Control_(Of CheckBox)(conf.gb_datos_principales, "ck_f_fin_vigencia").Checked = True
        Assert.Contains(Pulsar(Control_(Of Button)(conf.gb_botones, "bt_f_fin_vigencia")), Function(t) t.Contains("Seleccione primero un curso"))
        CerrarVentanas()
    End Sub

    ''' <summary>
    ''' This is the process used by the Formacion tests. LimpiarProceso removes its required
    ''' courses, their links and its assigned roles.
    ''' </summary>
    Private Const PROCESO As Integer = 94000

    Private Function Formacion_(p As SeleccionPersonal) As Formacion
        ' Like the configurator, Formacion is found among the main window's controls.
        PulsarMenu(p, "abrir_formacion")
        Return ControlesDe(Of Formacion)(p).First
    End Function

    Private Function RejillaDe(f As Form, paginado As String) As DataGridView
        ' Finds the paginated grid wrapper by Name and returns its inner dgv_datos grid.
        Return ControlesDe(Of dgv_paginado)(f).Last(Function(d) d.Name = paginado).dgv_datos
    End Function

    Private Function Panel(f As Form, nombre As String) As TableLayoutPanel
        Return Control_(Of TableLayoutPanel)(f, nombre)
    End Function

    ''' <summary>Selecciona solo las filas de la rejilla cuyo campo vale uno de los valores, con la primera como actual.</summary>
    Private Sub Seleccionar(dgv As DataGridView, campo As String, ParamArray valores As Integer())
        dgv.ClearSelection()
        Dim filas = dgv.Rows.Cast(Of DataGridViewRow).Where(Function(r) valores.Contains(CInt(r.Cells(campo).Value))).ToList
        ' The number of matching rows must equal the number of values, so a value with no row
        ' fails here.
        Assert.Equal(valores.Length, filas.Count)
        ' Setting CurrentCell also selects that cell, so the selection is cleared again before the
        ' chosen rows are selected. The first matching row stays current.
        dgv.CurrentCell = filas(0).Cells(0)
        dgv.ClearSelection()
        For Each fila In filas : fila.Selected = True : Next
    End Sub

    Private Function FilaRequerida(f As Formacion, id_curso As Integer) As DataGridViewRow
        ' Returns Nothing when the course is not among the process's required courses, which the
        ' removal check further down relies on.
        Return RejillaDe(f, "formacion_requerida").Rows.Cast(Of DataGridViewRow).FirstOrDefault(Function(r) CInt(r.Cells("id_curso").Value) = id_curso)
    End Function

    Private Sub LimpiarProceso()
        ' The aplica_a links go first because their subquery looks up the required rows that the
        ' next statement removes.
        Consulta("DELETE FROM cptcn_formacion_aplica_a WHERE id_formacion_requerida IN (SELECT id_formacion_requerida FROM cptcn_formacion_requerida WHERE id_proceso_seleccion = " & PROCESO & ")")
        Consulta("DELETE FROM cptcn_formacion_requerida WHERE id_proceso_seleccion = " & PROCESO)
        Consulta("DELETE FROM cptcn_formacion_rol_asignado WHERE id_proceso_seleccion = " & PROCESO)
    End Sub

    <Fact>
    Public Sub Formacion_requerida_de_un_proceso_con_curso_y_configuracion_y_sus_recuentos()
        CerrarVentanas()
        LimpiarProceso()
        Dim p = Principal()
        Dim f = Formacion_(p)
        Dim cb = Control_(Of ComboBox)(f, "cb_proceso")
        ' Choosing the process loads its required courses, and the list is empty after the
        ' cleanup.
        cb.SelectedValue = PROCESO
        Assert.Equal(0, RejillaDe(f, "formacion_requerida").Rows.Count)

        ' Un curso suelto (entra por la configuración fija 4).
        Seleccionar(RejillaDe(f, "cursos"), "id_curso", 94000)
        Dim textos = Pulsar(Control_(Of Button)(Panel(f, "tlp_anadir_curso_ind"), "bt_mas"))
        Assert.Contains(textos, Function(t) t.Contains("Se han añadido 1 cursos"))
        ' The added course is linked through configuration 4 with course 94000 and has not been
        ' soft-deleted.
        Assert.Equal(1L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_formacion_requerida AS fr JOIN cptcn_formacion_configuracion_generica_cursos AS g ON g.id_formacion_configuracion_generica_curso = fr.id_formacion_configuracion_generica_curso WHERE fr.f_eliminar IS NULL AND g.id_formacion_configuracion_generica = 4 AND g.id_curso = 94000 AND fr.id_proceso_seleccion = " & PROCESO)))

        ' Una configuración entera: TIG ya está, solo entra andamios.
        Seleccionar(RejillaDe(f, "configuracion_generica"), "id", 94000)
        ' Configuration 94000 holds TIG and andamios. TIG is already required, so only one course
        ' is added.
        textos = Pulsar(Control_(Of Button)(Panel(f, "tlp_anadir_cof_gener"), "bt_mas"))
        Assert.Contains(textos, Function(t) t.Contains("Se han añadido 1 cursos"))
        ' Recuentos frente a las fechas del proceso: 94000 al día, 94001 con el compatible que vence
        ' durante el proceso, 94002 sin curso y 94003 vencido antes de empezar.
        Dim tig = FilaRequerida(f, 94000)
        ' For TIG the four candidates split into 1 OK, 2 pending and 1 to renew. For andamios,
        ' nobody has the course, so all four are pending.
        Assert.Equal({1, 2, 1}, {CInt(tig.Cells("OK").Value), CInt(tig.Cells("PENDIENTE").Value), CInt(tig.Cells("RENOVAR").Value)})
        Dim andamios = FilaRequerida(f, 94002)
        Assert.Equal({0, 4, 0}, {CInt(andamios.Cells("OK").Value), CInt(andamios.Cells("PENDIENTE").Value), CInt(andamios.Cells("RENOVAR").Value)})

        ' Quitar andamios del proceso: se marca f_eliminar y sale de la rejilla.
        Seleccionar(RejillaDe(f, "formacion_requerida"), "id_curso", 94002)
        ' The row id is read before removal because the row leaves the grid afterwards.
        Dim id_andamios = CInt(andamios.Cells("id").Value)
        textos = Pulsar(Control_(Of Button)(Panel(f, "tlp_anadir_curso_ind"), "bt_menos"))
        Assert.Contains(textos, Function(t) t.Contains("Se han eliminado 1 cursos"))
        ' Removal is a soft delete: the row stays in the table with f_eliminar set.
        Assert.False(IsDBNull(Escalar("SELECT f_eliminar FROM cptcn_formacion_requerida WHERE id_formacion_requerida = " & id_andamios)))
        Assert.Null(FilaRequerida(f, 94002))
        Assert.NotNull(FilaRequerida(f, 94000))
        CerrarVentanas()
    End Sub

    Private Const NOMBRE_CONF As String = "PRUEBA CURSOS CONF AUTO"

    <Fact>
    Public Sub Configuracion_generica_nueva_rechaza_nombre_repetido_y_gestiona_sus_cursos()
        CerrarVentanas()
        ' Earlier runs are removed before the name is created again. The course links go first,
        ' since their subquery looks up the configuration that the next statement deletes.
        Consulta("DELETE FROM cptcn_formacion_configuracion_generica_cursos WHERE id_formacion_configuracion_generica IN (SELECT id_formacion_configuracion_generica FROM cptcn_formacion_configuracion_generica WHERE cod_formacion_configuracion_generica = '" & NOMBRE_CONF & "')")
        Consulta("DELETE FROM cptcn_formacion_configuracion_generica WHERE cod_formacion_configuracion_generica = '" & NOMBRE_CONF & "'")
        Dim p = Principal()
        Dim f = Formacion_(p)
        Dim boton_nueva = Control_(Of Button)(Panel(f, "tlp_botonera_conf_generica"), "bt_mas")
        ' The queued string is handed to Contestando as the name the creation asks for.
        Dim textos = Contestando(Sub() boton_nueva.PerformClick(), New Queue(Of String)({NOMBRE_CONF}))
        Assert.Contains(textos, Function(t) t.Contains("Se ha creado la nueva configuración generica " & NOMBRE_CONF))
        Dim id_conf = CInt(Escalar("SELECT id_formacion_configuracion_generica FROM cptcn_formacion_configuracion_generica WHERE cod_formacion_configuracion_generica = '" & NOMBRE_CONF & "'"))
        Assert.Contains(id_conf, RejillaDe(f, "configuracion_generica").Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("id").Value)))

        ' El mismo nombre otra vez no crea nada ni dice que se ha creado.
        textos = Contestando(Sub() boton_nueva.PerformClick(), New Queue(Of String)({NOMBRE_CONF}))
        ' A second creation with the same name reports that it already exists, and the count stays
        ' at 1.
        Assert.DoesNotContain(textos, Function(t) t.Contains("Se ha creado"))
        Assert.Contains(textos, Function(t) t.Contains("ya existe"))
        Assert.Equal(1L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_formacion_configuracion_generica WHERE cod_formacion_configuracion_generica = '" & NOMBRE_CONF & "'")))

        ' Desglose: añadir dos cursos a la nueva configuración y quitar uno.
        Seleccionar(RejillaDe(f, "configuracion_generica"), "id", id_conf)
        Seleccionar(RejillaDe(f, "cursos"), "id_curso", 94000, 94002)
        textos = Pulsar(Control_(Of Button)(Panel(f, "tlp_botonera_desglose_conf_generica"), "bt_mas"))
        Assert.Contains(textos, Function(t) t.Contains("Se han añadido 2 cursos"))
        Dim cursos_conf = "SELECT id_curso FROM cptcn_formacion_configuracion_generica_cursos WHERE f_eliminar IS NULL AND id_formacion_configuracion_generica = " & id_conf & " ORDER BY id_curso"
        Assert.Equal({94000, 94002}, Consulta(cursos_conf).Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))))
        ' The breakdown title names the chosen configuration, and its grid lists the two courses.
        Assert.Contains(NOMBRE_CONF, Control_(Of Button)(Panel(f, "tlp_botonera_desglose_conf_generica"), "bt_titulo").Text)
        Assert.Equal(2, RejillaDe(f, "desglose_configuracion_generica").Rows.Count)

        ' The configuration is selected again before the course to remove is picked from its
        ' breakdown.
        Seleccionar(RejillaDe(f, "configuracion_generica"), "id", id_conf)
        Seleccionar(RejillaDe(f, "desglose_configuracion_generica"), "id_curso", 94002)
        textos = Pulsar(Control_(Of Button)(Panel(f, "tlp_botonera_desglose_conf_generica"), "bt_menos"))
        Assert.Contains(textos, Function(t) t.Contains("Se han eliminado 1 cursos"))
        Assert.Equal({94000}, Consulta(cursos_conf).Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))))
        CerrarVentanas()
    End Sub

    ''' <summary>Clic de ratón con el botón izquierdo como lo lanza Mono: Click con un EventArgs simple y luego MouseClick con su MouseEventArgs.</summary>
    Private Sub ClicRaton(boton As Button)
        ' OnClick and OnMouseClick are protected, so they are reached by reflection. Calling them
        ' in this order raises Click and then MouseClick on the same button.
        Dim banderas = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        GetType(Control).GetMethod("OnClick", banderas).Invoke(boton, {EventArgs.Empty})
        GetType(Control).GetMethod("OnMouseClick", banderas).Invoke(boton, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
    End Sub

    Private Function BotonDe(f As Form, grupo As String, nombre As String) As Button
        ' The group is looked up by Name first, so a button Name is only matched inside that
        ' group. First throws if either the group or the button is missing.
        Return ControlesDe(Of Button)(ControlesDe(Of GroupBox)(f).First(Function(g) g.Name = grupo)).First(Function(b) b.Name = nombre)
    End Function

    <Fact>
    Public Sub Aplica_a_liga_categorias_y_roles_al_curso_requerido_y_los_quita()
        CerrarVentanas()
        LimpiarProceso()
        Dim p = Principal()
        Dim f = Formacion_(p)
        Control_(Of ComboBox)(f, "cb_proceso").SelectedValue = PROCESO
        Seleccionar(RejillaDe(f, "cursos"), "id_curso", 94000)
        Pulsar(Control_(Of Button)(Panel(f, "tlp_anadir_curso_ind"), "bt_mas"))
        Dim id_requerida = CInt(FilaRequerida(f, 94000).Cells("id").Value)
        ' Before any link exists, the required course applies to nobody.
        Assert.Equal(0, CInt(FilaRequerida(f, 94000).Cells("total_requeridos").Value))

        Seleccionar(RejillaDe(f, "formacion_requerida"), "id_curso", 94000)
        ' Opened from the required-course bar, the form has aplica 1 and cb_aplica set to that
        ' required course. Opened from the configuration bar further down, it has aplica 2 and the
        ' configuration id.
        Pulsar(Control_(Of Button)(Panel(f, "tlp_botonera_formacion_requerida"), "bt_aplica_a"))
        Dim aplica = Ventana(Of Configuracion_generica_cursos)()
        Assert.Equal(1, aplica.aplica)
        Assert.Equal(id_requerida, CInt(aplica.cb_aplica.SelectedValue))

        ' "Todos" marca todas las categorías y "Ninguno" las desmarca; luego se marca SOLDADOR 1ª y un rol.
        Dim soldador = BotonDe(aplica, "gb_categorias", "1")
        Pulsar(BotonDe(aplica, "gb_categorias", "bt_todos"))
        ' A marked button carries Tag "1" and an unmarked one carries "0".
        Assert.True(ControlesDe(Of Button)(Control_(Of TableLayoutPanel)(ControlesDe(Of GroupBox)(aplica).First(Function(g) g.Name = "gb_categorias"), "tlp_botones_categorias")).All(Function(b) CStr(b.Tag) = "1"))
        Pulsar(BotonDe(aplica, "gb_categorias", "bt_ninguno"))
        Assert.Equal("0", CStr(soldador.Tag))
        ' Mouse clicks mark the SOLDADOR 1ª button and the role 94000 button.
        ClicRaton(soldador)
        ClicRaton(BotonDe(aplica, "gb_roles", "94000"))
        Dim textos = Pulsar(Control_(Of Button)(aplica, "bt_mas"))
        Assert.Contains(textos, Function(t) t.Contains("Se han añadido 1 categorias y 1 roles."))
        Dim ligadas = "SELECT CONCAT(IFNULL(id_categoria, ''), '/', IFNULL(id_formacion_rol, '')) FROM cptcn_formacion_aplica_a WHERE f_eliminar IS NULL AND id_formacion_requerida = " & id_requerida & " ORDER BY 1"
        ' Each link row reads "category/role", with the missing side left empty, so one row holds
        ' category 1 and another holds role 94000. Sorted as text, "/94000" comes first.
        Assert.Equal({"/94000", "1/"}, Consulta(ligadas).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        ' Otra vez lo mismo no duplica.
        Pulsar(Control_(Of Button)(aplica, "bt_mas"))
        ' Adding the same marks again leaves two rows, so the links are not duplicated.
        Assert.Equal(2, Consulta(ligadas).Rows.Count)

        ' En Formación, al volver a elegir el proceso, el curso aplica a SOLDADOR 1ª (94000, 94001, 94003).
        Dim cb = Control_(Of ComboBox)(f, "cb_proceso")
        ' Switching to process 12 and back forces a reload, since setting the value the combo
        ' already has would not change the selection.
        cb.SelectedValue = 12
        cb.SelectedValue = PROCESO
        Assert.Equal(3, CInt(FilaRequerida(f, 94000).Cells("total_requeridos").Value))
        Assert.Equal("SOLDADOR 1ª", CStr(FilaRequerida(f, 94000).Cells("aplica_a").Value))

        ' Quitar el rol deja la categoría.
        ClicRaton(soldador)
        textos = Pulsar(Control_(Of Button)(aplica, "bt_menos"))
        Assert.Contains(textos, Function(t) t.Contains("1 roles."))
        Assert.Equal({"1/"}, Consulta(ligadas).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))

        ' Desde la barra de configuraciones, lo marcado se liga a la configuración elegida.
        Consulta("DELETE FROM cptcn_formacion_aplica_a WHERE id_formacion_configuracion_generica = 94000")
        Seleccionar(RejillaDe(f, "configuracion_generica"), "id", 94000)
        Pulsar(Control_(Of Button)(Panel(f, "tlp_botonera_conf_generica"), "bt_aplica_a"))
        Dim aplica_conf = Ventana(Of Configuracion_generica_cursos)()
        ' Opened from the configuration bar, the form has aplica 2 and cb_aplica set to
        ' configuration 94000.
        Assert.Equal(2, aplica_conf.aplica)
        Assert.Equal(94000, CInt(aplica_conf.cb_aplica.SelectedValue))
        ClicRaton(BotonDe(aplica_conf, "gb_categorias", "4"))
        textos = Pulsar(Control_(Of Button)(aplica_conf, "bt_mas"))
        Assert.Contains(textos, Function(t) t.Contains("Se han añadido 1 categorias"))
        ' The new link points at configuration 94000 and has no required course.
        Assert.Equal(4, CInt(Escalar("SELECT id_categoria FROM cptcn_formacion_aplica_a WHERE f_eliminar IS NULL AND id_formacion_requerida IS NULL AND id_formacion_configuracion_generica = 94000")))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Asignar_rol_cruza_candidatos_con_roles_sin_duplicar_y_todos_ninguno()
        CerrarVentanas()
        LimpiarProceso()
        Dim p = Principal()
        Dim f = Formacion_(p)
        Control_(Of ComboBox)(f, "cb_proceso").SelectedValue = PROCESO
        Seleccionar(RejillaDe(f, "cursos"), "id_curso", 94000)
        Pulsar(Control_(Of Button)(Panel(f, "tlp_anadir_curso_ind"), "bt_mas"))
        Pulsar(Control_(Of Button)(f, "bt_rol"))
        Dim roles = Ventana(Of Asignar_roles)()
        ' The roles window receives the process chosen in Formacion and shows its name.
        Assert.Equal(PROCESO, roles.id_proceso_seleccion)
        Assert.Equal("PROCESO PRUEBA CURSOS", Control_(Of Label)(roles, "lb_proceso").Text)

        ' Todos marca todos los roles y Ninguno los desmarca.
        Pulsar(BotonDe(roles, "gb_roles", "bt_todos"))
        Dim botones_roles = ControlesDe(Of Button)(Control_(Of TableLayoutPanel)(roles, "tlp_botones_categorias"))
        Assert.True(botones_roles.Count >= 3 AndAlso botones_roles.All(Function(b) CStr(b.Tag) = "1"))
        Pulsar(BotonDe(roles, "gb_roles", "bt_ninguno"))
        Assert.True(botones_roles.All(Function(b) CStr(b.Tag) = "0"))

        ' Dos candidatos por un rol.
        Seleccionar(RejillaDe(roles, "empleados_proceso"), "cod_empleado", 94002, 94003)
        ClicRaton(BotonDe(roles, "gb_roles", "94000"))
        Dim textos = Pulsar(Control_(Of Button)(roles, "bt_rol"))
        Assert.Contains(textos, Function(t) t.Contains("Se han añadido los roles indicados"))
        ' Only live assignments of role 94000 in this process are counted.
        Dim asignados = "SELECT cod_empleado FROM cptcn_formacion_rol_asignado WHERE f_eliminar IS NULL AND id_formacion_rol = 94000 AND e_crear = 1 AND id_proceso_seleccion = " & PROCESO & " ORDER BY cod_empleado"
        Assert.Equal({94002, 94003}, Consulta(asignados).Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))))
        Assert.Equal({94002, 94003}, RejillaDe(roles, "roles_empleados").Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("cod_empleado").Value)).OrderBy(Function(c) c))

        ' Repetir no duplica.
        Seleccionar(RejillaDe(roles, "empleados_proceso"), "cod_empleado", 94002, 94003)
        ' Repeating the assignment for the same candidates and role keeps two rows.
        Pulsar(Control_(Of Button)(roles, "bt_rol"))
        Assert.Equal(2, Consulta(asignados).Rows.Count)

        ' En Formación el curso requerido pasa a contar a los dos candidatos con rol.
        Dim cb = Control_(Of ComboBox)(f, "cb_proceso")
        ' After the same reload as above, the required course counts the two candidates who hold a
        ' role.
        cb.SelectedValue = 12
        cb.SelectedValue = PROCESO
        Assert.Equal(2, CInt(FilaRequerida(f, 94000).Cells("total_requeridos").Value))

        ' Un segundo rol para 94002 no cuenta dos veces al candidato.
        Seleccionar(RejillaDe(roles, "empleados_proceso"), "cod_empleado", 94002)
        ' 94002 is given role 1 too, with clicks on roles 94000 and 1. total_requeridos stays at
        ' 2, so a candidate with several roles counts only once.
        ClicRaton(BotonDe(roles, "gb_roles", "94000"))
        ClicRaton(BotonDe(roles, "gb_roles", "1"))
        Pulsar(Control_(Of Button)(roles, "bt_rol"))
        cb.SelectedValue = 12
        cb.SelectedValue = PROCESO
        Dim tig = FilaRequerida(f, 94000)
        Assert.Equal({2, 1, 2, 1}, {"total_requeridos", "OK", "PENDIENTE", "RENOVAR"}.Select(Function(c) CInt(tig.Cells(c).Value)))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Espacio_o_Intro_sobre_una_categoria_o_un_rol_los_marca()
        CerrarVentanas()
        Dim f = Formacion_(Principal())
        Control_(Of ComboBox)(f, "cb_proceso").SelectedValue = PROCESO
        ' PerformClick lanza Click con un EventArgs simple, como Espacio o Intro sobre el botón.
        Seleccionar(RejillaDe(f, "configuracion_generica"), "id", 94000)
        Pulsar(Control_(Of Button)(Panel(f, "tlp_botonera_conf_generica"), "bt_aplica_a"))
        Dim aplica = Ventana(Of Configuracion_generica_cursos)()
        Dim categoria = BotonDe(aplica, "gb_categorias", "1")
        Dim rol = BotonDe(aplica, "gb_roles", "94000")
        ' Pulsar uses PerformClick, which raises only Click, so this checks that the plain Click
        ' path also marks a category and a role.
        Pulsar(categoria)
        Pulsar(rol)
        Assert.Equal({"1", "1"}, {CStr(categoria.Tag), CStr(rol.Tag)})
        Pulsar(Control_(Of Button)(f, "bt_rol"))
        ' The Asignar_roles window opened by bt_rol marks its role button the same way.
        Dim rol_asignar = BotonDe(Ventana(Of Asignar_roles)(), "gb_roles", "94000")
        Pulsar(rol_asignar)
        Assert.Equal("1", CStr(rol_asignar.Tag))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Aplica_a_de_un_proceso_sin_cursos_requeridos_no_liga_nada()
        CerrarVentanas()
        LimpiarProceso()
        ' Links stored under required course 0 are cleared, so the final count starts from zero.
        Consulta("DELETE FROM cptcn_formacion_aplica_a WHERE id_formacion_requerida = 0")
        ' The form is built directly in mode 1 for this process, with id_aplica -1. After
        ' LimpiarProceso the process has no required courses, so cb_aplica stays empty.
        Dim aplica As New Configuracion_generica_cursos With {._auth_id = DEMO, .aplica = 1, .id_proceso_seleccion = PROCESO, .id_aplica = -1}
        Contestando(Sub() aplica.Show())
        Assert.Equal(0, aplica.cb_aplica.Items.Count)
        ClicRaton(BotonDe(aplica, "gb_categorias", "1"))
        ' A category is marked but cb_aplica has nothing in it. Adding must report that there is
        ' nothing to add and store no link under id 0.
        Dim textos = Pulsar(Control_(Of Button)(aplica, "bt_mas"))
        Assert.Contains(textos, Function(t) t.Contains("No hay datos que añadir"))
        Assert.Equal(0L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_formacion_aplica_a WHERE id_formacion_requerida = 0")))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Formacion_se_abre_sin_configuraciones_genericas_visibles()
        CerrarVentanas()
        ' The ids currently visible are kept as a comma-separated list so the Finally block can
        ' show exactly those again.
        Dim visibles = String.Join(",", Consulta("SELECT id_formacion_configuracion_generica FROM cptcn_formacion_configuracion_generica WHERE f_eliminar IS NULL AND visible = '1'").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        Consulta("UPDATE cptcn_formacion_configuracion_generica SET visible = '0' WHERE id_formacion_configuracion_generica IN (" & visibles & ")")
        ' Try/Finally restores the visibility even when an assertion fails.
        Try
            Dim f = Formacion_(Principal())
            Assert.Equal(0, RejillaDe(f, "configuracion_generica").Rows.Count)
            ' With no configuration shown, the breakdown title keeps its base text, trailing space
            ' included, and no name follows it.
            Assert.Equal("Desglose Configuración Generica ", Control_(Of Button)(Panel(f, "tlp_botonera_desglose_conf_generica"), "bt_titulo").Text)
        Finally
            Consulta("UPDATE cptcn_formacion_configuracion_generica SET visible = '1' WHERE id_formacion_configuracion_generica IN (" & visibles & ")")
        End Try
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Un_proceso_sin_asunto_muestra_su_formacion_requerida()
        CerrarVentanas()
        ' id_asunto is cleared for this test, and the Finally block sets it back to 1.
        Consulta("UPDATE cptcn_proceso_seleccion SET id_asunto = NULL WHERE id_proceso_seleccion = " & PROCESO)
        Try
            Dim f = Formacion_(Principal())
            Control_(Of ComboBox)(f, "cb_proceso").SelectedValue = PROCESO
            ' The required-training title still names the process when the process has no asunto.
            Assert.Equal("Formación Requerida en Proceso PROCESO PRUEBA CURSOS", Control_(Of Button)(Panel(f, "tlp_botonera_formacion_requerida"), "bt_titulo").Text)
        Finally
            Consulta("UPDATE cptcn_proceso_seleccion SET id_asunto = 1 WHERE id_proceso_seleccion = " & PROCESO)
        End Try
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Sin_proceso_elegido_no_se_anaden_cursos_requeridos()
        CerrarVentanas()
        ' Rows stored under process 0 are cleared so the final count starts from zero.
        Consulta("DELETE FROM cptcn_formacion_requerida WHERE id_proceso_seleccion = 0")
        Dim f = Formacion_(Principal())
        ' SelectedIndex -1 leaves no process chosen.
        Control_(Of ComboBox)(f, "cb_proceso").SelectedIndex = -1
        Seleccionar(RejillaDe(f, "cursos"), "id_curso", 94000)
        Dim textos = Pulsar(Control_(Of Button)(Panel(f, "tlp_anadir_curso_ind"), "bt_mas"))
        Assert.Contains(textos, Function(t) t.Contains("No hay proceso seleccionado"))
        ' Adding a course with no process chosen must store nothing under process 0.
        Assert.Equal(0L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_formacion_requerida WHERE id_proceso_seleccion = 0")))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Tras_desglosar_otra_configuracion_el_curso_se_anade_a_esa()
        CerrarVentanas()
        ' Removes course 94000 from configurations 1 and 94001, both before and after the test, so
        ' the check below sees only this test's link.
        Dim limpiar = "DELETE FROM cptcn_formacion_configuracion_generica_cursos WHERE id_curso = 94000 AND id_formacion_configuracion_generica IN (1, 94001)"
        Consulta(limpiar)
        Dim f = Formacion_(Principal())
        ' Doble clic sobre la configuración vacía 94001, que no es la primera de la rejilla.
        Dim confs = RejillaDe(f, "configuracion_generica")
        Seleccionar(confs, "id", 94001)
        ' The double-click handler is called directly for the current row in column 1, which
        ' chooses 94001 as the configuration to break down.
        f.dobleclick_configuracion_generica(confs, New DataGridViewCellEventArgs(1, confs.CurrentRow.Index))
        Seleccionar(RejillaDe(f, "cursos"), "id_curso", 94000)
        Dim textos = Pulsar(Control_(Of Button)(Panel(f, "tlp_botonera_desglose_conf_generica"), "bt_mas"))
        Assert.Contains(textos, Function(t) t.Contains("Se han añadido 1 cursos"))
        ' The course went to configuration 94001 and not to configuration 1.
        Assert.Equal({94001}, Consulta("SELECT id_formacion_configuracion_generica FROM cptcn_formacion_configuracion_generica_cursos WHERE f_eliminar IS NULL AND id_curso = 94000 AND id_formacion_configuracion_generica IN (1, 94001)").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))))
        Consulta(limpiar)
        CerrarVentanas()
    End Sub
End Class
