Imports ClosedXML.Excel

''' <summary>
''' Bajas: solicitudes de baja de la creación a la tramitación, a través de los
''' handlers del propio formulario Baja. Trabajadores y usuario de db/seed_bajas.sql:
''' 97000 administrativo (sin "Gestor Central"), 97001 y 97002 en MADRID CENTRO, 97003 en BARCELONA PUERTO.
''' </summary>
Public Class BajasTests

    ''' <summary>
    ''' Employee code of the seeded administrative user. It is passed as _auth_id when opening Baja,
    ''' and the assertions expect it in e_anular, in the cancellation text and as e_inicio of the
    ''' gestor-central row.
    ''' </summary>
    Private Const ADMIN As Integer = 97000
    ''' <summary>
    ''' The exact text typed into tb_centro_cotizacion. The tests expect it back after reopening and
    ''' in cell (3,12) of the workbook, and Libro expects its centre name inside the generated file
    ''' name.
    ''' </summary>
    Private Const CENTRO As String = "(1) MADRID CENTRO"

    ''' <summary>
    ''' The form is shown inside Contestando so that any modal message raised while loading is
    ''' accepted with OK. The extra DoEvents then processes pending messages before the test reads
    ''' the controls.
    ''' </summary>
    Private Function Abrir(auth As Integer) As Baja
        Dim b As New Baja With {._auth_id = auth}
        Contestando(Sub() b.Show())
        Application.DoEvents()
        Return b
    End Function

    ''' <summary>
    ''' The centre text must be in place before the click, because the new request is created for
    ''' it. The id comes from tb_codigo.Tag, and CInt of an unset Tag gives 0, which the first test
    ''' rejects with id &gt; 0.
    ''' </summary>
    Private Function NuevaSolicitud(b As Baja) As Integer
        b.tb_centro_cotizacion.Text = CENTRO
        Contestando(Sub() b.bt_nueva_solicitud.PerformClick())
        Return CInt(b.tb_codigo.Tag)
    End Function

    ''' <summary>
    ''' Joins the text of every control in flp_log with " | ". Callers use Contains on it, so
    ''' messages from earlier steps still match unless flp_log is cleared first.
    ''' </summary>
    Private Function Log(b As Baja) As String
        Return String.Join(" | ", b.flp_log.Controls.Cast(Of Control).Select(Function(c) c.Text))
    End Function

    ''' <summary>Busca al trabajador, rellena la fecha de baja y pulsa Añadir.</summary>
    Private Sub AñadirLinea(b As Baja, cod As Integer, Optional observaciones As String = "")
        ' Builds the text the search box expects: the code padded to six digits in brackets, then
        ' the upper-cased "surnames, name", so 97001 gives "(097001) ...". Rows(0) throws if the
        ' code is missing from empleados.
        b.tb_buscar_empleado.Text = Consulta("SELECT CONCAT('(', LPAD(cod_empleado, 6, '0'), ') ', UPPER(CONCAT(apellidos, ', ', nombre))) FROM empleados WHERE cod_empleado = " & cod).Rows(0)(0)
        b.bt_seleccionar_empleado.PerformClick()
        ' Ten days ahead is the date that Filas, the workbook checks and Libro's file name all
        ' compare against.
        b.dtp_f_baja.Value = Today.AddDays(10)
        ' Always assigned, so the empty default clears observations left from the previous line.
        b.tb_observaciones.Text = observaciones
        ' Rejections such as a duplicate or a worker from another centre are read afterwards from
        ' flp_log. Any modal message on the way is accepted with OK.
        Contestando(Sub() b.bt_añadir_empleado.PerformClick())
    End Sub

    ''' <summary>
    ''' Only live rows (f_eliminar IS NULL), ordered by employee code. Arrays therefore compare in
    ''' ascending order, and deleted history copies never count.
    ''' </summary>
    Private Function Filas(id_solicitud As Integer) As DataTable
        Return Consulta("SELECT * FROM cptcn_altasbajas_solicitud_datos WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud & " ORDER BY cod_empleado")
    End Function

    Private Function Estado(id_solicitud As Integer) As Integer
        ' Escalar takes the first column of the first row, so with no live state row CInt(Nothing)
        ' gives 0.
        Return CInt(Escalar("SELECT id_tipodeestado FROM cptcn_altasbajas_solicitud_estados WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud))
    End Function

    ''' <summary>Doble clic en una celda de la fila: llega a los handlers unidos a la rejilla.</summary>
    Private Sub DobleClic(dgv As DataGridView, fila As Integer)
        ' OnCellDoubleClick is protected, so it is reached by reflection. Calling it raises
        ' CellDoubleClick and runs every handler the form attached to the grid, always for column
        ' 0 of the given row.
        Dim metodo = GetType(DataGridView).GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' Run inside Contestando because the handler may open messages. An exception in the
        ' handler comes back wrapped by Invoke and fails the test.
        Contestando(Sub() metodo.Invoke(dgv, {New DataGridViewCellEventArgs(0, fila)}))
    End Sub

    Private Sub Reabrir(b As Baja, id_solicitud As Integer)
        ' The request is found by its "id" cell; First throws if the request is not listed in
        ' dtg_solicitudes.
        Dim fila = b.dtg_solicitudes.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("id").Value) = id_solicitud)
        DobleClic(b.dtg_solicitudes, fila.Index)
    End Sub

    <Fact>
    Public Sub Nueva_solicitud_desde_el_menu_se_lista_se_reabre_y_vacia_se_elimina()
        ' Every test starts and ends by disposing all open forms, so windows left by another test
        ' cannot answer or own modals here.
        CerrarVentanas()
        Dim principal As New SeleccionPersonal With {._auth_id = DEMO}
        Contestando(Sub() principal.Show())
        ' The handler is called directly with a Nothing sender. The Baja it creates must be the
        ' only one anywhere inside the main form, which Single checks through the recursive
        ' ControlesDe.
        Contestando(Sub() principal.abrir_bajas(Nothing, EventArgs.Empty))
        Dim b = ControlesDe(Of Baja)(principal).Single()
        Assert.Equal("Bajas", CType(b.Parent, TabPage).Text)

        Dim id = NuevaSolicitud(b)
        Assert.True(id > 0)
        ' Expected state of a fresh request: tipo "B", centre id 1, state row 1 and revision 0.
        Dim s = Consulta("SELECT tipo, id_centro_cotizacion, e_crear FROM cptcn_altasbajas_solicitud WHERE id_solicitud_altabaja = " & id).Rows(0)
        Assert.Equal("B", s("tipo"))
        Assert.Equal(1, CInt(s("id_centro_cotizacion")))
        Assert.Equal(1, Estado(id))
        Assert.Equal(0, CInt(Escalar("SELECT revision FROM cptcn_altasbajas_solicitud_revisiones WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id)))
        Assert.True(b.bt_solicitar_baja.Enabled)

        ' Listada y reabierta (doble clic): código, estado y centro de la solicitud
        Reabrir(b, id)
        Assert.Equal(id, CInt(b.tb_codigo.Tag))
        ' Example: id 42 gives "00042-", then the current year and " Rev 0". StartsWith allows
        ' further text after that.
        Assert.StartsWith(Format(id, "00000") & "-" & Year(Now) & " Rev 0", b.tb_codigo.Text)
        Assert.Equal(CENTRO, b.tb_centro_cotizacion.Text)
        Assert.Equal("1", b.tb_id_centro_cotizacion.Text)
        Assert.Equal(1, CInt(b.tb_estado.Tag))

        ' Vacía: se elimina (borrado lógico) y deja de listarse
        Dim fila = b.dtg_solicitudes.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("id").Value) = id)
        b.dtg_solicitudes.ClearSelection()
        fila.Selected = True
        ' Deletion acts on the selected row, which is why the selection is cleared and set just
        ' before the click.
        b.bt_eliminar_solicitud.PerformClick()
        ' The deletion is logical: the row stays with f_eliminar filled, and the grid is reloaded
        ' without it.
        Assert.False(IsDBNull(Escalar("SELECT f_eliminar FROM cptcn_altasbajas_solicitud WHERE id_solicitud_altabaja = " & id)))
        Assert.DoesNotContain(b.dtg_solicitudes.Rows.Cast(Of DataGridViewRow), Function(r) CInt(r.Cells("id").Value) = id)
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Lineas_se_añaden_del_centro_se_actualizan_con_historia_y_se_eliminan()
        CerrarVentanas()
        Dim b = Abrir(ADMIN)
        Dim id = NuevaSolicitud(b)

        AñadirLinea(b, 97001, "primera")
        AñadirLinea(b, 97002)
        Dim dt = Filas(id)
        ' Two distinct workers from the centre give two live rows in ascending code order. The
        ' first row keeps the default cause and contract type from the seed data.
        Assert.Equal({97001, 97002}, dt.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("cod_empleado"))).ToArray)
        Assert.Equal(Today.AddDays(10), CDate(dt.Rows(0)("f_alta_baja")))
        Assert.Equal(93, CInt(dt.Rows(0)("id_causa_baja_contrato")))
        Assert.Equal("401", dt.Rows(0)("tipo_contrato"))
        Assert.Equal(2, b.dtg_empleados.Rows.Count)

        ' El mismo trabajador dos veces no entra
        AñadirLinea(b, 97001)
        Assert.Contains("ya se encuentra en el listado", Log(b))
        ' The duplicate is refused with a log message and no new row.
        Assert.Equal(2, Filas(id).Rows.Count)

        ' Un trabajador con el último contrato en otro centro no entra
        AñadirLinea(b, 97003)
        ' 97003's last contract is in another centre, so it is refused and the count stays at two.
        Assert.Contains("no pertenece a la cuenta de cotizacion", Log(b))
        Assert.Equal(2, Filas(id).Rows.Count)

        ' Actualizar: doble clic en la línea, cambio, y queda la copia histórica borrada
        Dim fila = b.dtg_empleados.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("cod_empleado").Value) = "097001")
        ' Captured before updating, so the test can show the same row id keeps the new values
        ' while a separate deleted copy keeps the old ones.
        Dim id_dato = CInt(fila.Cells("id_dato_solicitud_altabaja").Value)
        DobleClic(b.dtg_empleados, fila.Index)
        Assert.Equal("097001", b.tb_codigo_empleado.Text)
        Assert.Equal("primera", b.tb_observaciones.Text)
        b.tb_observaciones.Text = "cambiada"
        b.cb_causas_baja.SelectedValue = 51
        ' Looked up again after the double-click, so the selection refers to a row of the grid as
        ' it is now.
        fila = b.dtg_empleados.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("cod_empleado").Value) = "097001")
        b.dtg_empleados.ClearSelection()
        fila.Selected = True
        Contestando(Sub() b.bt_actualizar_empleado.PerformClick())
        Dim actual = Consulta("SELECT observaciones, id_causa_baja_contrato, f_eliminar FROM cptcn_altasbajas_solicitud_datos WHERE id_dato_solicitud_altabaja = " & id_dato).Rows(0)
        Assert.Equal("cambiada", actual("observaciones"))
        Assert.Equal(51, CInt(actual("id_causa_baja_contrato")))
        Assert.True(IsDBNull(actual("f_eliminar")))
        Dim historia = Consulta("SELECT observaciones FROM cptcn_altasbajas_solicitud_datos WHERE f_eliminar IS NOT NULL AND cod_empleado = 97001 AND id_solicitud_altabaja = " & id)
        ' Single requires exactly one deleted copy for 97001, holding the observations from before
        ' the update.
        Assert.Equal("primera", historia.Rows.Cast(Of DataRow).Single()("observaciones"))

        ' Eliminar la línea seleccionada
        fila = b.dtg_empleados.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("cod_empleado").Value) = "097002")
        b.dtg_empleados.ClearSelection()
        fila.Selected = True
        ' The deletion asks a yes/no question that must be answered Yes; plain Contestando would
        ' set OK.
        ContestandoSi(Sub() b.bt_eliminar_empleado.PerformClick())
        Assert.Equal({97001}, Filas(id).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("cod_empleado"))).ToArray)
        Assert.Equal(1, b.dtg_empleados.Rows.Count)

        ' Con líneas, la solicitud no se elimina
        fila = b.dtg_solicitudes.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("id").Value) = id)
        b.dtg_solicitudes.ClearSelection()
        fila.Selected = True
        b.bt_eliminar_solicitud.PerformClick()
        ' With a live line the request keeps f_eliminar NULL.
        Assert.True(IsDBNull(Escalar("SELECT f_eliminar FROM cptcn_altasbajas_solicitud WHERE id_solicitud_altabaja = " & id)))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Elegido_despues_un_trabajador_sin_categoria_registrada_no_se_queda_con_la_del_anterior()
        CerrarVentanas()
        Dim b = Abrir(ADMIN)
        Dim id = NuevaSolicitud(b)
        ' 97001 tiene registrada la categoría de soldador; 97000, ninguna
        b.tb_buscar_empleado.Text = Consulta("SELECT CONCAT('(', LPAD(cod_empleado, 6, '0'), ') ', UPPER(CONCAT(apellidos, ', ', nombre))) FROM empleados WHERE cod_empleado = 97001").Rows(0)(0)
        ' Selecting 97001 first loads its registered category into the form. 97000, added next
        ' without one, must then store an empty categoria; DBNull.ToString gives "".
        b.bt_seleccionar_empleado.PerformClick()
        AñadirLinea(b, 97000)
        Assert.Equal("", Filas(id).Rows.Cast(Of DataRow).Single()("categoria").ToString)
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Con_copia_hasta_cuatro_se_guardan_se_recargan_al_reabrir_y_se_quitan_con_doble_clic()
        CerrarVentanas()
        Dim b = Abrir(ADMIN)
        Dim id = NuevaSolicitud(b)
        ' Six attempts: the fifth goes past four and the sixth repeats the first, so only the
        ' first four are saved, in insertion order.
        For Each correo In {"uno@empresa.example", "dos@empresa.example", "tres@empresa.example", "cuatro@empresa.example", "cinco@empresa.example", "uno@empresa.example"}
            b.tb_concopia.Text = correo
            Contestando(Sub() b.bt_anadir_concopia.PerformClick())
        Next
        ' Without an at-sign the address fails the format check and is logged.
        b.tb_concopia.Text = "sin-arroba.example"
        Contestando(Sub() b.bt_anadir_concopia.PerformClick())
        Assert.Contains("no tiene el formato correcto", Log(b))
        ' A lambda, so each call queries the database again and sees the current copies.
        Dim guardados = Function() Consulta("SELECT cod_email_concopia FROM cptcn_altasbajas_email_concopia WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id & " ORDER BY id_email_concopia").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray
        Assert.Equal({"uno@empresa.example", "dos@empresa.example", "tres@empresa.example", "cuatro@empresa.example"}, guardados())
        ' Skips the fixed lb_concopia label and counts only address labels, always on the first
        ' window b.
        Dim etiquetas = Function() b.tlp_concopia.Controls.OfType(Of Label).Where(Function(l) l.Name <> "lb_concopia").Select(Function(l) l.Text).ToList
        Assert.Equal(4, etiquetas().Count)

        ' Otra ventana: al reabrir la solicitud se cargan sus copias
        Dim otra = Abrir(ADMIN)
        Reabrir(otra, id)
        ' Opening the request in a second window leaves the first window's four labels as they
        ' were.
        Assert.Equal(4, etiquetas.Invoke().Count)
        Dim etiquetas_otra = otra.tlp_concopia.Controls.OfType(Of Label).Where(Function(l) l.Name <> "lb_concopia").ToList
        Assert.Equal(4, etiquetas_otra.Count)

        ' Doble clic en una etiqueta: se quita
        Dim dos = etiquetas_otra.First(Function(l) l.Text = "dos@empresa.example")
        ' OnDoubleClick is protected and is invoked by reflection on the label, running the form's
        ' DoubleClick handler.
        Contestando(Sub() GetType(Label).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dos, {EventArgs.Empty}))
        ' Removal is both saved (one fewer live copy, order kept) and shown (the label is gone
        ' from the second window).
        Assert.Equal({"uno@empresa.example", "tres@empresa.example", "cuatro@empresa.example"}, guardados())
        Assert.DoesNotContain("dos@empresa.example", otra.tlp_concopia.Controls.OfType(Of Label).Select(Function(l) l.Text))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Linea_con_causa_93_la_muestra_al_reabrirla_y_Actualizar_la_mantiene()
        CerrarVentanas()
        Dim b = Abrir(ADMIN)
        Dim id = NuevaSolicitud(b)
        AñadirLinea(b, 97001)
        Dim id_dato = CInt(Filas(id).Rows(0)("id_dato_solicitud_altabaja"))
        Assert.Equal(93, CInt(Filas(id).Rows(0)("id_causa_baja_contrato")))

        ' Otra causa en la caja; al abrir la línea (doble clic) vuelve la suya
        b.cb_causas_baja.SelectedValue = 51
        DobleClic(b.dtg_empleados, 0)
        Assert.Equal(93, CInt(b.cb_causas_baja.SelectedValue))
        b.dtg_empleados.ClearSelection()
        b.dtg_empleados.Rows(0).Selected = True
        Contestando(Sub() b.bt_actualizar_empleado.PerformClick())
        ' Updating without changing the restored cause logs the change and keeps cause 93 in the
        ' row.
        Assert.Contains("Se ha modificado", Log(b))
        Assert.Equal(93, CInt(Escalar("SELECT id_causa_baja_contrato FROM cptcn_altasbajas_solicitud_datos WHERE id_dato_solicitud_altabaja = " & id_dato)))
        CerrarVentanas()
    End Sub

    ''' <summary>Solicitud del administrativo con 97001 y 97002, lista para enviar.</summary>
    Private Function SolicitudConDos(b As Baja) As Integer
        Dim id = NuevaSolicitud(b)
        ' These observations end up in column 12 of 97001's row in the workbook.
        AñadirLinea(b, 97001, "fin de obra")
        AñadirLinea(b, 97002)
        Return id
    End Function

    <Fact>
    Public Sub Eliminar_dos_lineas_seleccionadas_elimina_ambas()
        CerrarVentanas()
        Dim b = Abrir(ADMIN)
        Dim id = SolicitudConDos(b)
        ' En este orden SelectedRows da la fila 0 y luego la 1, que tras recargar la rejilla ya no existe.
        b.dtg_empleados.Rows(1).Selected = True
        b.dtg_empleados.Rows(0).Selected = True
        ' Both rows must be selected before the single delete click.
        Assert.Equal(2, b.dtg_empleados.SelectedRows.Count)
        ContestandoSi(Sub() b.bt_eliminar_empleado.PerformClick())
        Assert.Empty(Filas(id).Rows)
        Assert.Equal(0, b.dtg_empleados.Rows.Count)
        CerrarVentanas()
    End Sub

    Private Function Libro(id_solicitud As Integer) As String
        ' Expected output path: the centre name, the lines' date as dd-MM-yyyy and the request id.
        ' For example, id 15 ends in "_" plus the date ten days ahead, then "_15.xlsx".
        Return "C:\Solvirel_SeleccionPersonal\Bajas\B_ MADRID CENTRO_ " & Today.AddDays(10).ToString("dd-MM-yyyy") & "_" & id_solicitud & ".xlsx"
    End Function

    <Fact>
    Public Sub Enviar_escribe_el_libro_BAJAS_lo_manda_y_pasa_a_revision_central()
        CerrarVentanas()
        ' Precondition: no open gestor-central bypass row (f_fin IS NULL), so sending goes through
        ' central review. Escalar returns Nothing when there is no row.
        Assert.Null(Escalar("SELECT id_tramitar FROM cptcn_altasbajas_tramitar_gestor_central WHERE f_fin IS NULL"))
        Dim b = Abrir(ADMIN)
        Dim id = SolicitudConDos(b)
        ' All modal texts are collected, so both the success message and any exception text can be
        ' checked.
        Dim textos = Contestando(Sub() b.bt_solicitar_baja.PerformClick())
        Assert.Contains(textos, Function(t) t.Contains("Excel generado correctamente"))
        Assert.DoesNotContain(textos, Function(t) t.Contains("Excepcion"))
        Assert.Equal(3, Estado(id))
        Assert.Equal(3, CInt(b.tb_estado.Tag))
        ' After sending, the request is in state 3 in both the database and tb_estado.Tag, and it
        ' cannot be sent again.
        Assert.False(b.bt_solicitar_baja.Enabled)

        ' Using disposes the workbook; the sheet is opened by its name "Bajas".
        Using wb As New XLWorkbook(Libro(id))
            Dim hoja = wb.Worksheet("Bajas")
            Assert.Equal(CENTRO, hoja.Cell(3, 12).GetString())
            Assert.Equal("28/1234567/01", hoja.Cell(4, 12).GetString())
            Assert.Equal("1", hoja.Cell(4, 13).GetString())
            ' Orden del código de empleado descendente: 97002 y luego 97001
            Assert.Equal("97002", hoja.Cell(7, 5).GetString())
            Assert.Equal("BAJA SEGUNDO, LUCIA", hoja.Cell(7, 6).GetString())
            Assert.Equal("97001", hoja.Cell(8, 5).GetString())
            Assert.Equal("97000001B", hoja.Cell(8, 3).GetString())
            Assert.Equal("289700000001", hoja.Cell(8, 2).GetString())
            Assert.Equal(Today.AddDays(10), hoja.Cell(8, 8).GetDateTime())
            Assert.Equal(New Date(1979, 5, 3), hoja.Cell(8, 4).GetDateTime())
            Assert.Equal("93", hoja.Cell(8, 7).GetString())
            Assert.Equal("401", hoja.Cell(8, 11).GetString())
            Assert.Equal("fin de obra", hoja.Cell(8, 12).GetString())
            ' Column 1 of the second data row must hold the number 2.
            Assert.Equal(2, hoja.Cell(8, 1).GetDouble())
            Assert.True(hoja.IsProtected)
        End Using
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Enviar_con_una_linea_sin_fecha_de_baja_escribe_el_libro_BAJAS()
        CerrarVentanas()
        Dim b = Abrir(ADMIN)
        Dim id = SolicitudConDos(b)
        ' The date is cleared straight in the database for one line. With mixed dates the file
        ' name carries "VARIOS" instead of a date, and that line's date cell is empty.
        Consulta("UPDATE cptcn_altasbajas_solicitud_datos SET f_alta_baja = NULL WHERE id_solicitud_altabaja = " & id & " AND cod_empleado = 97002")
        Dim textos = Contestando(Sub() b.bt_solicitar_baja.PerformClick())
        Assert.Contains(textos, Function(t) t.Contains("Excel generado correctamente"))
        Using wb As New XLWorkbook(Libro(id).Replace(Today.AddDays(10).ToString("dd-MM-yyyy"), "VARIOS"))
            Dim hoja = wb.Worksheet("Bajas")
            Assert.Equal("97002", hoja.Cell(7, 5).GetString())
            Assert.Equal("", hoja.Cell(7, 8).GetString())
            Assert.Equal(Today.AddDays(10), hoja.Cell(8, 8).GetDateTime())
        End Using
        ' Doble clic en la línea sin fecha de baja: se abre sin fallar
        Reabrir(b, id)
        Dim fila = b.dtg_empleados.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("cod_empleado").Value) = 97002)
        ' There is no assertion: the test passes if the handler runs on the dateless line without
        ' an exception escaping Invoke.
        DobleClic(b.dtg_empleados, fila.Index)
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Gestor_central_la_manda_a_la_gestoria_la_tramita_y_el_administrativo_anula_una_linea()
        CerrarVentanas()
        Dim b = Abrir(ADMIN)
        Dim id = SolicitudConDos(b)
        Contestando(Sub() b.bt_solicitar_baja.PerformClick())
        Assert.Equal(3, Estado(id))

        Dim g = Abrir(DEMO)
        ' Opened as DEMO, the request shows the gestor-central group with sending enabled.
        Reabrir(g, id)
        Assert.True(g.gb_gestor_central.Visible)
        Assert.True(g.bt_enviar_gestoria.Enabled)
        Dim textos = Contestando(Sub() g.bt_enviar_gestoria.PerformClick())
        Assert.DoesNotContain(textos, Function(t) t.Contains("Excepcion"))
        ' Sending to the gestoria moves the request to state 5, and marking it processed moves it
        ' to state 6.
        Assert.Equal(5, Estado(id))
        Assert.True(g.bt_solicitud_tramitada.Enabled)
        Contestando(Sub() g.bt_solicitud_tramitada.PerformClick())
        Assert.Equal(6, Estado(id))
        Assert.Equal(6, CInt(g.tb_estado.Tag))

        ' Tramitada: el administrativo anula una línea
        Dim a = Abrir(ADMIN)
        Reabrir(a, id)
        Assert.True(a.bt_anular_baja.Enabled)
        Dim fila = a.dtg_empleados.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("cod_empleado").Value) = "097002")
        a.dtg_empleados.ClearSelection()
        fila.Selected = True
        ' Cancelling acts on the selected line of a processed request.
        textos = Contestando(Sub() a.bt_anular_baja.PerformClick())
        Assert.DoesNotContain(textos, Function(t) t.Contains("Excepcion"))
        ' The cancelled line is read without the f_eliminar filter, because it is now logically
        ' deleted.
        Dim anulada = Consulta("SELECT e_anular, f_eliminar, observaciones FROM cptcn_altasbajas_solicitud_datos WHERE id_solicitud_altabaja = " & id & " AND cod_empleado = 97002").Rows(0)
        Assert.Equal(ADMIN, CInt(anulada("e_anular")))
        Assert.False(IsDBNull(anulada("f_eliminar")))
        Assert.Contains("ANULACION por Empleado con cod_empleado: " & ADMIN, CStr(anulada("observaciones")))
        ' After cancelling one line the request is in state 7, and only 97001 stays live.
        Assert.Equal(7, Estado(id))
        Assert.Equal({97001}, Filas(id).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("cod_empleado"))).ToArray)
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Sin_revision_central_se_manda_tambien_a_la_gestoria_y_el_gestor_la_reactiva_al_abrir()
        CerrarVentanas()
        Dim id_tramitar As Integer = 0
        Try
            ' Opens a bypass row started by ADMIN. The trailing SELECT 1 gives Consulta a result
            ' set to fill.
            Consulta("INSERT INTO cptcn_altasbajas_tramitar_gestor_central (e_inicio, f_inicio) VALUES (" & ADMIN & ", Now()); SELECT 1")
            ' MAX picks the row just inserted among any open rows from the same user.
            id_tramitar = CInt(Escalar("SELECT MAX(id_tramitar) FROM cptcn_altasbajas_tramitar_gestor_central WHERE e_inicio = " & ADMIN & " AND f_fin IS NULL"))
            Dim b = Abrir(ADMIN)
            Dim id = SolicitudConDos(b)
            Dim textos = Contestando(Sub() b.bt_solicitar_baja.PerformClick())
            Assert.DoesNotContain(textos, Function(t) t.Contains("Excepcion"))
            ' With the bypass open, sending goes straight to state 5, skipping state 3.
            Assert.Equal(5, Estado(id))

            ' El gestor central, al abrir Bajas, acepta volver a pasar por revisión central (sin Abrir:
            ' su Contestando, anidado, podía contestar antes la pregunta, sin Sí y sin dejar el texto)
            Dim g As New Baja With {._auth_id = DEMO}
            textos = ContestandoSi(Sub() g.Show())
            ' The gestor's question is answered Yes, which closes the bypass row with f_fin set
            ' and e_fin = DEMO.
            Assert.Contains(textos, Function(t) t.Contains("activar de nuevo el paso por gestor central"))
            Dim cerrada = Consulta("SELECT f_fin, e_fin FROM cptcn_altasbajas_tramitar_gestor_central WHERE id_tramitar = " & id_tramitar).Rows(0)
            Assert.False(IsDBNull(cerrada("f_fin")))
            Assert.Equal(DEMO, CInt(cerrada("e_fin")))
        Finally
            ' Closes the row even if the test failed before the gestor did. IFNULL keeps values
            ' already set, so the open-row precondition of other tests still holds.
            If id_tramitar > 0 Then Consulta("UPDATE cptcn_altasbajas_tramitar_gestor_central SET f_fin = IFNULL(f_fin, Now()), e_fin = IFNULL(e_fin, " & ADMIN & ") WHERE id_tramitar = " & id_tramitar & "; SELECT 1")
            CerrarVentanas()
        End Try
    End Sub

    <Fact>
    Public Sub Documento_por_tipo_se_sube_por_SFTP_y_se_adjunta_a_la_solicitud()
        CerrarVentanas()
        Dim b = Abrir(ADMIN)
        Dim id = SolicitudConDos(b)
        ' Find searches all children; Single needs exactly one box, whose buttons must be, in
        ' order, the two document types.
        Dim botones = ControlesDe(Of Button)(b.Controls.Find("gb_documentos_adjuntos", True).Single())
        Assert.Equal({"Contrato", "Finiquito"}, botones.Select(Function(x) x.Text).ToArray)

        Dim carpeta = IO.Path.Combine(IO.Path.GetTempPath(), "bajas_docs")
        IO.Directory.CreateDirectory(carpeta)
        Dim pdf = IO.Path.Combine(carpeta, "finiquito_" & id & ".pdf")
        ' A minimal PDF text with the request id appended, so each run uploads different content.
        Dim contenido = "%PDF-1.4" & vbLf & "1 0 obj<</Type/Catalog/Pages 2 0 R>>endobj 2 0 obj<</Type/Pages/Kids[]/Count 0>>endobj" & vbLf & "trailer<</Root 1 0 R>>" & vbLf & "%%EOF " & id
        IO.File.WriteAllText(pdf, contenido)
        ' Enviar_email.subir_documento lee carpeta & "\" & nombre: en Linux es otro nombre de fichero
        IO.File.WriteAllText(carpeta & "\" & IO.Path.GetFileName(pdf), contenido)
        Dim fila = b.dtg_empleados.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("cod_empleado").Value) = "097001")
        Dim id_dato = CInt(fila.Cells("id_dato_solicitud_altabaja").Value)
        ' Double-clicking the line makes it current, so the upload is linked to its id_dato.
        DobleClic(b.dtg_empleados, fila.Index)

        ' Opcion builds a menu item tagged with file type 92, calls the private subir_documento
        ' handler with it, and answers the file dialog with the PDF path.
        Dim textos = Opcion(b, "Subir Documento", "subir_documento", 92, pdf)
        Assert.Contains(textos, Function(t) t.Contains("Documento subido al servidor"))
        Dim subido = Consulta("SELECT u.id_upload_documento_altabaja, u.id_upload, p.nombre_fichero FROM documentos_altasbajas_uploads AS u LEFT JOIN uploads AS p ON p.id_upload = u.id_upload WHERE u.f_eliminar IS NULL AND u.id_tipo_fichero = 92 AND u.id_dato_solicitud_altabaja = " & id_dato)
        ' Exactly one live upload of type 92 must exist for this line.
        Assert.Equal(1, subido.Rows.Count)

        textos = Opcion(b, "Adjuntar Documento", "adjuntar_documento", 92, pdf)
        Assert.Contains(textos, Function(t) t.Contains("Documento listo para adjuntar"))
        ' adjuntar_documento links that upload to the request; COUNT comes back as a Long, hence
        ' 1L.
        Assert.Equal(1L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_altasbajas_solicitud_documentos_adjuntos WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id & " AND id_upload_documento_altabaja = " & subido.Rows(0)("id_upload_documento_altabaja"))))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Linea_con_la_fecha_en_blanco_no_se_añade_ni_se_actualiza()
        CerrarVentanas()
        Dim b = Abrir(ADMIN)
        Dim id = NuevaSolicitud(b)
        ' Selects 97001 without setting dtp_f_baja, so Add and Update validate the date left by
        ' the selection alone.
        Dim elegir = Sub()
                         b.tb_buscar_empleado.Text = Consulta("SELECT CONCAT('(', LPAD(cod_empleado, 6, '0'), ') ', UPPER(CONCAT(apellidos, ', ', nombre))) FROM empleados WHERE cod_empleado = 97001").Rows(0)(0)
                         b.bt_seleccionar_empleado.PerformClick()
                     End Sub
        elegir()
        Contestando(Sub() b.bt_añadir_empleado.PerformClick())
        Assert.Contains("relativos a la baja no son correctos", Log(b))
        Assert.Equal(0, Filas(id).Rows.Count)

        ' Con fecha entra; elegido otra vez sin fecha, Actualizar tampoco la cambia por la de hoy
        AñadirLinea(b, 97001)
        ' Cleared so that the next Contains matches only the Update's message, not the earlier Add
        ' rejection.
        b.flp_log.Controls.Clear()
        elegir()
        b.dtg_empleados.ClearSelection()
        b.dtg_empleados.Rows(0).Selected = True
        Contestando(Sub() b.bt_actualizar_empleado.PerformClick())
        Assert.Contains("relativos a la baja no son correctos", Log(b))
        ' The rejected Update leaves the stored date at ten days ahead rather than today.
        Assert.Equal(Today.AddDays(10), CDate(Filas(id).Rows(0)("f_alta_baja")))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Nueva_solicitud_empieza_sin_las_copias_de_la_anterior()
        CerrarVentanas()
        Dim b = Abrir(ADMIN)
        NuevaSolicitud(b)
        For Each correo In {"uno@empresa.example", "dos@empresa.example"}
            b.tb_concopia.Text = correo
            Contestando(Sub() b.bt_anadir_concopia.PerformClick())
        Next
        Dim etiquetas = Function() b.tlp_concopia.Controls.OfType(Of Label).Where(Function(l) l.Name <> "lb_concopia").Select(Function(l) l.Text).ToList
        Assert.Equal(2, etiquetas().Count)
        ' A new request clears the previous request's copy labels. The copy added next is saved
        ' only under the new id.
        Dim id = NuevaSolicitud(b)
        Assert.Empty(etiquetas())
        b.tb_concopia.Text = "uno@empresa.example"
        Contestando(Sub() b.bt_anadir_concopia.PerformClick())
        Assert.Equal({"uno@empresa.example"}, etiquetas())
        Assert.Equal(1L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_altasbajas_email_concopia WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id)))
        CerrarVentanas()
    End Sub

End Class
