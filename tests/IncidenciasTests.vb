''' <summary>
''' Incidencias (abrir_incidencias): abrir, recargar y levantar una incidencia con "No contratar", una
''' incidencia sin valoración, la de una empleada con tocaya y levantar una sin "No contratar".
''' Empleada 95001 de db/seed_incidencias.sql.
''' </summary>
Public Class IncidenciasTests

    ''' <summary>
    ''' This is the seeded employee whose rows BorrarMisFilas clears. Every count and lookup in
    ''' these tests filters on this code.
    ''' </summary>
    Private Const EMPLEADA As Integer = 95001

    ''' <summary>Abre Incidencias desde el botón del menú PERSONAL y espera a que carguen las listas.</summary>
    Private Function Abrir() As Incidencias
        CerrarVentanas()
        Dim principal As New SeleccionPersonal With {._auth_id = DEMO}
        Contestando(Sub() principal.Show())
        ' The button is found by name among the controls of TCmenus. Its click handler is called
        ' directly with the button as sender.
        Dim boton = ControlesDe(Of Button)(principal.TCmenus).First(Function(b) b.Name = "abrir_incidencias")
        principal.abrir_incidencias(boton, EventArgs.Empty)
        ' The Incidencias form is expected to be hosted inside the main window. Single fails if
        ' there is none or more than one.
        Dim frm = ControlesDe(Of Incidencias)(principal).Single()
        ' The wait lasts up to 30 seconds while the employee list worker is busy. DoEvents pumps
        ' messages so the worker's completion can run on the UI thread.
        Dim limite = Now.AddSeconds(30)
        While frm.BackgroundWorker_empleados.IsBusy AndAlso Now < limite
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return frm
    End Function

    ''' <summary>Lanza un evento protegido de un control (doble clic, rueda del ratón).</summary>
    Private Sub Lanzar(control As Control, metodo As String, e As EventArgs)
        ' The protected OnXxx method is looked up on Control and invoked on the instance. The call
        ' dispatches to any override, so the event fires as if raised by the user.
        GetType(Control).GetMethod(metodo, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {e})
    End Sub

    Private Sub BorrarMisFilas()
        ' Rows in all three tables are deleted, so each test starts with no incidents, ratings or
        ' permanent dismissals for the employee.
        Consulta("DELETE FROM cptcn_incidencias WHERE cod_empleado = " & EMPLEADA)
        Consulta("DELETE FROM cptcn_incidencias_triple_AAA WHERE cod_empleado = " & EMPLEADA)
        Consulta("DELETE FROM cptcn_bajasdefinitivas WHERE cod_empleado = " & EMPLEADA)
    End Sub

    <Fact>
    Public Sub Incidencia_con_No_contratar_se_registra_se_recarga_y_se_levanta()
        BorrarMisFilas()
        Dim frm = Abrir()
        Try
            ' Buscar a la empleada: el buscador elige solo la única coincidencia.
            frm.tb_buscar_empleado.Text = "pruebas incidencias"
            ' Typing a lowercase fragment with a single match replaces the text with "(code)
            ' SURNAMES, NAME". The code is padded to six digits: 95001 becomes "095001".
            Assert.Equal("(095001) PRUEBAS INCIDENCIAS, EVA", frm.tb_buscar_empleado.Text)
            frm.bt_seleccionar_empleado.PerformClick()
            Assert.Equal("95001001A", frm.tb_dni.Text)
            Assert.Equal("ALTA", frm.tb_estado.Text)

            frm.tb_abierta_por.Text = "demo usuario"
            frm.tb_centro_incidencia.Text = "madrid"
            frm.tb_cliente.Text = "refinerias del"
            frm.tb_centro_trabajo.Text = "refineria norte"
            frm.tb_titulo.Text = "Abandono de obra"
            frm.tb_incidencia.Text = "Se marchó sin avisar"
            frm.dtp_f_incidencia.Value = New Date(2025, 3, 14)

            ' Valoración AA: el doble clic en el grupo habilita los botones.
            Lanzar(frm.gb_tripleA, "OnDoubleClick", EventArgs.Empty)
            ' The rating buttons are enabled only after the double click on their group.
            Assert.True(frm.rb_2a.Enabled)
            frm.rb_2a.Checked = True

            ' No contratar: la causa se elige con la rueda del ratón sobre su botón.
            frm.ck_no_contratar.Checked = True
            Assert.True(frm.bt_causa_bajadefinitiva.Visible)
            ' A delta of -120 is one wheel notch downward, which moves the cause shown on the
            ' button. The chosen cause's id, read back through id_dato, must not be "4".
            Lanzar(frm.bt_causa_bajadefinitiva, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, -120))
            Dim causa = New ConsultasCaptador(0, DEMO, 0).id_dato(frm.bt_causa_bajadefinitiva.Text)
            Assert.NotEqual("4", causa)

            ' ContestandoSi answers the confirmation so the incident is saved.
            Dim textos = ContestandoSi(Sub() frm.bt_añadir_incidencia.PerformClick())
            Assert.Contains(textos, Function(t) t.Contains("Incidencia generada"))

            Dim fila = Consulta("SELECT * FROM cptcn_incidencias WHERE f_eliminar IS NULL AND cod_empleado = " & EMPLEADA).Rows.Cast(Of DataRow).Single()
            ' Free text is resolved to seeded ids: "demo usuario" to 1, "madrid" to centre "1",
            ' and the client and work centre fragments to 1.
            Assert.Equal(1, CInt(fila("abierta_por")))
            Assert.Equal("1", fila("centro_incidencia"))
            Assert.Equal(New Date(2025, 3, 14), CDate(fila("f_incidencia")))
            Assert.Equal("Abandono de obra", fila("titulo"))
            ' The AA button is stored as 2 in the incident and in the rating table, and the
            ' permanent dismissal keeps the cause chosen above.
            Assert.Equal(2, CInt(fila("id_triple_a")))
            Assert.Equal(1, CInt(fila("id_cliente")))
            Assert.Equal(1, CInt(fila("id_centro_trabajo")))
            Assert.Equal(1, CInt(fila("no_contratar")))
            Assert.Equal(2L, CLng(Escalar("SELECT id_triple_a FROM cptcn_incidencias_triple_AAA WHERE f_eliminar IS NULL AND cod_empleado = " & EMPLEADA)))
            Assert.Equal(CLng(causa), CLng(Escalar("SELECT id_causa FROM cptcn_bajasdefinitivas WHERE f_eliminar IS NULL AND cod_empleado = " & EMPLEADA)))
            Assert.Equal(1, frm.dtg_incidencias.Rows.Count)

            ' Recargar con doble clic en la fila.
            frm.bt_empleado_sin_codigo.PerformClick()
            Assert.Equal("", frm.tb_titulo.Text)
            ' The double-click handler is called directly for row 0, column 0.
            frm.recuperar_incidencia(frm.dtg_incidencias, New DataGridViewCellEventArgs(0, 0))
            ' Reloaded text comes back in upper case, and the centre is shown as "(id) NAME".
            Assert.Equal("ABANDONO DE OBRA", frm.tb_titulo.Text)
            Assert.Equal("Se marchó sin avisar", frm.tb_incidencia.Text)
            Assert.Contains("PRUEBAS INCIDENCIAS", frm.tb_buscar_empleado.Text)
            Assert.Equal("(1) MADRID", frm.tb_centro_incidencia.Text)
            Assert.True(frm.rb_2a.Checked)
            Assert.True(frm.ck_no_contratar.Checked)

            ' Levantar la incidencia y su baja definitiva.
            frm.tb_levantar.Text = "demo usuario"
            frm.dtp_f_levantar.Value = New Date(2025, 4, 1)
            ' Only the first row is left selected before lifting.
            frm.dtg_incidencias.ClearSelection()
            frm.dtg_incidencias.Rows(0).Selected = True
            textos = Contestando(Sub() frm.bt_levantar.PerformClick())
            Assert.Contains(textos, Function(t) t.Contains("Proceso terminado"))

            fila = Consulta("SELECT * FROM cptcn_incidencias WHERE cod_empleado = " & EMPLEADA).Rows.Cast(Of DataRow).Single()
            ' Lifting sets f_eliminar, the lift date and the lifting user 1 on the incident.
            Assert.False(IsDBNull(fila("f_eliminar")))
            Assert.Equal(New Date(2025, 4, 1), CDate(fila("f_levantar")))
            Assert.Equal(1, CInt(fila("e_levantar")))
            ' The earliest dismissal row is checked, and afterwards no active dismissal may remain
            ' for the employee.
            Dim baja = Consulta("SELECT * FROM cptcn_bajasdefinitivas WHERE cod_empleado = " & EMPLEADA & " ORDER BY id_bajadefinitiva").Rows.Cast(Of DataRow).First()
            Assert.False(IsDBNull(baja("f_eliminar")))
            Assert.Equal(1, CInt(baja("e_levantar_bajadefinitiva")))
            Assert.Equal(0L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_bajasdefinitivas WHERE f_eliminar IS NULL AND cod_empleado = " & EMPLEADA)))
        Finally
            CerrarVentanas()
        End Try
    End Sub

    <Fact>
    Public Sub Incidencia_sin_valoracion_ni_No_contratar_se_guarda_sin_triple_A_y_sin_titulo_no_se_guarda()
        BorrarMisFilas()
        Dim frm = Abrir()
        Try
            frm.tb_buscar_empleado.Text = "pruebas incidencias"
            frm.bt_seleccionar_empleado.PerformClick()
            frm.tb_abierta_por.Text = "demo usuario"
            ' "sevilla" resolves to centre "3", as the stored row shows below.
            frm.tb_centro_incidencia.Text = "sevilla"

            ' Sin título: falta un dato obligatorio y no se escribe nada.
            frm.tb_incidencia.Text = "Llegó tarde"
            Dim textos = ContestandoSi(Sub() frm.bt_añadir_incidencia.PerformClick())
            Assert.Contains(textos, Function(t) t.Contains("Faltan datos"))
            Assert.Equal(0L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_incidencias WHERE cod_empleado = " & EMPLEADA)))

            frm.tb_titulo.Text = "Retraso"
            textos = ContestandoSi(Sub() frm.bt_añadir_incidencia.PerformClick())
            Assert.Contains(textos, Function(t) t.Contains("Incidencia generada"))

            Dim fila = Consulta("SELECT * FROM cptcn_incidencias WHERE cod_empleado = " & EMPLEADA).Rows.Cast(Of DataRow).Single()
            Assert.Equal("3", fila("centro_incidencia"))
            ' With no rating, client or "No contratar", these columns are null or 0, and neither
            ' side table gets a row.
            Assert.True(IsDBNull(fila("id_triple_a")))
            Assert.True(IsDBNull(fila("id_cliente")))
            Assert.Equal(0, CInt(fila("no_contratar")))
            Assert.Equal(0L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_incidencias_triple_AAA WHERE cod_empleado = " & EMPLEADA)))
            Assert.Equal(0L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_bajasdefinitivas WHERE cod_empleado = " & EMPLEADA)))

            ' En la tabla sale sin valoración y, al recargarla, ningún botón de la triple A queda marcado.
            Dim filaTabla = frm.dtg_incidencias.Rows(0)
            ' The grid shows a null rating, and reloading the row leaves all three rating buttons
            ' unchecked.
            Assert.True(IsDBNull(filaTabla.Cells("cod_triple_a").Value))
            frm.recuperar_incidencia(frm.dtg_incidencias, New DataGridViewCellEventArgs(0, 0))
            Assert.Equal("RETRASO", frm.tb_titulo.Text)
            Assert.False(frm.rb_1a.Checked Or frm.rb_2a.Checked Or frm.rb_3a.Checked)
            Assert.False(frm.ck_no_contratar.Checked)
        Finally
            CerrarVentanas()
        End Try
    End Sub

    <Fact>
    Public Sub Elegida_la_empleada_con_una_tocaya_la_incidencia_se_guarda_con_su_codigo()
        BorrarMisFilas()
        ' INSERT IGNORE keeps any existing row with code 95009. The second employee's first name
        ' begins with this employee's first name.
        Consulta("INSERT IGNORE INTO empleados (cod_empleado, apellidos, nombre, dni_num, dni_letra) VALUES (95009, 'PRUEBAS INCIDENCIAS', 'EVA MARIA', '95009009', 'J')")
        Dim frm = Abrir()
        Try
            ' Tras seleccionarla, su nombre solo también es el comienzo del de la tocaya.
            frm.tb_buscar_empleado.Text = "(095001) PRUEBAS INCIDENCIAS, EVA"
            frm.bt_seleccionar_empleado.PerformClick()
            frm.tb_abierta_por.Text = "demo usuario"
            frm.tb_centro_incidencia.Text = "sevilla"
            frm.tb_titulo.Text = "Retraso"
            frm.tb_incidencia.Text = "Llegó tarde"
            Dim textos = ContestandoSi(Sub() frm.bt_añadir_incidencia.PerformClick())
            Assert.Contains(textos, Function(t) t.Contains("Incidencia generada"))
            Assert.Equal(1L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_incidencias WHERE cod_empleado = " & EMPLEADA)))
        Finally
            CerrarVentanas()
            ' Runs in Finally, so the extra employee is removed even when an assertion fails.
            Consulta("DELETE FROM empleados WHERE cod_empleado = 95009")
        End Try
    End Sub

    <Fact>
    Public Sub Incidencia_sin_No_contratar_se_levanta()
        BorrarMisFilas()
        ' Inserted directly with no_contratar 0, so this incident has no rating or dismissal rows
        ' to lift along with it.
        Consulta("INSERT INTO cptcn_incidencias (cod_empleado, abierta_por, centro_incidencia, f_incidencia, titulo, descripcion, no_contratar, e_crear, f_crear) VALUES (" & EMPLEADA & ", 1, 3, '2025-03-14', 'Retraso', 'Llegó tarde', 0, 1, NOW())")
        Dim frm = Abrir()
        Try
            frm.tb_buscar_empleado.Text = "pruebas incidencias"
            frm.bt_seleccionar_empleado.PerformClick()
            frm.tb_levantar.Text = "demo usuario"
            frm.dtg_incidencias.Rows(0).Selected = True
            Dim textos = Contestando(Sub() frm.bt_levantar.PerformClick())
            Assert.Contains(textos, Function(t) t.Contains("Proceso terminado"))
            ' After lifting, no active incident remains for the employee.
            Assert.Equal(0L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_incidencias WHERE f_eliminar IS NULL AND cod_empleado = " & EMPLEADA)))
        Finally
            CerrarVentanas()
        End Try
    End Sub

End Class
