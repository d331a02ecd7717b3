''' <summary>
''' Cierre mensual de desplazamientos (Cierre_mensual, Opciones_cierre_desplazamientos) y
''' Vehiculos, abiertos con los métodos del menú de la ventana principal. Las reservas de prueba
''' son de los empleados 93001/93002 en mayo de 2033 y llevan PRUEBA-93000 en observaciones.
''' </summary>
Public Class CierreMensualTests

    ''' <summary>
    ''' Every test reservation stores this prefix in observaciones, followed by a space and its own
    ''' text. The constructor can then wipe earlier runs with one LIKE, and NuevaReserva can find
    ''' each row by its exact text.
    ''' </summary>
    Private Const MARCA As String = "PRUEBA-93000 cierre"

    ''' <summary>
    ''' These are the ids of the two reservations the constructor creates. xUnit builds a new
    ''' instance for each test, so every test gets its own fresh a and b.
    ''' </summary>
    Private ReadOnly a, b As Integer

    Public Sub New()
        CerrarVentanas()
        ' The order matters: windows close first, then every marked reservation from earlier runs
        ' is deleted, including the cruce and noviembre ones, and only then are two new ones
        ' inserted. a runs from 3 to 10 May 2033 and lies inside May. b runs from 28 April to 4
        ' May, so it starts before May, and the first test uses that to check the period start the
        ' list shows.
        Consulta("DELETE FROM cptcn_hotel_reservas WHERE observaciones LIKE '" & MARCA & "%'")
        a = NuevaReserva(93001, "2033-05-03", "2033-05-10", "a")
        b = NuevaReserva(93002, "2033-04-28", "2033-05-04", "b")
    End Sub

    Private Function NuevaReserva(cod_empleado As Integer, checkin As String, checkout As String, texto As String) As Integer
        ' Inserts one reservation with fixed hotel, room, board and channel ids and with the dates
        ' given as 'yyyy-mm-dd' text. f_crear is set to a day before now rather than left NULL,
        ' since the note above Esperar says a value written over NULL does not count as a change.
        Consulta("INSERT INTO cptcn_hotel_reservas (cod_empleado, id_hotel, id_asunto, id_tipo_habitacion, id_regimen_alojamiento, id_canal_reserva, checkin, checkout, solicitante, f_solicitud, observaciones, destino, descuento_empleado, compartida, e_crear, f_crear) VALUES (" &
                 cod_empleado & ", 93001, 1, 93001, 1, 1, '" & checkin & "', '" & checkout & "', 1, CURDATE(), '" & MARCA & " " & texto & "', 'SEVILLA', 0, 0, 1, NOW() - INTERVAL 1 DAY)")
        ' The id is read back by matching the exact observaciones, e.g. 'PRUEBA-93000 cierre a'
        ' for texto "a". MAX takes the newest row if that text matches more than one.
        Return CInt(Escalar("SELECT MAX(id_hotel_reserva) FROM cptcn_hotel_reservas WHERE observaciones = '" & MARCA & " " & texto & "'"))
    End Function

    Private Function Principal() As SeleccionPersonal
        ' Builds the main window as the DEMO user and shows it inside Contestando, so the messages
        ' raised while it opens are handled. The menu handlers are then called on this window
        ' directly.
        Dim p As New SeleccionPersonal With {._auth_id = DEMO}
        Contestando(Sub() p.Show())
        Return p
    End Function

    Private Function Boton(contenedor As Control, tag As String) As Button
        ' Single makes the tag a unique key among the container's buttons: no match, or two
        ' matches, throws and fails the test.
        Return ControlesDe(Of Button)(contenedor).Single(Function(x) CStr(x.Tag) = tag)
    End Function

    'Abre el cierre desde el menú y elige mayo de 2033
    Private Function AbrirMayo() As Cierre_mensual
        ' The menu handler is called directly with no sender, and Ventana then picks up the
        ' Cierre_mensual window it opened.
        Principal().abrir_cierre_mensual(Nothing, EventArgs.Empty)
        Dim cierre = Ventana(Of Cierre_mensual)()
        ' The form has a single DateTimePicker. Setting it to any day of May 2033 selects that
        ' month and, as the later reselection shows, reloads the list.
        ControlesDe(Of DateTimePicker)(cierre).Single.Value = #5/15/2033#
        Return cierre
    End Function

    Private Function Rejilla(cierre As Cierre_mensual) As DataGridView
        ' The reservation list is taken to be the last DataGridView that ControlesDe finds in the
        ' form.
        Return ControlesDe(Of DataGridView)(cierre).Last
    End Function

    Private Sub Seleccionar(cierre As Cierre_mensual, ParamArray ids() As Integer)
        Dim g = Rejilla(cierre)
        ' Ids with no row in the list are silently ignored, so a missing reservation shows up only
        ' in the later assertions.
        g.ClearSelection()
        For Each fila As DataGridViewRow In g.Rows
            If ids.Contains(CInt(fila.Cells("Numero").Value)) Then fila.Selected = True
        Next
    End Sub

    'update_insert_select_tabla solo ve cambio si f_crear cambia (un valor sobre NULL no cuenta):
    'entre dos escrituras de la misma reserva pasa al menos un segundo, como con un usuario
    Private Sub Esperar()
        ' The wait is 1100 ms rather than 1000 so the clock is sure to pass the next whole second
        ' between two writes of the same reservation.
        Threading.Thread.Sleep(1100)
    End Sub

    Private Function Reserva(id As Integer) As DataRow
        ' Rows(0) throws if the id no longer exists.
        Return Consulta("SELECT * FROM cptcn_hotel_reservas WHERE id_hotel_reserva = " & id).Rows(0)
    End Function

    'Abre las opciones con el botón de la etiqueta dada y devuelve el formulario
    Private Function Opciones(cierre As Cierre_mensual, tag As String) As Opciones_cierre_desplazamientos
        ' The options window opened by the button is fetched afterwards with Ventana.
        Boton(cierre, tag).PerformClick()
        Return Ventana(Of Opciones_cierre_desplazamientos)()
    End Function

    <Fact>
    Public Sub Cierre_del_mes_lista_sus_reservas_y_marca_locomocion_dietas_origen_salarios_y_notas()
        Dim cierre = AbrirMayo()
        Dim numeros = Rejilla(cierre).Rows.Cast(Of DataGridViewRow).Select(Function(x) CInt(x.Cells("Numero").Value)).ToList
        Assert.Contains(a, numeros)
        Assert.Contains(b, numeros)
        Dim fila_b = Rejilla(cierre).Rows.Cast(Of DataGridViewRow).Single(Function(x) CInt(x.Cells("Numero").Value) = b)
        ' b begins on 28 April, so the May list shows its period starting on the first of the
        ' month.
        Assert.Equal("01-05-2033", CStr(fila_b.Cells("Inicio_periodo").Value))

        'Locomoción a las dos, dietas a una
        Seleccionar(cierre, a, b)
        ' With a and b selected, button "0" must report the change twice, and both rows end with
        ' locomocion 1.
        Dim textos = Contestando(Sub() Boton(cierre, "0").PerformClick())
        Assert.Equal(2, textos.Where(Function(t) t.Contains("Se han modificado los datos indicados")).Count())
        ' a is written again by button "4" right after, so a second must pass first.
        Esperar()
        Seleccionar(cierre, a)
        Contestando(Sub() Boton(cierre, "4").PerformClick())
        Assert.Equal(1D, CDec(Reserva(a)("locomocion")))
        Assert.Equal(1D, CDec(Reserva(b)("locomocion")))
        Assert.Equal(1D, CDec(Reserva(a)("dieta")))
        ' Only a was selected for button "4", so b's dieta stays NULL.
        Assert.True(IsDBNull(Reserva(b)("dieta")))

        'Origen y destino: el importe sale de cptcn_desplazamientos (Barcelona-Madrid, ida y vuelta)
        Esperar()
        Seleccionar(cierre, a)
        Dim op = Opciones(cierre, "1")
        Dim cb_origen = ControlesDe(Of ComboBox)(op).Single(Function(c) c.Name = "cb_origen")
        Dim cb_destino = ControlesDe(Of ComboBox)(op).Single(Function(c) c.Name = "cb_destino")
        ' Origin 2 to destination 1 shows 120 in lb_importe. Ticking the form's only check box
        ' doubles it to 240, and 240 is the amount stored.
        cb_origen.SelectedValue = 2
        cb_destino.SelectedValue = 1
        Dim lb_importe = ControlesDe(Of Label)(op).Single(Function(c) c.Name = "lb_importe")
        Assert.Equal(120D, Decimal.Parse(lb_importe.Text))
        ControlesDe(Of CheckBox)(op).Single.Checked = True
        Assert.Equal(240D, Decimal.Parse(lb_importe.Text))
        ' The options form's single button confirms. It writes the compensation fields, while
        ' destino keeps its SEVILLA value.
        Contestando(Sub() ControlesDe(Of Button)(op).Single.PerformClick())
        Dim r = Reserva(a)
        Assert.Equal(1D, CDec(r("compensacion_por_desplazamiento")))
        Assert.Equal(2, CInt(r("origen_despl")))
        Assert.Equal(1, CInt(r("destino_despl")))
        Assert.Equal(240D, CDec(r("importe_compensacion")))
        Assert.Equal("SEVILLA", CStr(r("destino")))
        'Volver a elegir el mes recarga la lista con el tramo de origen
        ControlesDe(Of DateTimePicker)(cierre).Single.Value = #5/20/2033#
        Dim fila_a = Rejilla(cierre).Rows.Cast(Of DataGridViewRow).Single(Function(x) CInt(x.Cells("Numero").Value) = a)
        Assert.Equal("BARCELONA", CStr(fila_a.Cells("origen_comp").Value))

        'Salarios de las dos y notas de una
        Esperar()
        Seleccionar(cierre, a, b)
        op = Opciones(cierre, "2")
        ' The comma must be read as the decimal separator, giving 1500.5.
        ControlesDe(Of TextBox)(op).Single(Function(c) c.Name = "txt_sal_local").Text = "1500,5"
        ControlesDe(Of TextBox)(op).Single(Function(c) c.Name = "txt_sal_desplazado").Text = "1800"
        Contestando(Sub() ControlesDe(Of Button)(op).Single.PerformClick())
        Esperar()
        Seleccionar(cierre, b)
        op = Opciones(cierre, "3")
        ControlesDe(Of TextBox)(op).Single.Text = "Revisado con la obra"
        Contestando(Sub() ControlesDe(Of Button)(op).Single.PerformClick())
        Assert.Equal(1500.5D, CDec(Reserva(a)("salario_local")))
        Assert.Equal(1800D, CDec(Reserva(b)("salario_desplazado")))
        Assert.Equal("Revisado con la obra", CStr(Reserva(b)("observaciones_cierre")))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Aceptar_las_opciones_sin_cambiar_ninguna_lista_o_sin_filas_no_falla()
        Dim cierre = AbrirMayo()
        'Sin filas elegidas: se avisa y no se escribe nada
        Rejilla(cierre).ClearSelection()
        ' With no row selected, the button only warns. a's locomocion stays NULL in this fresh
        ' instance.
        Dim textos = Contestando(Sub() Boton(cierre, "0").PerformClick())
        Assert.Contains(textos, Function(t) t.Contains("Seleccione los empleados a modificar"))
        Assert.True(IsDBNull(Reserva(a)("locomocion")))

        'Aceptar con las listas tal como se abren: el tramo mostrado, sin importe conocido
        Seleccionar(cierre, b)
        ' Confirming the options without touching the combo boxes still sets the compensation
        ' flag, with an amount of 0.
        Dim op = Opciones(cierre, "1")
        textos = Contestando(Sub() ControlesDe(Of Button)(op).Single.PerformClick())
        Assert.Contains(textos, Function(t) t.Contains("Se han modificado los datos indicados"))
        Dim r = Reserva(b)
        Assert.Equal(1D, CDec(r("compensacion_por_desplazamiento")))
        Assert.Equal(0D, CDec(r("importe_compensacion")))

        'Salarios con la caja del desplazado vacía: se guarda el local y el otro queda en 0
        Seleccionar(cierre, a)
        ' No wait is needed because a has not been written yet in this test. The empty desplazado
        ' box is stored as 0.
        op = Opciones(cierre, "2")
        ControlesDe(Of TextBox)(op).Single(Function(c) c.Name = "txt_sal_local").Text = "1500"
        textos = Contestando(Sub() ControlesDe(Of Button)(op).Single.PerformClick())
        Assert.Contains(textos, Function(t) t.Contains("Se han modificado los datos indicados"))
        Assert.Equal(1500D, CDec(Reserva(a)("salario_local")))
        Assert.Equal(0D, CDec(Reserva(a)("salario_desplazado")))
        CerrarVentanas()
    End Sub

    Private Function Numeros(cierre As Cierre_mensual, mes As Date) As List(Of Integer)
        ' Sets the picker to the month of mes and returns the reservation numbers that the
        ' reloaded list shows.
        ControlesDe(Of DateTimePicker)(cierre).Single.Value = mes
        Return Rejilla(cierre).Rows.Cast(Of DataGridViewRow).Select(Function(x) CInt(x.Cells("Numero").Value)).ToList
    End Function

    <Fact>
    Public Sub Una_estancia_que_cruza_el_año_esta_en_el_cierre_de_sus_dos_meses_y_una_de_noviembre_en_ninguno()
        ' cruce runs from 10 December 2033 to 9 January 2034, so it overlaps both months.
        ' noviembre runs from 3 to 20 November, so it overlaps neither.
        Dim cruce = NuevaReserva(93001, "2033-12-10", "2034-01-09", "cruce")
        Dim noviembre = NuevaReserva(93002, "2033-11-03", "2033-11-20", "noviembre")
        Dim cierre = AbrirMayo()
        Dim diciembre = Numeros(cierre, #12/15/2033#)
        Assert.Contains(cruce, diciembre)
        Assert.DoesNotContain(noviembre, diciembre)
        Dim enero = Numeros(cierre, #1/20/2034#)
        Assert.Contains(cruce, enero)
        Assert.DoesNotContain(noviembre, enero)
        CerrarVentanas()
    End Sub

    Private Function Celda(cierre As Cierre_mensual, id As Integer, columna As String) As String
        ' Reads one cell of the row for id as text. Single fails if the reservation is not listed.
        Return CStr(Rejilla(cierre).Rows.Cast(Of DataGridViewRow).Single(Function(x) CInt(x.Cells("Numero").Value) = id).Cells(columna).Value)
    End Function

    <Fact>
    Public Sub Dos_acciones_seguidas_en_el_mismo_mes_se_ven_cada_una_al_momento_en_la_lista()
        Dim cierre = AbrirMayo()
        Seleccionar(cierre, a)
        Contestando(Sub() Boton(cierre, "0").PerformClick())
        ' The list shows the flag as "SI" right after the button, without the month being chosen
        ' again.
        Assert.Equal("SI", Celda(cierre, a, "locomocion"))
        Esperar()
        Seleccionar(cierre, a)
        Contestando(Sub() Boton(cierre, "4").PerformClick())
        Assert.Equal("SI", Celda(cierre, a, "dieta"))

        'Dos notas seguidas desde las opciones
        For Each nota In {"Primera nota", "Segunda nota"}
            ' Each note rewrites a, so a second passes first.
            Esperar()
            Seleccionar(cierre, a)
            Dim op = Opciones(cierre, "3")
            ControlesDe(Of TextBox)(op).Single.Text = nota
            Contestando(Sub() ControlesDe(Of Button)(op).Single.PerformClick())
            ' The list shows the note in upper case.
            Assert.Equal(nota.ToUpper, Celda(cierre, a, "observaciones_cierre"))
        Next
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Vehiculos_abre_con_asuntos_procesos_y_clientes_de_la_base()
        Principal().abrir_Vehiculos(Nothing, EventArgs.Empty)
        Dim v = Ventana(Of Vehiculos)()
        Assert.NotNull(v)
        ' Maps each combo box's Name to the "nombre" values of its rows. Two combo boxes with the
        ' same Name would make ToDictionary throw.
        Dim listas = ControlesDe(Of ComboBox)(v).ToDictionary(Function(c) c.Name, Function(c) c.Items.Cast(Of DataRowView).Select(Function(x) CStr(x("nombre"))).ToList)
        Assert.Contains("PARADA REFINERIA NORTE", listas("cb_asunto"))
        ' This asunto must be left out of the list.
        Assert.DoesNotContain("OBRA CERRADA SEVILLA", listas("cb_asunto"))
        ' The process list must hold exactly as many entries as there are non-deleted processes.
        Assert.Equal(CLng(Escalar("SELECT COUNT(*) FROM cptcn_proceso_seleccion WHERE f_eliminar IS NULL")), CLng(listas("cb_proceso").Count))
        Assert.Contains("REFINERIAS DEL NORTE S.A.", listas("cb_cliente"))
        CerrarVentanas()
    End Sub

End Class
