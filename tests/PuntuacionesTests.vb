Imports ClosedXML.Excel

''' <summary>
''' Puntuaciones (abrir_puntuaciones): rejilla de medias, alta de asunto y mando, alta manual, edición
''' en la rejilla, exportación a Excel e importación. Asunto 95001 con el mando 95004 y los
''' trabajadores 95002 y 95003 de db/seed_incidencias.sql.
''' </summary>
Public Class PuntuacionesTests

    Private Const ASUNTO As Integer = 95001
    Private Const MANDO As Integer = 95004
    Private Const MANDO_NUEVO As Integer = 95005
    Private Const PUNTUACION_MANDO As Integer = 95001

    Private Function Abrir() As Puntuaciones
        ' Starts from no open windows, so each test works on a freshly built SeleccionPersonal.
        CerrarVentanas()
        Dim principal As New SeleccionPersonal With {._auth_id = DEMO}
        Contestando(Sub() principal.Show())
        ' The menu handler is invoked directly, with the menu button as sender, instead of
        ' clicking it. Contestando wraps both calls so any message box raised while loading is
        ' answered.
        Dim boton = ControlesDe(Of Button)(principal.TCmenus).First(Function(b) b.Name = "abrir_puntuaciones")
        Contestando(Sub() principal.abrir_puntuaciones(boton, EventArgs.Empty))
        ' Single fails the test unless exactly one Puntuaciones form ends up hosted inside
        ' principal.
        Return ControlesDe(Of Puntuaciones)(principal).Single()
    End Function

    ''' <summary>El panel de la derecha (Generar, Excel, Asunto, Mando, Añadir a mano).</summary>
    Private Function PanelExcel(frm As Puntuaciones) As TableLayoutPanel
        Return ControlesDe(Of TableLayoutPanel)(frm).First(Function(t) t.Name = "tlp_puntuaciones_excel")
    End Function

    Private Function Combo(contenedor As Control, nombre As String) As ComboBox
        ' Searches only the container's direct Controls, not nested ones. First throws when no
        ' combo has that name, so a renamed control fails loudly.
        Return contenedor.Controls.OfType(Of ComboBox).First(Function(c) c.Name = nombre)
    End Function

    Private Function Boton(frm As Puntuaciones, nombre As String) As Button
        ' Uses Last, not First: when more than one button carries the name, the one ControlesDe
        ' yields last is taken.
        Return ControlesDe(Of Button)(frm).Last(Function(b) b.Name = nombre)
    End Function

    ''' <summary>La rejilla que tiene la columna dada (la de medias tiene "codigo", la del mando "valor").</summary>
    Private Function Rejilla(frm As Puntuaciones, columna As String) As DataGridView
        ' Last matters after a double-click. The detail grid also has a "codigo" column, and the
        ' tests expect the grid yielded last to be the one now shown.
        Return ControlesDe(Of DataGridView)(frm).Last(Function(g) g.Columns.Contains(columna))
    End Function

    ''' <summary>
    ''' Elige el asunto en el panel de la derecha y en la lista de mandos, que empieza sin ninguno
    ''' elegido, el único que tiene, como hace el usuario.
    ''' </summary>
    Private Sub ElegirAsuntoYMando(frm As Puntuaciones)
        ' Setting the asunto is what fills cb_mando. The next lines check that cb_mando starts
        ' with nothing selected before its first entry is picked.
        Combo(PanelExcel(frm), "cb_asunto").SelectedValue = ASUNTO
        Dim mandos = Combo(PanelExcel(frm), "cb_mando")
        Assert.Equal(-1, mandos.SelectedIndex)
        mandos.SelectedIndex = 0
        Assert.Equal(MANDO, CInt(mandos.SelectedValue))
        Assert.Equal("MANDO PUNTUACIONES, TOMAS", mandos.Text)
    End Sub

    ''' <summary>
    ''' Returns Object so that a missing live row can be asserted as Null. Soft-deleted rows
    ''' (f_eliminar set) are ignored, and the id defaults to the seeded mando row.
    ''' </summary>
    Private Function Valor(cod_empleado As Integer, Optional id_puntuacion_mando As Integer = PUNTUACION_MANDO) As Object
        Return Escalar("SELECT valor FROM cptcn_puntuaciones WHERE f_eliminar IS NULL AND id_puntuacion_mando = " & id_puntuacion_mando & " AND cod_empleado = " & cod_empleado)
    End Function

    Private Sub BorrarMisFilas()
        ' Hard deletes, including soft-deleted rows, so the COUNT(*) checks in the tests see only
        ' what the test itself wrote.
        Consulta("DELETE FROM cptcn_puntuaciones WHERE cod_empleado IN (95002, 95003)")
        ' Removes mando rows created for ASUNTO by earlier runs, such as MANDO_NUEVO, and keeps
        ' only the PUNTUACION_MANDO row, which pairs ASUNTO with MANDO.
        Consulta("DELETE FROM cptcn_puntuaciones_mandos WHERE id_asunto = " & ASUNTO & " AND id_puntuacion_mando <> " & PUNTUACION_MANDO)
    End Sub

    Private Sub Puntuar(cod_empleado As Integer, valor As String, Optional dias_antes As Integer = 0)
        ' valor is pasted into the SQL text as written, so decimals need a dot ("2.5"). f_crear is
        ' set dias_antes days before now, so scores can be given different creation days.
        Consulta("INSERT INTO cptcn_puntuaciones (id_puntuacion_mando, cod_empleado, valor, e_crear, f_crear) VALUES (" & PUNTUACION_MANDO & ", " & cod_empleado & ", " & valor & ", 1, NOW() - INTERVAL " & dias_antes & " DAY)")
    End Sub

    ''' <summary>
    ''' Ejecuta la acción contestando el diálogo de abrir fichero de Mono (un formulario modal cuyo
    ''' campo "owner" es el FileDialog): con ruta la escribe en el nombre de fichero y pulsa Abrir;
    ''' sin ruta pulsa Cancelar. Los MsgBox se aceptan; devuelve sus textos.
    ''' </summary>
    Private Function ContestandoDialogo(accion As Action, ruta As String) As List(Of String)
        Dim textos As New List(Of String)
        ' The file dialog's and the message box's private instance fields are read by reflection,
        ' using the field names of Mono's own forms.
        Dim banderas = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' Each form raised during accion comes here. A form whose private "owner" field holds a
        ' FileDialog is the file picker; any other form is treated as a message box.
        Atendiendo(accion, Sub(f As Form)
            Dim owner = f.GetType().GetField("owner", banderas)
            Dim dialogo = If(owner Is Nothing, Nothing, TryCast(owner.GetValue(f), FileDialog))
            If dialogo IsNot Nothing Then
                textos.Add("Diálogo: " & f.Text)
                If ruta Is Nothing Then
                    ' Cancel path: the dialog closes without a file, so the import under test must
                    ' leave the screen and the data untouched.
                    CType(GetType(FileDialog).GetField("cancelButton", banderas).GetValue(dialogo), Button).PerformClick()
                Else
                    ' The path is typed into the file-name box before Open is pressed, so the
                    ' dialog returns it the way a user entry would.
                    CType(GetType(FileDialog).GetField("fileNameComboBox", banderas).GetValue(dialogo), ComboBox).Text = ruta
                    CType(GetType(FileDialog).GetField("openSaveButton", banderas).GetValue(dialogo), Button).PerformClick()
                End If
            Else
                Dim texto = f.GetType().GetField("msgbox_text", banderas)
                ' Recorded as "title: text", with empty text when the field is absent. This lets
                ' tests match on words such as "Importacion realizada".
                textos.Add(f.Text & ": " & If(texto Is Nothing, "", CStr(texto.GetValue(f))))
                ' Setting DialogResult closes the modal message box as if OK had been pressed.
                f.DialogResult = DialogResult.OK
            End If
        End Sub)
        Return textos
    End Function

    <Fact>
    Public Sub La_rejilla_da_la_media_por_asunto_y_el_detalle_de_un_empleado_con_doble_clic()
        ' 95002 gets 4 and 3 on different days and 95003 gets 2.5. The expected means are
        ' therefore (4+3)/2 = 3.5 and 2.5.
        BorrarMisFilas()
        Puntuar(95002, "4", 2)
        Puntuar(95002, "3", 1)
        Puntuar(95003, "2.5")
        Dim frm = Abrir()
        Try
            Dim encabezado = ControlesDe(Of TableLayoutPanel)(frm).First(Function(t) t.Name = "tlp_puntuaciones_encabezado")
            Combo(encabezado, "cb_asunto").SelectedValue = ASUNTO
            Dim medias = Rejilla(frm, "codigo")
            ' Filtered to the two test employees because the grid may also list other seeded
            ' people.
            Dim filas = medias.Rows.Cast(Of DataGridViewRow).Where(Function(r) {95002, 95003}.Contains(CInt(r.Cells("codigo").Value))).ToList
            ' Three rows for two employees: the per-asunto grid is expected to show one row per
            ' stored score. The first 95002 row must still carry that employee's mean of 3.5.
            Assert.Equal(3, filas.Count)
            Assert.All(filas, Sub(r) Assert.Equal("OBRA PRUEBAS PUNTUACIONES", r.Cells("asunto").Value))
            Assert.All(filas, Sub(r) Assert.Equal("MANDO PUNTUACIONES, TOMAS", r.Cells("mando").Value))
            Assert.Equal(3.5D, CDec(filas.First(Function(r) CInt(r.Cells("codigo").Value) = 95002).Cells("puntuacion_media").Value))
            Assert.Equal(2.5D, CDec(filas.First(Function(r) CInt(r.Cells("codigo").Value) = 95003).Cells("puntuacion_media").Value))

            ' Doble clic en el código de un empleado: solo sus puntuaciones.
            Dim fila = filas.First(Function(r) CInt(r.Cells("codigo").Value) = 95003)
            ' Calls the double-click handler directly with the codigo column and 95003's row
            ' index, as a double-click on that cell would.
            frm.puntuacion_media_asunto_empleado(medias, New DataGridViewCellEventArgs(medias.Columns("codigo").Index, fila.Index))
            Dim detalle = Rejilla(frm, "codigo")
            ' Distinct collapses repeated codes, so this passes only if every row left in the
            ' detail grid belongs to 95003.
            Assert.Equal({95003}, detalle.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("codigo").Value)).Distinct())

            ' Resetear: la media general, una fila por empleado con las veces puntuado.
            Boton(frm, "bt_resetear").PerformClick()
            ' The veces_puntuado column identifies the general grid. There 95002 is a single row
            ' counting both scores, with the same 3.5 mean.
            Dim general = Rejilla(frm, "veces_puntuado")
            Dim suya = general.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("codigo").Value) = 95002)
            Assert.Equal(2L, CLng(suya.Cells("veces_puntuado").Value))
            Assert.Equal(3.5D, CDec(suya.Cells("puntuacion_media").Value))
        Finally
            CerrarVentanas()
        End Try
    End Sub

    <Fact>
    Public Sub Generar_asunto_y_mando_da_de_alta_el_mando_del_asunto()
        BorrarMisFilas()
        Dim frm = Abrir()
        Try
            ' Opening the creation panel disables every control of the Excel panel until that
            ' panel is closed.
            Boton(frm, "bt_generar_puntuacion").PerformClick()
            Assert.All(PanelExcel(frm).Controls.Cast(Of Control), Sub(c) Assert.False(c.Enabled))
            Dim panel = ControlesDe(Of TableLayoutPanel)(frm).Single(Function(t) t.Name = "tlp_crear_valoracion")
            Combo(panel, "cb_asunto").SelectedValue = ASUNTO
            Combo(panel, "cb_mando").SelectedValue = MANDO_NUEVO
            ' Contestando answers any message the add raises.
            Contestando(Sub() panel.Controls.OfType(Of Button).First(Function(b) b.Name = "bt_añadir").PerformClick())

            ' Single fails if the click stored no live row for the asunto and mando, or more than
            ' one. id_tipo_obra and e_crear are then checked on that row.
            Dim fila = Consulta("SELECT * FROM cptcn_puntuaciones_mandos WHERE f_eliminar IS NULL AND id_asunto = " & ASUNTO & " AND mando = " & MANDO_NUEVO).Rows.Cast(Of DataRow).Single()
            Assert.Equal(2, CInt(fila("id_tipo_obra")))
            Assert.Equal(1, CInt(fila("e_crear")))

            ' Cerrar quita el panel y el mando nuevo sale ya en el desplegable del asunto.
            panel.Controls.OfType(Of Button).First(Function(b) b.Name = "bt_cerrar").PerformClick()
            ' After closing, the creation panel is gone from the form and the Excel panel's
            ' controls are enabled again.
            Assert.DoesNotContain(ControlesDe(Of TableLayoutPanel)(frm), Function(t) t.Name = "tlp_crear_valoracion")
            Assert.All(PanelExcel(frm).Controls.Cast(Of Control), Sub(c) Assert.True(c.Enabled))
            ' Reselecting the asunto reloads cb_mando. Its DataSource is read as a DataTable to
            ' show that MANDO_NUEVO is now offered.
            Combo(PanelExcel(frm), "cb_asunto").SelectedValue = ASUNTO
            Dim mandos = CType(Combo(PanelExcel(frm), "cb_mando").DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("codigo")))
            Assert.Contains(MANDO_NUEVO, mandos)
        Finally
            CerrarVentanas()
        End Try
    End Sub

    <Fact>
    Public Sub Anadir_empleado_a_mano_puntua_y_crea_el_mando_si_no_existia()
        BorrarMisFilas()
        Dim frm = Abrir()
        Try
            Boton(frm, "bt_entrada_manual").PerformClick()
            Dim panel = ControlesDe(Of TableLayoutPanel)(frm).Single(Function(t) t.Name = "tlp_puntuacion_manual")
            Dim añadir = panel.Controls.OfType(Of Button).First(Function(b) b.Name = "bt_añadir")
            Combo(panel, "cb_asunto").SelectedValue = ASUNTO
            Combo(panel, "cb_mando").SelectedValue = MANDO
            Combo(panel, "cb_empleado").SelectedValue = 95003
            ' The score is set on the panel's only NumericUpDown; Single fails if the panel holds
            ' another.
            panel.Controls.OfType(Of NumericUpDown).Single().Value = 3.4D
            Contestando(Sub() añadir.PerformClick())
            Assert.Equal(3.4D, CDec(Valor(95003)))

            ' Con otro valor se actualiza la misma fila.
            panel.Controls.OfType(Of NumericUpDown).Single().Value = 4.2D
            ' Second add for the same asunto, mando and employee. COUNT(*) has no f_eliminar
            ' filter, so a result of 1 also rules out a soft-deleted old row next to the new one.
            Contestando(Sub() añadir.PerformClick())
            Assert.Equal(1L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_puntuaciones WHERE cod_empleado = 95003")))
            Assert.Equal(4.2D, CDec(Valor(95003)))

            ' Un mando que aún no puntúa ese asunto se da de alta con la puntuación.
            Combo(panel, "cb_mando").SelectedValue = MANDO_NUEVO
            ' MANDO_NUEVO has no mando row for ASUNTO yet. The add must create one and store 4.2
            ' under its new id, which the query below finds (CInt fails if none was created).
            Contestando(Sub() añadir.PerformClick())
            Dim nuevo = CInt(Escalar("SELECT id_puntuacion_mando FROM cptcn_puntuaciones_mandos WHERE f_eliminar IS NULL AND id_asunto = " & ASUNTO & " AND mando = " & MANDO_NUEVO))
            Assert.Equal(4.2D, CDec(Valor(95003, nuevo)))
        Finally
            CerrarVentanas()
        End Try
    End Sub

    <Fact>
    Public Sub Editar_la_puntuacion_en_la_rejilla_del_mando_la_guarda()
        BorrarMisFilas()
        Dim frm = Abrir()
        Try
            ElegirAsuntoYMando(frm)
            Dim tabla = Rejilla(frm, "valor")
            Dim fila = tabla.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("cod_empleado").Value) = 95002)
            ' Both employees appear even though BorrarMisFilas left them without scores. The mando
            ' grid therefore lists the people to score, not only stored scores.
            Assert.Equal(2, tabla.Rows.Cast(Of DataGridViewRow).Where(Function(r) {95002, 95003}.Contains(CInt(r.Cells("cod_empleado").Value))).Count)

            ' Comma decimals are typed as a user would. CDec(texto) parses the expected value with
            ' the current culture, and "0" checks that zero is saved as a value too.
            For Each texto In {"4,5", "2,75", "0"}
                tabla.CurrentCell = fila.Cells("valor")
                ' BeginEdit(True) must succeed, so the test fails if the valor cell cannot be
                ' edited.
                Assert.True(tabla.BeginEdit(True))
                tabla.EditingControl.Text = texto
                ' Ending the edit is what stores the value; Contestando answers any message it
                ' raises.
                Contestando(Sub() tabla.EndEdit())
                Assert.Equal(CDec(texto), CDec(Valor(95002)))
            Next
            ' Still one row for 95002 after three edits, soft-deleted copies included. Each edit
            ' updated the same row.
            Assert.Equal(1L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_puntuaciones WHERE cod_empleado = 95002")))
        Finally
            CerrarVentanas()
        End Try
    End Sub

    <Fact>
    Public Sub La_barra_de_Excel_se_ve_con_sus_botones_al_abrir_desde_el_menu()
        ' No BorrarMisFilas here: only the layout is checked, and no data is read or written.
        Dim frm = Abrir()
        Try
            ' Con el panel del mando repetido en (1, 2), Mono añade una cuarta fila que deja las dos primeras sin alto.
            Dim generar = Boton(frm, "bt_generar_excel")
            Dim importar = Boton(frm, "bt_importar_excel")
            ' A minimum height of 20 and Importar sitting below Generar catch the collapsed rows
            ' described above.
            Assert.True(generar.Height >= 20, "Alto de Generar Excel: " & generar.Height)
            Assert.True(importar.Top >= generar.Bottom, "Importar Excel encima de Generar Excel")
        Finally
            CerrarVentanas()
        End Try
    End Sub

    <Fact>
    Public Sub Generar_Excel_escribe_la_plantilla_con_el_asunto_el_mando_y_los_empleados()
        BorrarMisFilas()
        Puntuar(95003, "3.5")
        Dim frm = Abrir()
        Try
            ElegirAsuntoYMando(frm)
            ' Expected path: _ruta_puntuaciones plus "puntuacion_", the mando name, "_" and the
            ' asunto name. Deleting any old copy first makes the existence check prove that this
            ' click wrote the file.
            Dim fichero = frm._ruta_puntuaciones & "puntuacion_MANDO PUNTUACIONES, TOMAS_OBRA PRUEBAS PUNTUACIONES.xlsx"
            If IO.File.Exists(fichero) Then IO.File.Delete(fichero)
            Dim textos = Contestando(Sub() Boton(frm, "bt_generar_excel").PerformClick())
            ' No message box may appear when the workbook is generated.
            Assert.Empty(textos)
            Assert.True(IO.File.Exists(fichero), fichero)

            Using libro As New XLWorkbook(fichero)
                Dim hoja = libro.Worksheet("Hoja1")
                ' Layout checked: asunto name and id in B1 and F1, mando name and id in B3 and F3,
                ' today's date in B5, the asunto again in A9, the header in row 10, and one
                ' employee per row from row 11.
                Assert.Equal("OBRA PRUEBAS PUNTUACIONES", hoja.Cell("B1").GetString())
                Assert.Equal(ASUNTO, hoja.Cell("F1").GetValue(Of Integer)())
                Assert.Equal("MANDO PUNTUACIONES, TOMAS", hoja.Cell("B3").GetString())
                Assert.Equal(MANDO, hoja.Cell("F3").GetValue(Of Integer)())
                Assert.Equal(Today, hoja.Cell("B5").GetDateTime().Date)
                Assert.Equal("OBRA PRUEBAS PUNTUACIONES", hoja.Cell("A9").GetString())
                Assert.Equal("Puntuación", hoja.Cell("E10").GetString())
                ' Por orden del nombre de pila: LUCIA (95003) y luego RAUL (95002).
                Assert.Equal({1, 2}, {hoja.Cell("A11").GetValue(Of Integer)(), hoja.Cell("A12").GetValue(Of Integer)()})
                Assert.Equal({95003, 95002}, {hoja.Cell("B11").GetValue(Of Integer)(), hoja.Cell("B12").GetValue(Of Integer)()})
                Assert.Equal("PUNTUADO SEGUNDO, LUCIA", hoja.Cell("C11").GetString())
                Assert.Equal("AYUDANTE", hoja.Cell("D11").GetString())
                ' E11 holds 95003's stored 3.5. E12 stays empty because 95002 has no score, and an
                ' empty A13 shows the list ends after the two employees.
                Assert.Equal(3.5, hoja.Cell("E11").GetDouble())
                Assert.True(hoja.Cell("E12").IsEmpty())
                Assert.True(hoja.Cell("A13").IsEmpty())
                ' Solo la puntuación se puede tocar y la columna de ids va oculta.
                Assert.True(hoja.IsProtected)
                Assert.False(hoja.Cell("E12").Style.Protection.Locked)
                Assert.True(hoja.Cell("C11").Style.Protection.Locked)
                Assert.True(hoja.Column("F").IsHidden)
            End Using
        Finally
            CerrarVentanas()
        End Try
    End Sub

    <Fact>
    Public Sub Importar_Excel_guarda_las_puntuaciones_del_libro_y_cancelar_no_cambia_nada()
        BorrarMisFilas()
        ' A prior score of 1 for 95002 lets the import be checked as an update of that row rather
        ' than a second insert.
        Puntuar(95002, "1")
        Dim libro = IO.Path.Combine(IO.Path.GetTempPath(), "puntuaciones_importar_95001.xlsx")
        Using wb As New XLWorkbook()
            Dim hoja = wb.AddWorksheet("Hoja1")
            ' The workbook mirrors the cells the generator writes: ids in F1 and F3, and employee
            ' rows from row 11. E11 is a number and E12 is the text "3,25", so both kinds of score
            ' cell are read.
            hoja.Cell("F1").Value = ASUNTO
            hoja.Cell("F3").Value = MANDO
            hoja.Cell("B5").Value = New Date(2025, 5, 20)
            hoja.Cell("A9").Value = "OBRA PRUEBAS PUNTUACIONES"
            hoja.Cell("E10").Value = "Puntuación"
            hoja.Cell("A11").Value = 1 : hoja.Cell("B11").Value = 95002 : hoja.Cell("E11").Value = 4.5
            hoja.Cell("A12").Value = 2 : hoja.Cell("B12").Value = 95003 : hoja.Cell("E12").Value = "3,25"
            wb.SaveAs(libro)
        End Using
        Dim frm = Abrir()
        Try
            Dim cbAsunto = Combo(PanelExcel(frm), "cb_asunto")
            Dim importar = Boton(frm, "bt_importar_excel")

            ' Cancelar el diálogo deja la pantalla y la base como estaban.
            Dim antes = cbAsunto.Text
            ' First run: ruta is Nothing, so the picker is cancelled.
            Dim textos = ContestandoDialogo(Sub() importar.PerformClick(), Nothing)
            Assert.Contains(textos, Function(t) t.StartsWith("Diálogo"))
            ' After cancelling, the asunto text is unchanged, 95002 keeps its 1 and 95003 still
            ' has no row.
            Assert.Equal(antes, cbAsunto.Text)
            Assert.Equal(1D, CDec(Valor(95002)))
            Assert.Null(Valor(95003))

            textos = ContestandoDialogo(Sub() importar.PerformClick(), libro)
            ' With the path given, the import reports success. 95002's 1 becomes 4.5, "3,25" is
            ' stored as 3.25, and the count shows 95002 was updated rather than duplicated.
            Assert.Contains(textos, Function(t) t.Contains("Importacion realizada"))
            Assert.Equal(4.5D, CDec(Valor(95002)))
            Assert.Equal(3.25D, CDec(Valor(95003)))
            Assert.Equal(1L, CLng(Escalar("SELECT COUNT(*) FROM cptcn_puntuaciones WHERE cod_empleado = 95002")))
            ' Quedan elegidos el asunto y el mando del libro.
            Assert.Equal(ASUNTO, CInt(cbAsunto.SelectedValue))
            Assert.Equal(MANDO, CInt(Combo(PanelExcel(frm), "cb_mando").SelectedValue))
        Finally
            CerrarVentanas()
            ' Deleted in Finally so the temporary workbook does not outlive a failing test.
            IO.File.Delete(libro)
        End Try
    End Sub

End Class
