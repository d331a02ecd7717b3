''' <summary>
''' Alojamientos: reservas de hotel y viajes (Nuevo_Alojamiento, Causas_checkout) y Consultar
''' Personal Disponible (Consultas_reservas), a través de los manejadores del propio formulario.
''' Las reservas de prueba van en 2031-2032 y llevan la marca PRUEBA-93000 en observaciones.
''' </summary>
Public Class AlojamientosTests

    ''' <summary>
    ''' Prefix written at the start of the observaciones of every reservation and trip these tests
    ''' create. The constructor and Reservas match it with LIKE 'PRUEBA-93000%', so rows carrying it
    ''' count as test rows: they are wiped before each test and are the only reservations the
    ''' assertions look at.
    ''' </summary>
    Private Const MARCA As String = "PRUEBA-93000"

    ''' <summary>
    ''' xUnit builds a new instance for each Fact, so this reset runs before every test. It closes
    ''' open windows, deletes marked reservations and trips, removes test hotels with their room
    ''' types and prices, restores hotel 93001, and drops the transport media, agencies and
    ''' delegation rows that the tests insert.
    ''' </summary>
    Public Sub New()
        CerrarVentanas()
        Consulta("DELETE FROM cptcn_hotel_reservas WHERE observaciones LIKE '" & MARCA & "%'")
        Consulta("DELETE FROM cptcn_viajes_reservas WHERE observaciones LIKE '" & MARCA & "%'")
        ' Prices go first, then room types, then hotels. The first two statements find their rows
        ' by joining to cptcn_hoteles on cod_hotel. If the hotels were deleted earlier, those
        ' joins would match nothing and the child rows would be left behind.
        Consulta("DELETE FROM cptcn_tipos_habitacion_precio WHERE id_tipo_habitacion IN (SELECT t.id_tipo_habitacion FROM cptcn_tipos_habitacion AS t JOIN cptcn_hoteles AS h ON h.id_hotel = t.id_hotel WHERE h.cod_hotel LIKE 'HOTEL PRUEBA 93000%')")
        Consulta("DELETE t FROM cptcn_tipos_habitacion AS t JOIN cptcn_hoteles AS h ON h.id_hotel = t.id_hotel WHERE h.cod_hotel LIKE 'HOTEL PRUEBA 93000%'")
        ' Besides the new test hotels, this removes any other hotel named 'HOTEL PRUEBAS ALOJ'
        ' than 93001. Typing "PRUEBAS ALOJ" in the hotel search then leaves one entry, which
        ' Elegir needs, and the hotel list search returns just {93001}.
        Consulta("DELETE FROM cptcn_hoteles WHERE cod_hotel LIKE 'HOTEL PRUEBA 93000%' OR (id_hotel <> 93001 AND cod_hotel = 'HOTEL PRUEBAS ALOJ')")
        ' Undoes the contact edit made by the Datos Hotel test. That test also expects
        ' observaciones to stay NULL after its update, so the column is reset here.
        Consulta("UPDATE cptcn_hoteles SET contacto = 'Lucía', observaciones = NULL, f_eliminar = NULL WHERE id_hotel = 93001")
        Consulta("DELETE FROM cptcn_viajes_medios_transporte WHERE cod_medio_transporte LIKE '%93000'")
        Consulta("DELETE FROM cptcn_viajes_agencias WHERE cod_agencia LIKE '%93000'")
        ' The delegation change in the reservation list writes a cptcn_categorias_jr row for
        ' employee 93001. Clearing it lets that test read a single active id_delegacion with
        ' Escalar.
        Consulta("DELETE FROM cptcn_categorias_jr WHERE cod_empleado = 93001")
    End Sub

    ''' <summary>
    ''' Creates the form under the DEMO user id and shows it. Application.DoEvents lets queued
    ''' window messages run before the test starts reading or setting controls.
    ''' </summary>
    Private Function Abrir() As Nuevo_Alojamiento
        Dim f As New Nuevo_Alojamiento With {._auth_id = CStr(DEMO)}
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Searches every control of type T under the container and takes the last one with that name.
    ''' Later lookups therefore reach the most recently added control when names repeat, such as
    ''' tb_buscar, bt_guardar or tb_hotel in several group boxes. LINQ Last throws
    ''' InvalidOperationException when nothing matches, which fails the test at the lookup.
    ''' </summary>
    Private Function Buscar(Of T As Control)(contenedor As Control, nombre As String) As T
        Return ControlesDe(Of T)(contenedor).Last(Function(c) c.Name = nombre)
    End Function

    ''' <summary>
    ''' PerformClick raises the button's Click handler the way a user click would. Any modal the
    ''' handler opens has to be answered by wrapping the call in Responder.
    ''' </summary>
    Private Sub Pulsar(contenedor As Control, nombre As String)
        Buscar(Of Button)(contenedor, nombre).PerformClick()
    End Sub

    ''' <summary>
    ''' Como Contestando, pero el diálogo Causas_checkout se contesta marcando la causa pedida y
    ''' pulsando su OK (o Cancelar); los demás modales con Aceptar/Sí. Devuelve los textos vistos.
    ''' </summary>
    Private Function Responder(accion As Action, Optional causa As Integer = 2, Optional cancelar As Boolean = False) As List(Of String)
        ' Collects one entry per modal seen while accion runs. The checkout-cause dialog is
        ' recorded by its type name; any other form is recorded by its private msgbox_text field,
        ' read through reflection, or by its caption when that field is absent.
        Dim textos As New List(Of String)
        Atendiendo(accion, Sub(f As Form)
            ' A form that has already been disposed is skipped, so it adds no entry to textos.
            If f.IsDisposed Then Exit Sub
            If TypeOf f Is Causas_checkout Then
                textos.Add("Causas_checkout")
                ' The radio whose Tag equals causa, compared as strings, is checked. For example,
                ' causa:=3 picks the radio tagged "3", and the first test then reads id_causa = 3
                ' from the saved row. If no tag matches, OK is pressed with whatever the dialog
                ' had checked.
                Dim rb = ControlesDe(Of RadioButton)(f).FirstOrDefault(Function(r) CStr(r.Tag) = CStr(causa))
                If rb IsNot Nothing Then rb.Checked = True
                Buscar(Of Button)(f, If(cancelar, "bt_cancel", "bt_Ok")).PerformClick()
            Else
                Dim campo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                textos.Add(If(campo IsNot Nothing, CStr(campo.GetValue(f)), f.Text))
                ' Setting DialogResult closes a form shown with ShowDialog. The accept button's
                ' own result is used, so a Yes/No box gets the answer its default button gives. A
                ' result of None would not close the form, hence the fallback to OK on the next
                ' line.
                f.DialogResult = If(f.AcceptButton IsNot Nothing, f.AcceptButton.DialogResult, DialogResult.OK)
                If f.DialogResult = DialogResult.None Then f.DialogResult = DialogResult.OK
            End If
        End Sub)
        Return textos
    End Function

    'Escribe en el buscador (tb_X / lbx_X) un texto que deja un solo elemento y lo elige
    Private Sub Elegir(contenedor As Control, caja As String, texto As String)
        ' Typing the text triggers the form's search handler. The assertion checks that the box
        ' was replaced by a single list entry, which starts with "(" as in "(93001) ALOJ PRUEBA
        ' UNO, EVA". A text matching zero entries, or more than one, fails here.
        Dim tb = Buscar(Of TextBox)(contenedor, caja)
        tb.Text = texto
        Assert.StartsWith("(", tb.Text)
    End Sub

    ''' <summary>
    ''' Fills the hotel and room panels in the order a user would: choose and confirm the hotel,
    ''' pick the room type, touch both dates, set them, and write the observations. The room types
    ''' come from the chosen hotel, so the hotel step has to run first. FindStringExact returns -1
    ''' for an unknown type, which leaves no type selected.
    ''' </summary>
    Private Sub PrepararReserva(f As Nuevo_Alojamiento, hotel As String, tipo As String, checkin As Date, checkout As Date, observaciones As String)
        Elegir(f.gb_hotel, "tb_hotel", hotel)
        Pulsar(f.gb_hotel, "bt_seleccionar_hotel")
        Dim cb_tipo = Buscar(Of ComboBox)(f.gb_regimen_alojamiento, "cb_tipo_habitacion")
        cb_tipo.SelectedIndex = cb_tipo.FindStringExact(tipo)
        'Un clic en cada fecha, como el usuario, la enseña otra vez tras un guardado
        For Each nombre In {"dtp_chekin", "dtp_chekout"}
            ' Calls the protected OnMouseDown through Evento, with the mouse arguments produced by
            ' ProcesosTests.Clic().
            Evento(Buscar(Of DateTimePicker)(f.gb_regimen_alojamiento, nombre), "OnMouseDown", ProcesosTests.Clic())
        Next
        ' Check-in is set before check-out, so a check-out earlier than check-in reaches the save
        ' handler only when a test passes such dates on purpose.
        Buscar(Of DateTimePicker)(f.gb_regimen_alojamiento, "dtp_chekin").Value = checkin
        Buscar(Of DateTimePicker)(f.gb_regimen_alojamiento, "dtp_chekout").Value = checkout
        ' Starting the text with MARCA is what makes the saved row visible to Reservas and to the
        ' constructor's cleanup.
        Buscar(Of TextBox)(f.gb_observaciones, "tb_observaciones_internas").Text = observaciones
    End Sub

    Private Function Reservas(filtro As String) As DataTable
        ' filtro is pasted into the WHERE clause after the mark and the f_eliminar IS NULL
        ' conditions, so it must be a valid SQL condition. Rows come back in id order, which is
        ' save order. Historic copies have f_eliminar set and never appear here.
        Return Consulta("SELECT * FROM cptcn_hotel_reservas WHERE f_eliminar IS NULL AND observaciones LIKE '" & MARCA & "%' AND " & filtro & " ORDER BY id_hotel_reserva")
    End Function

    <Fact>
    Public Sub Reserva_de_un_empleado_con_causa_se_guarda_enlaza_el_requerido_y_se_muestra_por_numero()
        Dim f = Abrir()
        ' Employee 1001 becomes the guest, and the next two lines make the DEMO user (code 1) the
        ' solicitante. The later asserts read cod_empleado 1001 and solicitante 1 from the same
        ' row.
        Elegir(f.gb_empleado, "tb_empleado", "GARCIA LOPEZ")
        Pulsar(f.gb_empleado, "bt_seleccionar_empleado")
        Assert.Equal("1001", Buscar(Of TextBox)(f.gb_datos_reserva_hotel, "tb_cod_empleado_seleccionado").Text)
        Elegir(f.gb_empleado, "tb_empleado", "DEMO USUARIO")
        Pulsar(f.gb_empleado, "bt_solicitante")
        PrepararReserva(f, "PRUEBAS ALOJ", "DOBLE", #3/2/2031#, #3/9/2031#, MARCA & " individual")
        'El alojamiento requerido 93001 (semilla) que esta reserva cubre
        Consulta("UPDATE cptcn_hotel_requeridos SET id_reserva = NULL WHERE id_hotel_requerido = 93001")
        ' Typing the required-stay id links the new reservation to it. After the save,
        ' cptcn_hotel_requeridos.id_reserva must hold the new reservation number (checked below),
        ' which is why it was reset to NULL just before.
        Buscar(Of TextBox)(f.gb_regimen_alojamiento, "tb_id_hotel_requerido").Text = "93001"
        ' Answers the checkout-cause dialog with cause 3. The next two asserts require exactly one
        ' cause dialog and the "Reserva guardada" message.
        Dim textos = Responder(Sub() Pulsar(f.gb_regimen_alojamiento, "bt_generar_alojamiento"), causa:=3)
        Assert.Contains("Reserva guardada", textos)
        Assert.Equal(1, textos.Where(Function(t) t = "Causas_checkout").Count())

        Dim r = Reservas("cod_empleado = 1001")
        Assert.Equal(1, r.Rows.Count)
        Assert.Equal(93001, CInt(r.Rows(0)("id_hotel")))
        ' Choosing DOBLE for hotel 93001 stores room type id 93002.
        Assert.Equal(93002, CInt(r.Rows(0)("id_tipo_habitacion")))
        Assert.Equal(3, CInt(r.Rows(0)("id_causa")))
        Assert.Equal(1, CInt(r.Rows(0)("solicitante")))
        Assert.Equal(#3/2/2031#, CDate(r.Rows(0)("checkin")))
        ' After a save, the form shows the new id_hotel_reserva in tb_num_reserva.
        Assert.Equal(CStr(r.Rows(0)("id_hotel_reserva")), Buscar(Of TextBox)(f.gb_regimen_alojamiento, "tb_num_reserva").Text)
        Assert.Equal(CInt(r.Rows(0)("id_hotel_reserva")), CInt(Escalar("SELECT id_reserva FROM cptcn_hotel_requeridos WHERE id_hotel_requerido = 93001")))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Reserva_multiple_y_compartida_guardan_una_fila_por_empleado_y_vacian_la_rejilla()
        Dim f = Abrir()
        ' bt_multiple adds each chosen employee as a row of dtg_multiple, so the grid holds one
        ' row per employee, two here.
        For Each nombre In {"GARCIA LOPEZ", "MARTINEZ RUIZ"}
            Elegir(f.gb_empleado, "tb_empleado", nombre)
            Pulsar(f.gb_empleado, "bt_multiple")
        Next
        Dim rejilla = Buscar(Of DataGridView)(f.gb_multiple, "dtg_multiple")
        Assert.Equal(2, rejilla.Rows.Count)
        PrepararReserva(f, "PRUEBAS ALOJ", "DUI", #4/6/2031#, #4/10/2031#, MARCA & " multiple")
        Dim textos = Responder(Sub() Pulsar(f.gb_regimen_alojamiento, "bt_generar_alojamiento"))
        Assert.Contains("Reservas guardadas", textos)
        Dim r = Reservas("checkin = '2031-04-06'")
        ' One row per employee, in the order they were added to the grid, and all with compartida
        ' = 0. After the save no DataGridView remains under gb_multiple.
        Assert.Equal({1001, 1002}, r.Rows.Cast(Of DataRow).Select(Function(x) CInt(x("cod_empleado"))).ToArray)
        Assert.All(r.Rows.Cast(Of DataRow), Sub(x) Assert.Equal(0, CInt(x("compartida"))))
        Assert.Empty(ControlesDe(Of DataGridView)(f.gb_multiple))

        'Compartida: dos empleados en la misma habitación; el siguiente guardado es ya individual
        For Each nombre In {"SANCHEZ PEREZ", "DEMO USUARIO"}
            Elegir(f.gb_empleado, "tb_empleado", nombre)
            Pulsar(f.gb_empleado, "bt_compartido")
        Next
        PrepararReserva(f, "PRUEBAS ALOJ", "DOBLE", #5/4/2031#, #5/8/2031#, MARCA & " compartida")
        Responder(Sub() Pulsar(f.gb_regimen_alojamiento, "bt_generar_alojamiento"))
        r = Reservas("checkin = '2031-05-04'")
        Assert.Equal({1003, 1}, r.Rows.Cast(Of DataRow).Select(Function(x) CInt(x("cod_empleado"))).ToArray)
        Assert.All(r.Rows.Cast(Of DataRow), Sub(x) Assert.Equal(1, CInt(x("compartida"))))

        ' With a single employee chosen after the shared save, only one row (1001) is stored for
        ' June. This shows the shared list was emptied by the previous save.
        Elegir(f.gb_empleado, "tb_empleado", "GARCIA LOPEZ")
        Pulsar(f.gb_empleado, "bt_seleccionar_empleado")
        PrepararReserva(f, "PRUEBAS ALOJ", "DUI", #6/1/2031#, #6/3/2031#, MARCA & " despues")
        Responder(Sub() Pulsar(f.gb_regimen_alojamiento, "bt_generar_alojamiento"))
        r = Reservas("checkin = '2031-06-01'")
        Assert.Equal({1001}, r.Rows.Cast(Of DataRow).Select(Function(x) CInt(x("cod_empleado"))).ToArray)
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Reserva_solapada_o_incompleta_se_rechaza_sin_guardar()
        Dim f = Abrir()
        Elegir(f.gb_empleado, "tb_empleado", "MARTINEZ RUIZ")
        Pulsar(f.gb_empleado, "bt_seleccionar_empleado")
        PrepararReserva(f, "PRUEBAS ALOJ", "DUI", #7/1/2031#, #7/10/2031#, MARCA & " primera")
        ' First stay, 1 to 10 July 2031, for employee 1002. The later overlap checks compare
        ' against it.
        Responder(Sub() Pulsar(f.gb_regimen_alojamiento, "bt_generar_alojamiento"))
        'Tras guardar, las fechas quedan en blanco: otra vez sin elegirlas no se guarda
        Dim textos = Responder(Sub() Pulsar(f.gb_regimen_alojamiento, "bt_generar_alojamiento"))
        Assert.Contains(textos, Function(t) t.Contains("No ha introducido asunto o fechas"))
        'Se solapa un día: rechazada. Empieza el día de salida: se admite.
        PrepararReserva(f, "PRUEBAS ALOJ", "DUI", #7/9/2031#, #7/12/2031#, MARCA & " solapada")
        textos = Responder(Sub() Pulsar(f.gb_regimen_alojamiento, "bt_generar_alojamiento"))
        Assert.Contains(textos, Function(t) t.Contains("tienen una reserva activa"))
        ' The rejected overlapping stay (9 to 12 July against 1 to 10 July) leaves no row for 1002
        ' starting on 9 July.
        Assert.Equal(0, Reservas("cod_empleado = 1002 AND checkin = '2031-07-09'").Rows.Count)
        PrepararReserva(f, "PRUEBAS ALOJ", "DUI", #7/10/2031#, #7/12/2031#, MARCA & " contigua")
        Responder(Sub() Pulsar(f.gb_regimen_alojamiento, "bt_generar_alojamiento"))
        ' A stay starting on 10 July, the day the first one checks out, is stored. Sharing the
        ' checkout day is therefore not treated as an overlap.
        Assert.Equal(1, Reservas("cod_empleado = 1002 AND checkin = '2031-07-10'").Rows.Count)

        'Sin tipo de habitación, sin empleado o con la salida antes de la entrada
        Dim cb_tipo = Buscar(Of ComboBox)(f.gb_regimen_alojamiento, "cb_tipo_habitacion")
        PrepararReserva(f, "PRUEBAS ALOJ", "DUI", #8/1/2031#, #8/3/2031#, MARCA & " incompleta")
        ' PrepararReserva picked DUI, so the type is cleared afterwards to reach the "Datos
        ' incompletos" branch.
        cb_tipo.SelectedIndex = -1
        textos = Responder(Sub() Pulsar(f.gb_regimen_alojamiento, "bt_generar_alojamiento"))
        Assert.Contains("Datos incompletos", textos)
        PrepararReserva(f, "PRUEBAS ALOJ", "DUI", #8/1/2031#, #8/3/2031#, MARCA & " incompleta")
        ' Same fully prepared stay, but with the selected employee code blanked, which also gives
        ' "Datos incompletos".
        Buscar(Of TextBox)(f.gb_datos_reserva_hotel, "tb_cod_empleado_seleccionado").Text = ""
        textos = Responder(Sub() Pulsar(f.gb_regimen_alojamiento, "bt_generar_alojamiento"))
        Assert.Contains("Datos incompletos", textos)
        ' Check-in on 3 August and check-out on 1 August make the save reply "fechas no validas".
        ' The assertion after it checks that none of the three attempts stored a row.
        PrepararReserva(f, "PRUEBAS ALOJ", "DUI", #8/3/2031#, #8/1/2031#, MARCA & " incompleta")
        textos = Responder(Sub() Pulsar(f.gb_regimen_alojamiento, "bt_generar_alojamiento"))
        Assert.Contains(textos, Function(t) t.Contains("fechas no validas"))
        Assert.Equal(0, Reservas("observaciones LIKE '%incompleta'").Rows.Count)

        'Cancelar la causa de salida cancela la reserva
        Elegir(f.gb_empleado, "tb_empleado", "MARTINEZ RUIZ")
        Pulsar(f.gb_empleado, "bt_seleccionar_empleado")
        PrepararReserva(f, "PRUEBAS ALOJ", "DUI", #9/1/2031#, #9/3/2031#, MARCA & " cancelada")
        ' cancelar:=True presses bt_cancel in the cause dialog. The save then shows "Operación
        ' cancelada." and stores nothing.
        textos = Responder(Sub() Pulsar(f.gb_regimen_alojamiento, "bt_generar_alojamiento"), cancelar:=True)
        Assert.Contains("Operación cancelada.", textos)
        Assert.Equal(0, Reservas("observaciones LIKE '%cancelada'").Rows.Count)
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Modificar_la_reserva_mostrada_guarda_los_cambios_y_una_copia_historica()
        Dim f = Abrir()
        Elegir(f.gb_empleado, "tb_empleado", "SANCHEZ PEREZ")
        Pulsar(f.gb_empleado, "bt_seleccionar_empleado")
        PrepararReserva(f, "PRUEBAS ALOJ", "DUI", #10/1/2031#, #10/5/2031#, MARCA & " a modificar")
        Responder(Sub() Pulsar(f.gb_regimen_alojamiento, "bt_generar_alojamiento"))
        ' The id is read back from the database, because the form is closed before the reservation
        ' is reopened.
        Dim id = CInt(Reservas("cod_empleado = 1003 AND checkin = '2031-10-01'").Rows(0)("id_hotel_reserva"))

        'Otra ventana muestra la reserva por su número y la modifica
        CerrarVentanas()
        f = Abrir()
        ' Typing a number into tb_num_reserva loads that reservation into the form: employee,
        ' hotel name and dates. No button press is involved.
        Buscar(Of TextBox)(f.gb_regimen_alojamiento, "tb_num_reserva").Text = CStr(id)
        Assert.Equal("1003", Buscar(Of TextBox)(f.gb_datos_reserva_hotel, "tb_cod_empleado_seleccionado").Text)
        Assert.Equal("HOTEL PRUEBAS ALOJ", Buscar(Of TextBox)(f.gb_regimen_alojamiento, "tb_hotel_seleccionado").Text)
        Assert.Equal(#10/5/2031#, Buscar(Of DateTimePicker)(f.gb_regimen_alojamiento, "dtp_chekout").Value.Date)
        Buscar(Of DateTimePicker)(f.gb_regimen_alojamiento, "dtp_chekout").Value = #10/7/2031#
        Dim cb_tipo = Buscar(Of ComboBox)(f.gb_regimen_alojamiento, "cb_tipo_habitacion")
        ' Changes check-out from 5 to 7 October and the room type to TRIPLE, which maps to id
        ' 93003 for this hotel.
        cb_tipo.SelectedIndex = cb_tipo.FindStringExact("TRIPLE")
        Dim textos = Responder(Sub() Pulsar(f.gb_regimen_alojamiento, "bt_modificar_alojamiento"))
        Assert.Contains("Se han modificado los datos indicados", textos)
        Dim r = Consulta("SELECT * FROM cptcn_hotel_reservas WHERE id_hotel_reserva = " & id)
        Assert.Equal(#10/7/2031#, CDate(r.Rows(0)("checkout")))
        Assert.Equal(93003, CInt(r.Rows(0)("id_tipo_habitacion")))
        ' The modification keeps the old version as a separate row with f_eliminar set and the old
        ' check-out of 5 October. Exactly one such copy must exist, while the live row holds the
        ' new values.
        Assert.Equal(1L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_hotel_reservas WHERE f_eliminar IS NOT NULL AND observaciones LIKE '" & MARCA & " a modificar' AND checkout = '2031-10-05'")))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Modificar_una_reserva_eliminada_avisa_y_cancelar_la_causa_no_avisa_mas()
        ' The reservation is inserted directly and then soft-deleted by setting f_eliminar, so the
        ' form loads a reservation that is already removed.
        Dim id = NuevaReserva(1003, "2031-12-01", "2031-12-05", "eliminada")
        Consulta("UPDATE cptcn_hotel_reservas SET f_eliminar = NOW() WHERE id_hotel_reserva = " & id)
        Dim f = Abrir()
        Buscar(Of TextBox)(f.gb_regimen_alojamiento, "tb_num_reserva").Text = CStr(id)
        Dim textos = Responder(Sub() Pulsar(f.gb_regimen_alojamiento, "bt_modificar_alojamiento"))
        ' The first attempt produces two dialogs, and neither is the success message.
        Assert.Equal(2, textos.Count)
        Assert.DoesNotContain("Se han modificado los datos indicados", textos)
        ' When the second attempt is cancelled at the cause dialog, only the cause dialog and the
        ' cancellation message appear. The notice from the first attempt does not come back.
        textos = Responder(Sub() Pulsar(f.gb_regimen_alojamiento, "bt_modificar_alojamiento"), cancelar:=True)
        Assert.Equal({"Causas_checkout", "Operación cancelada."}, textos.ToArray)
        CerrarVentanas()
    End Sub

    'Abre la lista (botón del panel de hoteles) y devuelve su rejilla
    Private Function ListaReservas(f As Nuevo_Alojamiento) As DataGridView
        ' Opens the reservation list from the hotel panel and returns the last grid inside
        ' gb_listado_reservas. The tests fetch the grid again after every filter or action instead
        ' of keeping the old reference.
        Pulsar(f.gb_hotel, "bt_listado_reservas")
        Return ControlesDe(Of DataGridView)(Buscar(Of GroupBox)(f, "gb_listado_reservas")).Last
    End Function

    Private Function Fila(rejilla As DataGridView, id As Integer) As DataGridViewRow
        ' Cells are compared as strings, so the type of the Numero value does not matter. First
        ' throws when the id is missing, so calling Fila on its own asserts that the row is
        ' present.
        Return rejilla.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("Numero").Value) = CStr(id))
    End Function

    Private Sub Seleccionar(rejilla As DataGridView, id As Integer)
        ' Clears the selection first, so the list's buttons act on exactly the one reservation the
        ' test picked.
        rejilla.ClearSelection()
        Fila(rejilla, id).Selected = True
    End Sub

    Private Sub Evento(control As Control, metodo As String, args As EventArgs)
        ' Invokes a protected On* handler by reflection. The lookup asks for a method whose single
        ' parameter has the runtime type of args; if none is found, GetMethod returns Nothing and
        ' Invoke raises NullReferenceException.
        control.GetType().GetMethod(metodo, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(control, {args})
    End Sub

    Private Function NuevaReserva(cod_empleado As Integer, checkin As String, checkout As String, texto As String) As Integer
        ' Writes the reservation straight to the table for hotel 93001, with fixed ids for the
        ' other foreign keys and the text "MARCA texto" in observaciones.
        Consulta("INSERT INTO cptcn_hotel_reservas (cod_empleado, id_hotel, id_asunto, id_tipo_habitacion, id_regimen_alojamiento, id_canal_reserva, checkin, checkout, solicitante, f_solicitud, observaciones, descuento_empleado, compartida, e_crear, f_crear) VALUES (" &
                 cod_empleado & ", 93001, 1, 93001, 1, 1, '" & checkin & "', '" & checkout & "', 1, CURDATE(), '" & MARCA & " " & texto & "', 0, 0, 1, NOW())")
        ' Returns the highest id carrying exactly that observation text. Each call in a test
        ' therefore needs its own texto to get its own row back.
        Return CInt(Escalar("SELECT MAX(id_hotel_reserva) FROM cptcn_hotel_reservas WHERE observaciones = '" & MARCA & " " & texto & "'"))
    End Function

    <Fact>
    Public Sub Lista_de_reservas_busca_filtra_por_mes_y_anula_cambia_fechas_elimina_y_cambia_delegacion()
        ' Three stays for employee 93001 in January, February and March 2032, each from the 10th
        ' to the 20th.
        Dim a = NuevaReserva(93001, "2032-01-10", "2032-01-20", "lista a")
        Dim b = NuevaReserva(93001, "2032-02-10", "2032-02-20", "lista b")
        Dim c = NuevaReserva(93001, "2032-03-10", "2032-03-20", "lista c")
        Dim f = Abrir()
        Dim rejilla = ListaReservas(f)
        ' The default list is capped at 500 rows. The three new reservations still have to appear
        ' in it.
        Assert.True(rejilla.Rows.Count <= 500)
        Fila(rejilla, a) : Fila(rejilla, b) : Fila(rejilla, c)

        'Búsqueda de texto en memoria (todas las palabras)
        Dim gb = Buscar(Of GroupBox)(f, "gb_listado_reservas")
        ' The search runs over rows already loaded. "PRUEBA-93000 LISTA" keeps rows containing
        ' every word, which here are exactly a, b and c.
        Buscar(Of TextBox)(gb, "tb_buscar").Text = MARCA & " LISTA"
        rejilla = ControlesDe(Of DataGridView)(gb).Last
        Assert.Equal({a, b, c}.OrderBy(Function(x) x), rejilla.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("Numero").Value)).OrderBy(Function(x) x))
        Buscar(Of TextBox)(gb, "tb_buscar").Text = ""

        'Un mes: solo las que tocan febrero de 2032, con sus noches de ese mes
        Dim dtp = Buscar(Of DateTimePicker)(gb, "dtp_filtro_mensual")
        dtp.Value = #2/15/2032#
        ' The month filter is applied when the picker loses focus, so OnLeave is raised directly
        ' after the value is set.
        Evento(dtp, "OnLeave", EventArgs.Empty)
        rejilla = ControlesDe(Of DataGridView)(gb).Last
        Assert.Equal(CStr(b), CStr(rejilla.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("nombre").Value).StartsWith("ALOJ PRUEBA UNO")).Cells("Numero").Value))
        ' Reservation b runs from 10 to 20 February, which gives 20 - 10 = 10 nights inside
        ' February.
        Assert.Equal(10, CInt(Fila(rejilla, b).Cells("noches").Value))

        'Todas (sin límite)
        Pulsar(gb, "bt_listado_completo")
        rejilla = ControlesDe(Of DataGridView)(gb).Last
        Fila(rejilla, a) : Fila(rejilla, c)

        'Cambiar entrada y salida desde la rejilla, con la causa de salida
        Fila(rejilla, a).Cells("checkout").Value = #1/25/2032#
        Seleccionar(rejilla, a)
        Dim textos = Responder(Sub() Pulsar(gb, "bt_Modificar"), causa:=1)
        Assert.Contains("Se han modificado los datos indicados", textos)
        Assert.Equal(#1/25/2032#, CDate(Escalar("SELECT checkout FROM cptcn_hotel_reservas WHERE id_hotel_reserva = " & a)))
        'Una fecha que pisa otra reserva del empleado se rechaza
        rejilla = ControlesDe(Of DataGridView)(gb).Last
        ' Moving c's check-in to 15 February puts it inside b (10 to 20 February), which is still
        ' active at this point. The change is refused and the stored check-in stays 10 March.
        Fila(rejilla, c).Cells("checkin").Value = #2/15/2032#
        Seleccionar(rejilla, c)
        textos = Responder(Sub() Pulsar(gb, "bt_Modificar"))
        Assert.Contains(textos, Function(t) t.Contains("tiene una reserva activa"))
        Assert.Equal(#3/10/2032#, CDate(Escalar("SELECT checkin FROM cptcn_hotel_reservas WHERE id_hotel_reserva = " & c)))

        'Anular
        rejilla = ControlesDe(Of DataGridView)(gb).Last
        Seleccionar(rejilla, b)
        Responder(Sub() Pulsar(gb, "bt_Anular_alojamiento"))
        ' Annulling sets anulado to "anulado" and fills f_anular. The refreshed grid then shows
        ' the state as "ANULADO".
        Dim anulada = Consulta("SELECT anulado, f_anular, e_anular FROM cptcn_hotel_reservas WHERE id_hotel_reserva = " & b).Rows(0)
        Assert.Equal("anulado", CStr(anulada("anulado")))
        Assert.False(IsDBNull(anulada("f_anular")))
        rejilla = ControlesDe(Of DataGridView)(gb).Last
        Assert.Equal("ANULADO", CStr(Fila(rejilla, b).Cells("Estado").Value))

        'Eliminar
        Seleccionar(rejilla, c)
        textos = Responder(Sub() Pulsar(gb, "bt_eliminar_reserva"))
        Assert.Contains("Se ha eliminado la reserva seleccionada", textos)
        ' Removal is a soft delete: the row stays, with f_eliminar filled.
        Assert.False(IsDBNull(Escalar("SELECT f_eliminar FROM cptcn_hotel_reservas WHERE id_hotel_reserva = " & c)))

        'Cambiar la delegación del empleado de la reserva
        rejilla = ControlesDe(Of DataGridView)(gb).Last
        Seleccionar(rejilla, a)
        Dim cb = Buscar(Of ComboBox)(gb, "cb_camiar_delegacion")
        ' Delegation 2 chosen for the selected reservation's employee (93001). It is stored as the
        ' active cptcn_categorias_jr row that the constructor deletes before each test.
        cb.SelectedValue = 2
        textos = Responder(Sub() Pulsar(gb, "bt_cambiar_delegacion"))
        Assert.Contains("Se ha guardado delegación de empleado en seleccion de personal", textos)
        Assert.Equal(2, CInt(Escalar("SELECT id_delegacion FROM cptcn_categorias_jr WHERE f_eliminar IS NULL AND cod_empleado = 93001")))

        'Autofiltro: la rejilla pasa a tener filtros en las cabeceras
        Pulsar(gb, "bt_reservas_con_filtro_0")
        rejilla = ControlesDe(Of DataGridView)(gb).Last
        ' After bt_reservas_con_filtro_0, the grid's columns are DataGridViewAutoFilter text-box
        ' columns, and reservation a is still listed.
        Assert.IsType(Of DataGridViewAutoFilter.DataGridViewAutoFilterTextBoxColumn)(rejilla.Columns("Numero"))
        Fila(rejilla, a)

        'Doble clic en una fila muestra la reserva
        Pulsar(gb, "bt_listado_completo")
        rejilla = ControlesDe(Of DataGridView)(gb).Last
        ' A double-click on a's row loads that reservation into the main form: its number and its
        ' employee, 93001.
        Evento(rejilla, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, Fila(rejilla, a).Index))
        Assert.Equal(CStr(a), Buscar(Of TextBox)(f.gb_regimen_alojamiento, "tb_num_reserva").Text)
        Assert.Equal("93001", Buscar(Of TextBox)(f.gb_datos_reserva_hotel, "tb_cod_empleado_seleccionado").Text)
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Hoteles_lista_nuevo_hotel_tipos_de_habitacion_y_datos_hotel()
        Dim f = Abrir()
        'Lista y búsqueda
        Pulsar(f.gb_hotel, "bt_ver_hoteles_dtg")
        Dim gb = Buscar(Of GroupBox)(f, "gb_listado_hoteles")
        ' The hotel list search must return only 93001, which relies on the constructor's removal
        ' of duplicate names.
        Buscar(Of TextBox)(gb, "tb_buscar").Text = "PRUEBAS ALOJ"
        Dim rejilla = ControlesDe(Of DataGridView)(gb).Last
        Assert.Equal({93001}, rejilla.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("id").Value)).ToArray)

        'Nuevo hotel: la provincia rellena comunidad y país, la población se completa
        Pulsar(f.gb_hotel, "bt_nuevo_hotel")
        gb = Buscar(Of GroupBox)(f, "gb_nuevo_hotel")
        Buscar(Of TextBox)(gb, "tb_hotel").Text = "HOTEL PRUEBA 93000 NUEVO"
        Buscar(Of TextBox)(gb, "tb_direccion").Text = "Calle Sierpes 4"
        Dim cb = Buscar(Of ComboBox)(gb, "cb_provincia")
        cb.SelectedValue = "41"
        ' Province "41" is applied on OnLostFocus, which fills the autonomous community and the
        ' country. The stored hotel keeps both the province and the community.
        Evento(cb, "OnLostFocus", EventArgs.Empty)
        Assert.Equal("Andalucía", Buscar(Of TextBox)(gb, "tb_com_autonoma").Text)
        Assert.Equal("España", Buscar(Of TextBox)(gb, "tb_pais").Text)
        Dim tb_poblacion = Buscar(Of TextBox)(gb, "tb_poblacion")
        ' Typing the start of a town name completes it in the box ("Sev" becomes "Sevilla").
        tb_poblacion.Text = "Sev"
        Assert.Equal("Sevilla", tb_poblacion.Text)
        Buscar(Of TextBox)(gb, "tb_telefono").Text = "954000000"
        Dim textos = Responder(Sub() Pulsar(gb, "bt_guardar"))
        Assert.Contains("Se ha creado el hotel con los datos indicados", textos)
        Dim h = Consulta("SELECT * FROM cptcn_hoteles WHERE f_eliminar IS NULL AND cod_hotel = 'HOTEL PRUEBA 93000 NUEVO'")
        Assert.Equal(1, h.Rows.Count)
        Dim id_hotel = CInt(h.Rows(0)("id_hotel"))
        ' After a save, the new hotel's id is shown in tb_id_hotel.
        Assert.Equal(CStr(id_hotel), Buscar(Of TextBox)(gb, "tb_id_hotel").Text)
        Assert.Equal("Sevilla", CStr(h.Rows(0)("provincia")))
        Assert.Equal("Andalucía", CStr(h.Rows(0)("comunidad_autonoma")))

        'Tipos de habitación y precios; un segundo guardado cambia el precio
        Buscar(Of CheckBox)(gb, "ck_dui").Checked = True
        ' The price is typed with a decimal comma. The second save changes the DUI price from 55,5
        ' to 60.
        Buscar(Of TextBox)(gb, "tb_dui").Text = "55,5"
        Buscar(Of CheckBox)(gb, "ck_apartamento").Checked = True
        Buscar(Of TextBox)(gb, "tb_apartamento").Text = "120"
        textos = Responder(Sub() Pulsar(gb, "bt_guardar_tipos_habitaciones"))
        Assert.Contains("Modificaciones realizadas", textos)
        Buscar(Of TextBox)(gb, "tb_dui").Text = "60"
        Responder(Sub() Pulsar(gb, "bt_guardar_tipos_habitaciones"))
        ' Only room types and prices with f_eliminar NULL are read. The expected result has a
        ' single active price per type, with the latest value for DUI, formatted with an invariant
        ' decimal point.
        Dim precios = Consulta("SELECT p.cod_tipo_habitacion_pax AS tipo, tp.precio FROM cptcn_tipos_habitacion AS t JOIN cptcn_tipos_habitacion_pax AS p ON p.id_tipo_habitacion_pax = t.id_tipo_habitacion_pax JOIN cptcn_tipos_habitacion_precio AS tp ON tp.id_tipo_habitacion = t.id_tipo_habitacion AND tp.f_eliminar IS NULL WHERE t.f_eliminar IS NULL AND t.id_hotel = " & id_hotel & " ORDER BY tipo")
        Assert.Equal({"APARTAMENTO:120.00", "DUI:60.00"}, precios.Rows.Cast(Of DataRow).Select(Function(r) r("tipo") & ":" & CDec(r("precio")).ToString("0.00", Globalization.CultureInfo.InvariantCulture)).ToArray)

        'Datos Hotel del hotel elegido en el buscador: se ve y se modifica
        Elegir(f.gb_hotel, "tb_hotel", "PRUEBAS ALOJ")
        Pulsar(f.gb_hotel, "bt_ver_datos_hotel")
        gb = Buscar(Of GroupBox)(f, "gb_datos_hotel")
        Assert.Equal("93001", Buscar(Of TextBox)(gb, "tb_id_hotel").Text)
        Assert.Equal("Avenida de Sevilla 3", Buscar(Of TextBox)(gb, "tb_direccion").Text)
        ' Datos Hotel shows the seeded TRIPLE type checked and priced at 90.
        Assert.True(Buscar(Of CheckBox)(gb, "ck_triple").Checked)
        Assert.Equal(90D, Decimal.Parse(Buscar(Of TextBox)(gb, "tb_triple").Text))
        Buscar(Of TextBox)(gb, "tb_contacto").Text = "Recepción noche"
        textos = Responder(Sub() Pulsar(gb, "bt_actualizar"))
        Assert.Contains("Se ha modificado el hotel con los datos indicados", textos)
        h = Consulta("SELECT contacto, observaciones FROM cptcn_hoteles WHERE id_hotel = 93001")
        Assert.Equal("Recepción noche", CStr(h.Rows(0)("contacto")))
        ' Saving a new contact must leave observaciones NULL.
        Assert.True(IsDBNull(h.Rows(0)("observaciones")))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Viajes_medio_y_agencia_nuevos_crear_viaje_mostrarlo_y_listarlo()
        Dim f = Abrir()
        Pulsar(f.gb_transporte, "bt_nuevo_medio_transp")
        Dim gb = Buscar(Of GroupBox)(f, "gb_nuevo_medio_transporte")
        Buscar(Of TextBox)(gb, "tb_medio_transporte").Text = "BARCO 93000"
        Pulsar(gb, "bt_guardar")
        ' Each new transport medium and agency must be stored exactly once as an active row.
        Assert.Equal(1L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_viajes_medios_transporte WHERE f_eliminar IS NULL AND cod_medio_transporte = 'BARCO 93000'")))
        Pulsar(f.gb_transporte, "bt_nueva_agencia_transp")
        gb = Buscar(Of GroupBox)(f, "gb_nuevo_agencia_transporte")
        Buscar(Of TextBox)(gb, "tb_agencia_transporte").Text = "AGENCIA 93000"
        Pulsar(gb, "bt_guardar")
        Assert.Equal(1L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_viajes_agencias WHERE f_eliminar IS NULL AND cod_agencia = 'AGENCIA 93000'")))

        'Sin empleado ni origen: datos incompletos, nada se guarda
        Elegir(f.gb_transporte, "tb_medio_transporte", "TREN")
        Elegir(f.gb_transporte, "tb_compañia", "VIAJES DEMO")
        Buscar(Of TextBox)(f.gb_observaciones, "tb_observaciones_internas").Text = MARCA & " viaje incompleto"
        Dim textos = Responder(Sub() Pulsar(f.gb_datos_transporte, "bt_generar_viaje"))
        Assert.Contains("Datos incompletos", textos)
        ' Filling origin and destination with no employee chosen still gives "Datos incompletos",
        ' and no row is stored.
        Buscar(Of TextBox)(f.gb_datos_transporte, "tb_origen_ida").Text = "SEVILLA"
        Buscar(Of TextBox)(f.gb_datos_transporte, "tb_destino_ida").Text = "MADRID"
        textos = Responder(Sub() Pulsar(f.gb_datos_transporte, "bt_generar_viaje"))
        Assert.Contains("Datos incompletos", textos)
        Assert.Equal(0L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_viajes_reservas WHERE observaciones LIKE '%viaje incompleto'")))

        'Viaje de ida y vuelta para un empleado
        Elegir(f.gb_empleado, "tb_empleado", "SANCHEZ PEREZ")
        Pulsar(f.gb_empleado, "bt_seleccionar_empleado")
        Buscar(Of TextBox)(f.gb_datos_reserva_hotel, "tb_destino_obra").Text = "REFINERIA NORTE"
        Elegir(f.gb_transporte, "tb_medio_transporte", "TREN")
        Elegir(f.gb_transporte, "tb_compañia", "VIAJES DEMO")
        Buscar(Of CheckBox)(f.gb_datos_transporte, "ck_ida_vuelta").Checked = True
        Buscar(Of TextBox)(f.gb_datos_transporte, "tb_origen_ida").Text = "SEVILLA"
        Buscar(Of TextBox)(f.gb_datos_transporte, "tb_destino_ida").Text = "MADRID"
        ' Once ida y vuelta is checked, the return origin is filled from the outbound destination.
        Assert.Equal("MADRID", Buscar(Of TextBox)(f.gb_datos_transporte, "tb_origen_vuelta").Text)
        Buscar(Of DateTimePicker)(f.gb_datos_transporte, "dtp_ida").Value = #11/3/2031#
        Buscar(Of DateTimePicker)(f.gb_datos_transporte, "dtp_vuelta").Value = #11/14/2031#
        Buscar(Of TextBox)(f.gb_observaciones, "tb_observaciones_internas").Text = MARCA & " viaje"
        textos = Responder(Sub() Pulsar(f.gb_datos_transporte, "bt_generar_viaje"))
        Assert.Contains("Reserva guardada", textos)
        Dim v = Consulta("SELECT * FROM cptcn_viajes_reservas WHERE f_eliminar IS NULL AND observaciones = '" & MARCA & " viaje'")
        Assert.Equal(1, v.Rows.Count)
        Dim fila_v = v.Rows(0)
        Assert.Equal(1003, CInt(fila_v("cod_empleado")))
        ' The TREN entry is stored as id_medio_transporte 2.
        Assert.Equal(2, CInt(fila_v("id_medio_transporte")))
        Assert.Equal("ida-vuelta", CStr(fila_v("ida_vuelta")))
        Assert.Equal(#11/14/2031#, CDate(fila_v("vuelta")))
        Assert.Equal("REFINERIA NORTE", CStr(fila_v("destino_obra")))
        ' texto_viaje stays NULL, and the form shows the new trip number.
        Assert.True(IsDBNull(fila_v("texto_viaje")))
        Dim id_viaje = CInt(fila_v("id_viaje_reserva"))
        Assert.Equal(CStr(id_viaje), Buscar(Of TextBox)(f.gb_datos_transporte, "tb_num_viaje").Text)
        'La fecha de ida queda en blanco: solo de ida y sin elegirla no se guarda
        Buscar(Of CheckBox)(f.gb_datos_transporte, "ck_ida_vuelta").Checked = False
        textos = Responder(Sub() Pulsar(f.gb_datos_transporte, "bt_generar_viaje"))
        Assert.Contains("Revisa la fecha de ida. Proceso cancelado", textos)

        'Mostrar el viaje en otra ventana por su número
        CerrarVentanas()
        f = Abrir()
        ' Typing a trip number loads it, including the return flag and the return date.
        Buscar(Of TextBox)(f.gb_datos_transporte, "tb_num_viaje").Text = CStr(id_viaje)
        Assert.Equal("1003", Buscar(Of TextBox)(f.gb_datos_reserva_hotel, "tb_cod_empleado_seleccionado").Text)
        Assert.Equal("REFINERIA NORTE", Buscar(Of TextBox)(f.gb_datos_reserva_hotel, "tb_destino_obra").Text)
        Assert.Equal("MADRID", Buscar(Of TextBox)(f.gb_datos_transporte, "tb_destino_ida").Text)
        Assert.True(Buscar(Of CheckBox)(f.gb_datos_transporte, "ck_ida_vuelta").Checked)
        Assert.Equal(#11/14/2031#, Buscar(Of DateTimePicker)(f.gb_datos_transporte, "dtp_vuelta").Value.Date)

        'Lista de viajes: el viaje aparece; doble clic lo muestra
        Pulsar(f.gb_transporte, "bt_listado_viajes")
        gb = Buscar(Of GroupBox)(f, "gb_listado_viajes")
        Dim rejilla = ControlesDe(Of DataGridView)(gb).Last
        Dim fila_l = Fila(rejilla, id_viaje)
        Assert.Equal("TREN", CStr(fila_l.Cells("medio_transporte").Value))
        ' The number box is cleared first, so the assertion after the double-click shows that the
        ' grid reloaded the trip.
        Buscar(Of TextBox)(f.gb_datos_transporte, "tb_num_viaje").Text = ""
        Evento(rejilla, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, fila_l.Index))
        Assert.Equal(CStr(id_viaje), Buscar(Of TextBox)(f.gb_datos_transporte, "tb_num_viaje").Text)
        ' The text search narrows the trip list to this single trip.
        Buscar(Of TextBox)(gb, "tb_buscar").Text = MARCA & " VIAJE"
        rejilla = ControlesDe(Of DataGridView)(gb).Last
        Assert.Equal({id_viaje}, rejilla.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("Numero").Value)).ToArray)
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Viaje_multiple_guarda_un_viaje_por_empleado_y_vacia_la_rejilla()
        Dim f = Abrir()
        For Each nombre In {"GARCIA LOPEZ", "MARTINEZ RUIZ"}
            Elegir(f.gb_empleado, "tb_empleado", nombre)
            Pulsar(f.gb_empleado, "bt_multiple")
        Next
        Elegir(f.gb_transporte, "tb_medio_transporte", "TREN")
        Elegir(f.gb_transporte, "tb_compañia", "VIAJES DEMO")
        Buscar(Of TextBox)(f.gb_datos_transporte, "tb_origen_ida").Text = "SEVILLA"
        Buscar(Of TextBox)(f.gb_datos_transporte, "tb_destino_ida").Text = "MADRID"
        Buscar(Of DateTimePicker)(f.gb_datos_transporte, "dtp_ida").Value = #12/1/2031#
        Buscar(Of TextBox)(f.gb_observaciones, "tb_observaciones_internas").Text = MARCA & " viaje multiple"
        Dim textos = Responder(Sub() Pulsar(f.gb_datos_transporte, "bt_generar_viaje"))
        Assert.Contains("Reserva guardada", textos)
        Dim v = Consulta("SELECT cod_empleado FROM cptcn_viajes_reservas WHERE f_eliminar IS NULL AND observaciones = '" & MARCA & " viaje multiple' ORDER BY cod_empleado")
        ' One trip per employee in the grid, and no hotel reservation created from the same
        ' observations. The grid is removed after the save.
        Assert.Equal({1001, 1002}, v.Rows.Cast(Of DataRow).Select(Function(x) CInt(x("cod_empleado"))).ToArray)
        Assert.Equal(0, Reservas("observaciones LIKE '%viaje multiple'").Rows.Count)
        Assert.Empty(ControlesDe(Of DataGridView)(f.gb_multiple))
        CerrarVentanas()
    End Sub

    'Lista completa del buscador de empleados, como la enseña un clic en la caja
    Private Function ListaEmpleados(f As Nuevo_Alojamiento) As List(Of String)
        ' A click on the employee box fills lbx_employee with the whole list of the current
        ' filter. Each entry has the form "(code) NAME".
        Dim tb = Buscar(Of TextBox)(f.gb_empleado, "tb_empleado")
        Evento(tb, "OnClick", EventArgs.Empty)
        Return Buscar(Of ListBox)(f.gb_empleado, "lbx_empleado").Items.Cast(Of Object).Select(Function(o) CStr(o)).ToList
    End Function

    <Fact>
    Public Sub Listas_de_empleados_y_filtro_de_asuntos_por_proceso()
        Dim f = Abrir()
        ' The default list leaves out codes 1004 and 1006. bt_todos adds 1004, the Portugal button
        ' lists only 1006, and the managers button shows 93002 but not 93001.
        Dim alta = ListaEmpleados(f)
        Assert.Contains("(93001) ALOJ PRUEBA UNO, EVA", alta)
        Assert.DoesNotContain(alta, Function(x) x.StartsWith("(1004)") OrElse x.StartsWith("(1006)"))
        Pulsar(f.gb_empleado, "bt_todos")
        Dim todos = ListaEmpleados(f)
        Assert.Contains(todos, Function(x) x.StartsWith("(1004)"))
        Pulsar(f.gb_empleado, "bt_empleados_portugal")
        Assert.Equal({"(1006) SILVA COSTA, JOAO"}, ListaEmpleados(f).ToArray)
        Pulsar(f.gb_empleado, "bt_directivos")
        Dim directivos = ListaEmpleados(f)
        Assert.Contains("(93002) ALOJ PRUEBA DOS, LUIS", directivos)
        Assert.DoesNotContain(directivos, Function(x) x.StartsWith("(93001)"))
        Pulsar(f.gb_empleado, "bt_empleados_alta")
        ' Going back to the active-employee filter gives the same entries as at start-up; the
        ' order is not compared.
        Assert.Equal(alta.OrderBy(Function(x) x), ListaEmpleados(f).OrderBy(Function(x) x))

        'Pr. Selección: los asuntos se limitan a los del proceso elegido; al quitarlo vuelven todos
        Dim todos_asuntos = f.cb_asunto.Items.Count
        f.ck_proceso_seleccion.Checked = True
        f.cb_proceso_seleccion.SelectedValue = 2
        ' Process 2 leaves a single matter. Unchecking the box brings back the original count, and
        ' process 1 leaves a different single matter.
        Assert.Equal({"MANTENIMIENTO PUERTO BCN"}, f.cb_asunto.Items.Cast(Of DataRowView).Select(Function(r) CStr(r("nombre"))).ToArray)
        f.ck_proceso_seleccion.Checked = False
        Assert.Equal(todos_asuntos, f.cb_asunto.Items.Count)
        f.ck_proceso_seleccion.Checked = True
        f.cb_proceso_seleccion.SelectedValue = 1
        Assert.Equal({"PARADA REFINERIA NORTE"}, f.cb_asunto.Items.Cast(Of DataRowView).Select(Function(r) CStr(r("nombre"))).ToArray)
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Consultar_personal_disponible_pagina_el_personal_por_proceso()
        Dim principal As New SeleccionPersonal With {._auth_id = DEMO}
        ' The main window is shown under Contestando, which answers any modal raised while the
        ' Show call runs. The query window is then opened by calling its handler directly.
        Contestando(Sub() principal.Show())
        principal.abrir_consulta_reservas(Nothing, EventArgs.Empty)
        Dim consulta = Ventana(Of Consultas_reservas)()
        Assert.NotNull(consulta)
        Dim rejilla = ControlesDe(Of DataGridView)(consulta).First
        Dim filas = rejilla.Rows.Cast(Of DataGridViewRow).ToList
        Assert.Contains(filas, Function(r) r.Cells("cod_proceso_seleccion").Value.ToString = "PARADA REFINERIA NORTE 2025" AndAlso r.Cells("cod_empleado").Value.ToString = "1001")
        ' Requires at least one row with a non-empty personal_pendiente value.
        Assert.Contains(filas, Function(r) r.Cells("personal_pendiente").Value.ToString <> "")
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Consultar_personal_disponible_da_inicio_y_fin_del_proceso_en_cualquier_orden_de_caracteristicas()
        'Proceso 93010 con un hueco vacío; su turno va antes que las fechas y el inicio se cambió una vez
        Consulta("INSERT IGNORE INTO cptcn_proceso_seleccion (id_proceso_seleccion, cod_proceso_seleccion, id_asunto, visible, e_crear) VALUES (93010, 'PRUEBA DISPONIBLE 93010', 1, '0', 1)")
        Consulta("DELETE FROM cptcn_datos_caracteristicas_proceso_seleccion WHERE id_proceso_seleccion = 93010")
        ' Nodes are deleted through their structure rows before those rows are removed. In the
        ' other order, the join would find nothing.
        Consulta("DELETE n FROM cptcn_nodos AS n JOIN cptcn_nodo_estructura AS e ON e.id_nodo = n.id_nodo WHERE e.id_proceso_seleccion = 93010")
        Consulta("DELETE FROM cptcn_nodo_estructura WHERE id_proceso_seleccion = 93010")
        ' The turn (characteristic 3) is inserted before the dates. Characteristic 1 appears
        ' twice: '2031-01-01' already marked deleted, and '2031-02-01' still active.
        Consulta("INSERT INTO cptcn_datos_caracteristicas_proceso_seleccion (id_proceso_seleccion, id_caracteristica, id_valor, valor, e_crear, f_eliminar) VALUES
                  (93010, 3, 0, 'NOCHE', 1, NULL), (93010, 2, 0, '2031-06-30', 1, NULL), (93010, 1, 0, '2031-01-01', 1, NOW()), (93010, 1, 0, '2031-02-01', 1, NULL)")
        ' Root node first, then its structure row using that node's LAST_INSERT_ID. @raiz stores
        ' the structure row's id, and the child's id_padre refers to it. The child node points at
        ' cod_empleado '1001'.
        Consulta("INSERT INTO cptcn_nodos (tabla, campo_id, tag, nombre, id_proceso_seleccion, e_crear) VALUES ('cptcn_proceso_seleccion', 'id_proceso_seleccion', '0', 'PRUEBA DISPONIBLE 93010', 93010, 1);
                  INSERT INTO cptcn_nodo_estructura (id_proceso_seleccion, id_nodo, id_padre, orden, e_crear) VALUES (93010, LAST_INSERT_ID(), NULL, 0, 1);
                  SET @raiz = LAST_INSERT_ID();
                  INSERT INTO cptcn_nodos (tabla, campo_id, tag, nombre, e_crear) VALUES ('empleados', 'cod_empleado', '1001', 'HUECO', 1);
                  INSERT INTO cptcn_nodo_estructura (id_proceso_seleccion, id_nodo, id_padre, orden, e_crear) VALUES (93010, LAST_INSERT_ID(), @raiz, 1, 1)")
        Dim principal As New SeleccionPersonal With {._auth_id = DEMO}
        Contestando(Sub() principal.Show())
        principal.abrir_consulta_reservas(Nothing, EventArgs.Empty)
        ' The row is read from dt_copy rather than from the grid's visible rows. Single requires
        ' exactly one row for the test process.
        Dim fila = ControlesDe(Of dgv_paginado)(Ventana(Of Consultas_reservas)()).Single.dt_copy.Rows.Cast(Of DataRow).Single(Function(r) r("cod_proceso_seleccion").ToString = "PRUEBA DISPONIBLE 93010")
        ' inicio takes the active start, 2031-02-01, not the deleted one. Together with fin, this
        ' holds even though the turn was inserted before the dates.
        Assert.Equal({"2031-02-01", "2031-06-30"}, {CStr(fila("inicio")), CStr(fila("fin"))})
        CerrarVentanas()
    End Sub

End Class
