Imports ClosedXML.Excel

''' <summary>
''' Ficha listado (Listado) sobre los candidatos marcados del árbol de un proceso y el listado
''' completo a Excel (crear_listado_excel, ArchivosExcel.excel_listados2), como los llaman sus botones.
''' </summary>
Public Class ListadoTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test and disposes it afterwards, so this runs after
    ''' every test in the class. It sets the process's visible column to '0'. The process row and
    ''' its tree stay in the database.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Ejecutar($"UPDATE cptcn_proceso_seleccion SET visible = '0' WHERE id_proceso_seleccion = {PROCESO}")
    End Sub

    ''' <summary>
    ''' PROCESO and NOMBRE identify the one process that every test here builds on. The Excel tests
    ''' also use NOMBRE as the workbook's file name in the Listados folder under p._ruta.
    ''' </summary>
    Private Const PROCESO As Integer = 92030
    Private Const NOMBRE As String = "PRUEBA PROCESOS LISTADO"

    'Proceso con subcapítulo > TARDE > TUBERO y tres candidatos de la búsqueda colgando de la categoría
    Private Shared Function ProcesoConCandidatos() As SeleccionPersonal
        ' The tree is built one level at a time: root, then a subchapter named after the process,
        ' then TARDE under it, then TUBERO under that. Each level is added with PulsarEstructura
        ' right after clicking its parent node.
        ProcesosTests.ProcesoConRaiz(PROCESO, NOMBRE)
        Dim p = ProcesosTests.Principal()
        ProcesosTests.AbrirProceso(p, PROCESO)
        ProcesosTests.ClicNodo(p, ProcesosTests.Arbol(p).Nodes(0))
        ProcesosTests.PulsarEstructura(p, "SUBCAPITULOS", "generico " & NOMBRE)
        ProcesosTests.ClicNodo(p, ProcesosTests.Nodo(p, "generico " & NOMBRE))
        ProcesosTests.PulsarEstructura(p, "TURNOS", "TARDE")
        ProcesosTests.ClicNodo(p, ProcesosTests.Nodo(p, "TARDE"))
        ProcesosTests.PulsarEstructura(p, "CATEGORIA", "TUBERO")
        ' Three candidates hang from TUBERO: 92001, 92002 and 1003. Later assertions rely on
        ' exactly these three, such as the "3 empleados" message and the three codes in the LP
        ' sheet.
        ProcesosTests.AñadirCandidato(p, ProcesosTests.Nodo(p, "TUBERO"), 92001)
        ProcesosTests.AñadirCandidato(p, ProcesosTests.Nodo(p, "TUBERO"), 92002)
        ProcesosTests.AñadirCandidato(p, ProcesosTests.Nodo(p, "TUBERO"), 1003)
        Return p
    End Function

    Private Shared Function Fila(cod As Integer) As DataRow
        ' Reads the stored listado row for one employee of this process. Assertions therefore
        ' check the database, not the form's grid.
        Return ProcesosTests.FilaListado(PROCESO, cod)
    End Function

    'Botón derecho sobre el empleado y "Ficha listado", con los candidatos marcados
    Private Shared Function FichaListado(p As SeleccionPersonal) As Listado
        ' The right click selects this candidate's node. The menu handler is then invoked directly
        ' with a Nothing sender, and Contestando captures the messages it raises.
        Dim alberto = ProcesosTests.Nodo(p, "PROCESOS PRUEBA, ALBERTO")
        ProcesosTests.ClicNodo(p, alberto, MouseButtons.Right)
        Contestando(Sub() p.asignar_evento_dinamico_treeview(Nothing, EventArgs.Empty))
        ' Checks every node whose Tag is the string "1000" and unchecks every other node. The
        ' ficha's buttons then act on the three checked candidates.
        For Each n In ProcesosTests.Nodos(ProcesosTests.Arbol(p))
            n.Checked = CStr(n.Tag) = "1000"
        Next
        Return Ventana(Of Listado)()
    End Function

    <Fact>
    Public Sub Ficha_listado_cambia_los_listados_de_los_marcados_y_los_pasa_a_reserva()
        Dim p = ProcesoConCandidatos()
        Dim f = FichaListado(p)
        ' The ficha belongs to the right-clicked employee, 92001, although all three candidates
        ' are checked.
        Assert.Equal(92001, f.cod_empleado)
        'Su rejilla es la consulta del elemento 12 para el empleado
        Assert.Contains(CInt(Fila(92001)("id_listado")), f.dtg_procesos_activos.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("id_listado").Value)))

        f.dtp_inicio.Format = DateTimePickerFormat.Short
        f.dtp_inicio.Value = New Date(2027, 2, 1)
        ' Each field button writes its value to every checked candidate. With three nodes checked,
        ' the returned text reports "3 empleados".
        Dim textos = Contestando(Sub() f.bt_inicio.PerformClick())
        Assert.Contains(textos, Function(t) t.Contains("3 empleados"))
        Contestando(Sub() f.bt_pendiente.PerformClick())
        f.tb_zona.Text = "ZONA ESTE"
        Contestando(Sub() f.bt_zona.PerformClick())
        Contestando(Sub() f.bt_visible_excel.PerformClick())
        f.dtp_fin.Format = DateTimePickerFormat.Short
        f.dtp_fin.Value = New Date(2027, 5, 31)
        Contestando(Sub() f.bt_fin.PerformClick())
        f.tb_observaciones_listado.Text = "Trae EPIs"
        Contestando(Sub() f.bt_observaciones_listado.PerformClick())
        Contestando(Sub() f.bt_incorporado.PerformClick())
        For Each cod In {92001, 92002}
            Dim l = Fila(cod)
            Assert.Equal(New Date(2027, 2, 1), CDate(l("inicio")))
            Assert.Equal("Pendiente", CStr(l("confirmado")))
            Assert.Equal("ZONA ESTE", CStr(l("zona")))
            Assert.Equal(1, CInt(l("visible_excel")))
            Assert.Equal(New Date(2027, 5, 31), CDate(l("fin")))
            Assert.Equal("Trae EPIs", CStr(l("observaciones_listado")))
            Assert.Equal(1, CInt(l("incorporado")))
        Next

        'Puesto (rama > especialidad > puesto) y delegación del empleado de la ficha
        f.cb_rama.SelectedIndex = -1
        ' Resetting to -1 first means that choosing MECANICA always changes the index and raises
        ' SelectedIndexChanged. Especialidad is then picked by its text and puesto by its value.
        f.cb_rama.SelectedIndex = f.cb_rama.FindStringExact("MECANICA")
        f.cb_especialidad.SelectedIndex = f.cb_especialidad.FindStringExact("TUBERIA")
        f.cb_puesto.SelectedValue = 2
        Contestando(Sub() f.bt_guardar_puesto.PerformClick())
        ' The puesto is read back from the listado row of this ficha, f.id_listado. That is the
        ' right-clicked employee's row, not every checked one.
        Assert.Equal(2, CInt(Escalar($"SELECT id_puesto FROM cptcn_listados WHERE id_listado = {f.id_listado}")))
        f.cb_delegacion.SelectedValue = 3
        Contestando(Sub() f.bt_guardar_delegacion.PerformClick())
        ' The saved puesto and delegación are expected together in the single live
        ' cptcn_categorias_jr row of 92001. That row is soft-deleted at the end of the test, so
        ' the next run's Rows(0) is the new one.
        Dim jr = Consulta("SELECT id_puesto, id_delegacion FROM cptcn_categorias_jr WHERE f_eliminar IS NULL AND cod_empleado = 92001").Rows(0)
        Assert.Equal(2, CInt(jr("id_puesto")))
        Assert.Equal(3, CInt(jr("id_delegacion")))

        'Baja, No disponible y Reserva: el marcado pasa al elemento 7, 9 o 6 > su categoría
        For Each caso In {(92001, f.bt_baja, 7), (92002, f.bt_no_disponible, 9), (1003, f.bt_reserva, 6)}
            For Each n In ProcesosTests.Nodos(ProcesosTests.Arbol(p))
                n.Checked = CStr(n.Tag) = "1000" AndAlso CInt(Escalar($"SELECT cod_empleado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_estructura = {CInt(n.Name)}")) = caso.Item1
            Next
            textos = Contestando(Sub() caso.Item2.PerformClick())
            Assert.Contains(textos, Function(t) t.Contains(" 1 empleados"))
            ' The query climbs from the candidate's structure node to its parent, the category,
            ' and then to the parent of that. It reads the element table and id of that third
            ' node. For example, after Baja it must point to id_tabla 7 in
            ' cptcn_2_elementos_estructura_listado.
            Dim elemento = Consulta($"SELECT n3.id_tabla, n3.tabla FROM cptcn_listados AS l
                                JOIN cptcn_nodo_estructura AS e ON e.id_estructura = l.id_estructura
                                JOIN cptcn_nodo_estructura AS e2 ON e2.id_estructura = e.id_padre
                                JOIN cptcn_nodo_estructura AS e3 ON e3.id_estructura = e2.id_padre JOIN cptcn_nodos AS n3 ON n3.id_nodo = e3.id_nodo
                                WHERE l.f_eliminar IS NULL AND l.id_proceso_seleccion = {PROCESO} AND l.cod_empleado = {caso.Item1}").Rows(0)
            Assert.Equal("cptcn_2_elementos_estructura_listado", CStr(elemento("tabla")))
            Assert.Equal(caso.Item3, CInt(elemento("id_tabla")))
        Next
        ' Besides moving the node, each button sets its own field: baja, confirmado as "No
        ' disponible", or reserva.
        Assert.Equal(1, CInt(Fila(92001)("baja")))
        Assert.Equal("No disponible", CStr(Fila(92002)("confirmado")))
        Assert.Equal(1, CInt(Fila(1003)("reserva")))
        Ejecutar("UPDATE cptcn_categorias_jr SET f_eliminar = NOW() WHERE f_eliminar IS NULL AND cod_empleado = 92001")
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Hueco_vacio_cambiado_a_empleado_pasa_a_reserva_sin_refrescar()
        Dim p = ProcesoConCandidatos()
        ProcesosTests.ClicNodo(p, ProcesosTests.Nodo(p, "TUBERO"))
        ' Adds a placeholder employee node under TUBERO with a right click. The queued "1" is the
        ' reply Contestando supplies to the prompt this raises.
        Contestando(Sub() ProcesosTests.PulsarEstructura(p, "EMPLEADO_VACIO", "PENDIENTE DEFINIR", MouseButtons.Right), New Queue(Of String)({"1"}))
        Dim hueco = ProcesosTests.Nodo(p, "PENDIENTE DEFINIR")
        ProcesosTests.ClicNodo(p, hueco, MouseButtons.Right)
        ' Invoked directly on the right-clicked placeholder. It opens Form_empl_pte_definir, which
        ' is fetched next.
        p.llamar_definir_empleado_vacio(Nothing, EventArgs.Empty)
        Dim definir = Ventana(Of Form_empl_pte_definir)()
        For Each n In ProcesosTests.Nodos(ProcesosTests.Arbol(p))
            n.Checked = n Is hueco
        Next
        ' The employee text uses the "(code) NAME" form with a six-digit code. The placeholder's
        ' live listado row must then hold code 1005.
        definir.tb_empleado.Text = "(001005) POPESCU, ION"
        Contestando(Sub() definir.Cambiar_empleado.PerformClick())
        Assert.Equal(1005, CInt(Escalar($"SELECT cod_empleado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_estructura = {CInt(hueco.Name)}")))

        'Reserva de la ficha listado, con el hueco ya cubierto marcado y sin refrescar el árbol
        Dim f = FichaListado(p)
        ' The ficha is opened on another candidate, and then only the placeholder is rechecked.
        ' The tree is not reloaded, so the node is still the old one. The reserva flag on 1005's
        ' row shows that Reserva still reached the new employee.
        For Each n In ProcesosTests.Nodos(ProcesosTests.Arbol(p))
            n.Checked = n Is hueco
        Next
        Dim textos = Contestando(Sub() f.bt_reserva.PerformClick())
        Assert.Contains(textos, Function(t) t.Contains(" 1 empleados"))
        Assert.Equal(1, CInt(Fila(1005)("reserva")))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Listado_completo_a_Excel_con_el_empleado_1006_y_su_contrato()
        Dim p = ProcesoConCandidatos()
        ' A fourth candidate, 1006, is added only in this test. Its sheet row is found by the code
        ' in column 2, and its name (column 8) and numeric column 14 are then checked.
        ProcesosTests.AñadirCandidato(p, ProcesosTests.Nodo(p, "TUBERO"), 1006)
        Dim fichero = p._ruta & "Listados\" & NOMBRE & ".xlsx"
        ' Deleting any earlier file guarantees that the workbook opened below was written by this
        ' run.
        If IO.File.Exists(fichero) Then IO.File.Delete(fichero)
        Dim textos = Contestando(Sub() ProcesosTests.PulsarMenu(p, "crear_listado_excel"))
        Assert.Contains(textos, Function(t) t.Contains("Excel generado correctamente"))
        Using libro As New XLWorkbook(fichero)
            Dim fila = libro.Worksheet(1).RowsUsed.Single(Function(r) r.Cell(2).GetString = "1006")
            Assert.Equal("SILVA COSTA, JOAO", fila.Cell(8).GetString)
            Assert.Equal(401, fila.Cell(14).GetDouble)
        End Using
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Listado_a_Excel_guarda_todos_los_candidatos_tambien_el_ultimo_sin_confirmado()
        Dim ruta = IO.Directory.GetCurrentDirectory() & IO.Path.DirectorySeparatorChar
        ' Builds one candidate entry in the Hashtable shape the exporter reads. The last candidate
        ' gets DBNull in CONFIRMADO, which is the case this test covers.
        Dim candidato = Function(cod As Integer, confirmado As Object) New Hashtable From {
            {"COD_RRHH", cod}, {"NOMBRE", "CANDIDATO " & cod}, {"CONFIRMADO", confirmado}, {"BAJA", 0}, {"RESERVA", 0}, {"VISIBLE_EXCEL", 0}}
        ' The first entry carries only Nº and tag keys rather than candidate keys. The two
        ' candidates must land in rows 3 and 4, with running numbers 1 and 2 in column 1 and their
        ' codes in column 2.
        Dim lista As New ArrayList From {New Hashtable From {{"Nº", "TARDE"}, {"tag", 2}}, candidato(92001, "CONFIRMADO"), candidato(92002, DBNull.Value)}
        ' Call lets a method be invoked on a new instance inside the statement lambda. The
        ' exporter is used directly, without any form, writing to the working directory.
        Dim textos = Contestando(Sub() Call New ArchivosExcel(0, DEMO, 0).excel_listados(ruta, "listado.xlsx", lista))
        Assert.Contains(textos, Function(t) t.Contains("Excel generado correctamente"))
        Using libro As New XLWorkbook(ruta & "listado.xlsx")
            Dim hoja = libro.Worksheet("Hoja1")
            Assert.Equal({"92001", "92002"}, {hoja.Cell(3, 2).GetString, hoja.Cell(4, 2).GetString})
            Assert.Equal({1.0, 2.0}, {hoja.Cell(3, 1).GetDouble, hoja.Cell(4, 1).GetDouble})
        End Using
    End Sub

    Private Shared Sub Ejecutar(sql As String)
        ' Runs a statement through Consulta and discards the returned table.
        Consulta(sql)
    End Sub

    <Fact>
    Public Sub Listado_completo_a_Excel_con_la_hoja_LP_de_los_candidatos_y_el_resumen()
        Dim p = ProcesoConCandidatos()
        Dim f = FichaListado(p)
        ' Confirmado is applied to all three checked candidates, so every LP row shows CONFIRMADO
        ' in column 17. The ficha is disposed before the export.
        Contestando(Sub() f.bt_confirmado.PerformClick())
        f.Dispose()

        Dim fichero = p._ruta & "Listados\" & NOMBRE & ".xlsx"
        If IO.File.Exists(fichero) Then IO.File.Delete(fichero)
        Dim textos = Contestando(Sub() ProcesosTests.PulsarMenu(p, "crear_listado_excel"))
        Assert.Contains(textos, Function(t) t.Contains("Excel generado correctamente"))

        Using libro As New XLWorkbook(fichero)
            ' The workbook must have exactly two sheets in this order: "LP " plus today's date as
            ' dd-MM-yyyy, then RESUMEN.
            Assert.Equal({"LP " & Today.ToString("dd-MM-yyyy"), "RESUMEN"}, libro.Worksheets.Select(Function(h) h.Name).ToArray)
            Dim hoja = libro.Worksheet(1)
            Assert.Equal("CODIGO RRHH", hoja.Cell(1, 2).GetString)
            ' Skips row 1, the header with CODIGO RRHH in column 2, and any row with an empty
            ' code, leaving only candidate rows. Codes are sorted as strings, so "1003" comes
            ' before "92001".
            Dim filas = hoja.RowsUsed.Where(Function(r) r.RowNumber > 1 AndAlso r.Cell(2).GetString <> "").ToList
            Assert.Equal({"1003", "92001", "92002"}, filas.Select(Function(r) r.Cell(2).GetString).OrderBy(Function(c) c).ToArray)
            Assert.All(filas, Sub(r)
                                  Assert.Equal("CONFIRMADO", r.Cell(17).GetString)
                                  ' Column 5 holds the category text with its "1ª" suffix, and
                                  ' column 10 holds the turn.
                                  Assert.Equal("TUBERO 1ª", r.Cell(5).GetString)
                                  Assert.Equal("TARDE", r.Cell(10).GetString)
                              End Sub)
            Assert.Equal("PROCESOS PRUEBA, ALBERTO", filas.First(Function(r) r.Cell(2).GetString = "92001").Cell(8).GetString)

            'Resumen por turno: TARDE con tres TUBERO 1ª
            Dim resumen = libro.Worksheet("RESUMEN")
            Assert.Equal("RESUMEN PERSONAL POR ÁREA Y POR TURNO", resumen.Cell("B5").GetString)
            ' The TARDE row is found by its text in column 2. The category heading sits at row 7,
            ' column 4, and the TARDE row's column 4 counts the three candidates.
            Dim tarde = resumen.RowsUsed.First(Function(r) r.Cell(2).GetString = "TARDE")
            Assert.Equal("TUBERO 1ª", resumen.Cell(7, 4).GetString)
            Assert.Equal(3, tarde.Cell(4).GetDouble)
        End Using
        CerrarVentanas()
    End Sub
End Class
