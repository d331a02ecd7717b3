' Builds a formatted personnel listing spreadsheet through Excel automation and saves it under the
' caller's path and file name. The method copies an embedded workbook template to disk, opens it,
' writes a styled header row, then walks the caller's list of Hashtables in order, writing each
' one as either a merged section banner or a person row. Person rows get a position number,
' several conditional styles and, when flagged, blanked personal fields. After the loop it hides
' some columns, trims the row after the last used one, saves, and always closes Excel and releases
' the application object, even on failure.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO
Imports Renci.SshNet

Partial Public Class ArchivosExcel
    Public Sub excel_listados(ruta As String, nombre_archivo As String, excel_listado As ArrayList)
        Dim consultas_captador As New ConsultasCaptador(id_asunto, _auth_id, id_cliente)
        Dim xlApp As Excel.Application = Nothing
        Dim xlBook As Excel.Workbook = Nothing
        Dim xlSheet As Excel.Worksheet = Nothing

        Dim j As Integer = 0
        Dim icol, irow As Long
        icol = 1 : irow = 2
        Dim ultima_columna As Long = 0
        Dim ultima_fila As Long = 0
        Dim ObjFileStream As System.IO.FileStream
        Dim ReadFileStream As System.IO.StreamReader
        Dim content As Byte()
        '*** versionJ ***
        Dim cod_rrhh As Integer
        Dim nro_dni As String
        Dim nro_ss As String
        Dim categoria As String
        Dim apellido As String
        Dim nombre1 As String
        Dim nombre As String
        Dim zona As String
        Dim turno As String
        Dim puesto As String
        Dim delegacion As String
        Dim telefono As String
        Dim contrato As Decimal = -1
        Dim estado As String
        Dim confirmado As String
        Dim fecha_incorp As String
        Dim vehiculos As String
        Dim alojamiento As String
        Dim observaciones As String
        Dim proyecto_recon As String
        Dim proyecto_valor As Decimal = -1
        Dim reserva_hotel As String

        Try
            Dim num_asig As Integer = 0
            ' Excel is started before the Try body does anything else so that the Finally block
            ' can always shut it down; alerts are turned off so that Merge and SaveAs over an
            ' existing file run without prompts.
            xlApp = New Excel.Application
            xlApp.DisplayAlerts = False
            icol = 1 : irow = 2
            ultima_columna = 0 : ultima_fila = 0
            ' The template comes from the project's resources and is written to ruta on every
            ' call, replacing any earlier copy. ruta is joined to file names by plain
            ' concatenation, so it must already end with a path separator.
            content = My.Resources.Libro1

            File.WriteAllBytes(ruta + "Libro1.xlsx", content)

            xlBook = xlApp.Workbooks.Open(ruta + "Libro1.xlsx")
            j = 1
            ' All output goes to the sheet named Hoja1, so the embedded template must contain a
            ' sheet with that name.
            xlSheet = xlBook.Worksheets.Item("Hoja1")

            ' Clears any autofilter left in the template so that rows written later and the
            ' End(xlUp) search at the end see every row.
            If xlSheet.FilterMode Then xlSheet.ShowAllData()

            ' The header texts fix the column layout A to X, which the per-row writes below must
            ' match by index: column 1 holds the position or status mark, and 2 to 24 hold the
            ' person fields in this order.
            xlSheet.Cells(1, 1).Value = "Nº"
            xlSheet.Cells(1, 2).Value = "CODIGO RRHH"
            xlSheet.Cells(1, 3).Value = "DNI"
            xlSheet.Cells(1, 4).Value = "SS"
            xlSheet.Cells(1, 5).Value = "CATEGORIA"
            xlSheet.Cells(1, 6).Value = "APELLIDO"
            xlSheet.Cells(1, 7).Value = "NOMBRE1"
            xlSheet.Cells(1, 8).Value = "NOMBRE"
            xlSheet.Cells(1, 9).Value = "ZONA"
            xlSheet.Cells(1, 10).Value = "TURNO"
            xlSheet.Cells(1, 11).Value = "PUESTO"
            xlSheet.Cells(1, 12).Value = "DELEGACION"
            xlSheet.Cells(1, 13).Value = "TELEFONO"
            xlSheet.Cells(1, 14).Value = "ID CONTRATO"
            xlSheet.Cells(1, 15).Value = "ESTADO"
            xlSheet.Cells(1, 16).Value = "CONFIRMADO"
            xlSheet.Cells(1, 17).Value = "FECHA INCORP"
            xlSheet.Cells(1, 18).Value = "VEHICULOS"
            xlSheet.Cells(1, 19).Value = "ALOJAMIENTO"
            xlSheet.Cells(1, 20).Value = "OBSERVACIONES"
            xlSheet.Cells(1, 21).Value = "ULTIMO DIA PROYECTO"
            xlSheet.Cells(1, 22).Value = "LISTADO COINCIDENTE"
            xlSheet.Cells(1, 23).Value = "PUNT_MEDIA"
            xlSheet.Cells(1, 24).Value = "RESERVA_HOTEL"

            xlSheet.Range("1:1").HorizontalAlignment = XlHAlign.xlHAlignCenter

            ' Only the header row gets inside horizontal borders; person rows later get vertical
            ' ones only.
            With xlSheet.Range("A1:X1")
                .Font.Bold = True
                .Font.Size = 14
                .VerticalAlignment = XlVAlign.xlVAlignCenter
                .Interior.Color = RGB(224, 224, 224)
                .WrapText = True
                'CONTORNO INTERIOR
                .Cells.Borders(XlBordersIndex.xlInsideHorizontal).LineStyle = XlLineStyle.xlContinuous
                .Cells.Borders(XlBordersIndex.xlInsideHorizontal).Color = RGB(166, 166, 166)
                .Cells.Borders(XlBordersIndex.xlInsideHorizontal).Weight = XlBorderWeight.xlMedium

                .Cells.Borders(XlBordersIndex.xlInsideVertical).LineStyle = XlLineStyle.xlContinuous
                .Cells.Borders(XlBordersIndex.xlInsideVertical).Color = RGB(166, 166, 166)
                .Cells.Borders(XlBordersIndex.xlInsideVertical).Weight = XlBorderWeight.xlMedium
            End With
            ' Widths are in Excel character units. The trailing notes give the field that each
            ' column holds.
            xlSheet.Range("A:A").Columns.ColumnWidth = 5.71
            xlSheet.Range("B:B").Columns.ColumnWidth = 8.29
            xlSheet.Range("C:C").Columns.ColumnWidth = 17.29
            xlSheet.Range("D:D").Columns.ColumnWidth = 17.57 'nro_ss
            xlSheet.Range("E:E").Columns.ColumnWidth = 23.57 'categoria
            xlSheet.Range("F:F").Columns.ColumnWidth = 26.43 'apellido
            xlSheet.Range("G:G").Columns.ColumnWidth = 26.86 'nombre1
            xlSheet.Range("H:H").Columns.ColumnWidth = 35.86 'nombre
            xlSheet.Range("I:I").Columns.ColumnWidth = 32.86 'zona
            xlSheet.Range("J:J").Columns.ColumnWidth = 10.71 'turno
            xlSheet.Range("K:K").Columns.ColumnWidth = 18.0 'puesto
            xlSheet.Range("L:L").Columns.ColumnWidth = 15.71 'delegacion
            xlSheet.Range("M:M").Columns.ColumnWidth = 13.71 'telefono
            xlSheet.Range("N:N").Columns.ColumnWidth = 7.0 'contrato
            xlSheet.Range("O:O").Columns.ColumnWidth = 14.14 'estado
            xlSheet.Range("P:P").Columns.ColumnWidth = 16.43 'confirmado
            xlSheet.Range("Q:Q").Columns.ColumnWidth = 14.71 'incorp
            xlSheet.Range("R:R").Columns.ColumnWidth = 11.86 'vehiculos
            xlSheet.Range("S:S").Columns.ColumnWidth = 11.71 'alojamiento
            xlSheet.Range("T:T").Columns.ColumnWidth = 50.14 'observaciones
            xlSheet.Range("U:U").Columns.ColumnWidth = 15.43 'ultimo dia proyecto
            xlSheet.Range("V:V").Columns.ColumnWidth = 50.43 'listado
            xlSheet.Range("W:W").Columns.ColumnWidth = 15.43 'punt_media
            xlSheet.Range("X:X").Columns.ColumnWidth = 50.43 'reservahotel

            ' These hold one person's values at a time and are overwritten on each non-banner
            ' entry. Nothing carries over between rows, because every field is reassigned before
            ' it is written.
            Dim numero_fila As String = ""
            Dim cod_rrhh1 As Integer = -1
            Dim nro_dni1 As String = ""
            Dim nro_ss1 As String = ""
            Dim categoria1 As String = ""
            Dim apellido1 As String = ""
            Dim nombre11 As String = ""
            Dim nombre2 As String = ""
            Dim zona1 As String = ""
            Dim turno1 As String = ""
            Dim puesto1 As String = ""
            Dim delegacion1 As String = ""
            Dim telefono1 As String = ""
            Dim contrato1 As Decimal = -1
            Dim estado1 As String = ""
            Dim confirmado1 As String = ""
            Dim fecha_incorp1 As String = ""
            Dim vehiculos1 As String = ""
            Dim alojamiento1 As String = ""
            Dim observaciones1 As String = ""
            Dim proyecto_recon1 As String = ""
            Dim listado_coincidente1 As String = ""
            Dim proyecto_valor1 As Decimal = -1
            Dim reserva_hotel1 As String = ""

            ' Holds the COD_RRHH values already numbered, so that a person listed again further
            ' down is marked instead of numbered twice.
            Dim array_num_fila_insertada As New ArrayList
            ' Running position counter. It grows only for rows that reach the final Else of the
            ' numbering chain, so gaps in the marks never consume numbers.
            Dim numero_asignacion As Integer = 0

            For Each _h As Hashtable In excel_listado
                ' An entry with exactly two keys is treated as a section banner carrying Nº and
                ' tag; every other entry is read as a person record.
                If _h.Count = 2 Then
                    'FILTROS POR ZONAS
                    numero_fila = _h("Nº")
                    'REVISO QUE EN ESTE RANGO ESTEN DESAPARECIDOS
                    If Not "3,4".Contains(_h("tag")) Then
                        ' The banner text goes to column B, and the whole A to X span of that row
                        ' is then styled as one block.
                        xlSheet.Cells(irow, 2).value = numero_fila
                        With xlSheet.Range("A" & irow & ":X" & irow)
                            .Font.Bold = True
                            .Interior.Color = RGB(224, 224, 224)
                            .HorizontalAlignment = XlHAlign.xlHAlignLeft
                            .VerticalAlignment = XlVAlign.xlVAlignBottom
                            ' Merge(True) merges across within each row of the range, giving one
                            ' wide banner cell per row.
                            .Merge(True)
                            .IndentLevel = 3
                            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlMedium, RGB(166, 166, 166), RGB(224, 224, 224))
                            ' The tag sets the banner size. Tag 2 gives height 42.75 with font 22,
                            ' tag 5 gives 45.75 with 28, and any other tag not skipped above gives
                            ' 39.75 with 16.
                            If _h("tag") = 2 Then
                                .Rows.RowHeight = 42.75
                                .Font.Size = 22
                            ElseIf _h("tag") = 5 Then
                                .Rows.RowHeight = 45.75
                                .Font.Size = 28
                            Else
                                .Rows.RowHeight = 39.75
                                .Font.Size = 16
                            End If
                        End With
                        ' irow advances only when a banner is actually written, so skipped banners
                        ' leave no empty row.
                        irow += 1
                    End If
                Else 'if _h.Count = 2
                    'RRHH
                    cod_rrhh1 = IIf(IsDBNull(_h("COD_RRHH")), 0, _h("COD_RRHH"))
                    nro_dni1 = IIf(IsDBNull(_h("DNI")), "", _h("DNI"))
                    nro_ss1 = IIf(IsDBNull(_h("SS")), "", _h("SS"))
                    categoria1 = IIf(IsDBNull(_h("CATEGORIA")), "", _h("CATEGORIA"))
                    apellido1 = IIf(IsDBNull(_h("APELLIDO")), "", _h("APELLIDO"))
                    nombre11 = IIf(IsDBNull(_h("NOMBRE1")), "", _h("NOMBRE1"))
                    nombre2 = IIf(IsDBNull(_h("NOMBRE")), "", _h("NOMBRE"))
                    zona1 = IIf(IsDBNull(_h("ZONA")), "", _h("ZONA"))
                    turno1 = IIf(IsDBNull(_h("TURNO")), "", _h("TURNO"))
                    puesto1 = IIf(IsDBNull(_h("PUESTO")), "", _h("PUESTO"))
                    delegacion1 = IIf(IsDBNull(_h("DELEGACION")), "", _h("DELEGACION"))
                    telefono1 = IIf(IsDBNull(_h("TELEFONO")), "", _h("TELEFONO"))
                    'contrato+mov
                    contrato1 = IIf(IsDBNull(_h("CONTRATO")), 0, _h("CONTRATO"))
                    estado1 = IIf(IsDBNull(_h("ESTADO")), "", _h("ESTADO"))
                    confirmado1 = IIf(IsDBNull(_h("CONFIRMADO")), "", _h("CONFIRMADO"))
                    fecha_incorp1 = IIf(IsDBNull(_h("FECHA_INCORP")), "", _h("FECHA_INCORP"))
                    vehiculos1 = IIf(IsDBNull(_h("VEHICULOS")), "", _h("VEHICULOS"))
                    alojamiento1 = IIf(IsDBNull(_h("ALOJAMIENTO")), "", _h("ALOJAMIENTO"))
                    observaciones1 = IIf(IsDBNull(_h("OBSERVACIONES")), "", _h("OBSERVACIONES"))
                    proyecto_recon1 = IIf(IsDBNull(_h("ULTIMO_DIA_PROYECTO")), "", _h("ULTIMO_DIA_PROYECTO"))
                    listado_coincidente1 = IIf(IsDBNull(_h("LISTADO_COINCIDENTE")), "", _h("LISTADO_COINCIDENTE"))
                    proyecto_valor1 = IIf(IsDBNull(_h("PUNT_MEDIA")), 0, _h("PUNT_MEDIA"))
                    reserva_hotel1 = IIf(IsDBNull(_h("RESERVA_HOTEL")), "", _h("RESERVA_HOTEL"))

                    ' The first time a COD_RRHH appears, the row goes through the numbering chain.
                    ' Any later row with the same code is marked R in column A instead.
                    If array_num_fila_insertada.Contains(cod_rrhh1) = False Then
                        ' A code is remembered only when NOMBRE is not exactly one character long.
                        ' A one-character entry, such as the R special case, therefore does not
                        ' block a later row with the same code from being numbered.
                        If _h("NOMBRE").ToString.Length <> 1 Then
                            array_num_fila_insertada.Add(cod_rrhh1)
                        End If

                        'ASIGNAMOS NUMERO DE PUESTO
                        If _h("BAJA") = 1 Then
                            xlSheet.Cells(irow, 1).value = "B"
                        ElseIf _h("RESERVA") = 1 Then
                            xlSheet.Cells(irow, 1).value = "RSV"
                        ElseIf confirmado1 = "NO DISPONIBLE" Then
                            xlSheet.Cells(irow, 1).value = "ND"
                        ElseIf _h("NOMBRE") = "R" Then 'casos especiales
                            xlSheet.Cells(irow, 1).value = "R"
                        Else
                            ' Marks are checked in the order BAJA, RESERVA, NO DISPONIBLE, then
                            ' NOMBRE equal to R, and only a row matching none of them takes a
                            ' number. For example, three first-seen rows (normal, BAJA=1, normal)
                            ' get 1, B and 2.
                            numero_asignacion += 1
                            xlSheet.Cells(irow, 1).value = numero_asignacion
                        End If
                    Else 'Else if array_num_fila_insertada.Contains(cod_rrhh1) = False
                        xlSheet.Cells(irow, 1).value = "R"
                    End If

                    ' Every person row writes all 24 columns, including empty strings, so no value
                    ' from the template survives in a written row.
                    xlSheet.Cells(irow, 2).value = cod_rrhh1
                    xlSheet.Cells(irow, 3).value = nro_dni1
                    xlSheet.Cells(irow, 4).value = nro_ss1
                    xlSheet.Cells(irow, 5).value = categoria1
                    xlSheet.Cells(irow, 6).value = apellido1
                    xlSheet.Cells(irow, 7).value = nombre11
                    xlSheet.Cells(irow, 8).value = nombre2
                    xlSheet.Cells(irow, 9).value = zona1
                    xlSheet.Cells(irow, 10).value = turno1
                    xlSheet.Cells(irow, 11).value = puesto1
                    xlSheet.Cells(irow, 12).value = delegacion1
                    xlSheet.Cells(irow, 13).value = telefono1
                    xlSheet.Cells(irow, 14).value = contrato1
                    xlSheet.Cells(irow, 15).value = estado1
                    xlSheet.Cells(irow, 16).value = confirmado1
                    xlSheet.Cells(irow, 17).value = fecha_incorp1
                    xlSheet.Cells(irow, 18).value = vehiculos1
                    xlSheet.Cells(irow, 19).value = alojamiento1
                    xlSheet.Cells(irow, 20).value = observaciones1
                    xlSheet.Cells(irow, 21).value = proyecto_recon1
                    xlSheet.Cells(irow, 22).value = listado_coincidente1
                    ' PUNT_MEDIA is scaled down by 100000 and rounded to two decimals. For
                    ' example, 734500 gives 7.345, which Decimal rounding to even turns into 7.34,
                    ' and a DBNull value gives 0.
                    xlSheet.Cells(irow, 23).value = Math.Round(proyecto_valor1 / 100000, 2) 'media de pps
                    xlSheet.Cells(irow, 24).value = reserva_hotel1

                    'FORMATO RRHH
                    With xlSheet.Range("A" & irow & ":X" & irow)
                        ' Resets the bold and size that a banner style could otherwise suggest,
                        ' and fixes the row height at 39.75, so person rows look the same whatever
                        ' precedes them.
                        .Font.Bold = False
                        .Font.Size = 13
                        .WrapText = True
                        .HorizontalAlignment = XlHAlign.xlHAlignLeft
                        .VerticalAlignment = XlVAlign.xlVAlignBottom

                        'CONTORNO INTERIOR
                        .Cells.Borders(XlBordersIndex.xlInsideVertical).LineStyle = XlLineStyle.xlContinuous
                        .Cells.Borders(XlBordersIndex.xlInsideVertical).Color = RGB(166, 166, 166)
                        .Cells.Borders(XlBordersIndex.xlInsideVertical).Weight = XlBorderWeight.xlMedium
                        .Rows.RowHeight = 39.75
                    End With
                    'fin formato rrhh

                    With CType(xlSheet.Cells(irow, 5), Excel.Range)
                        'CATEGORIA
                        If _h("IMPRIMIR_NEGRITA") = "1" Then
                            ' The flag is compared with the string "1". When it matches, both the
                            ' category cell (column E) and the name cell (column H) are bolded.
                            .Font.Bold = True
                            xlSheet.Cells(irow, 8).Font.Bold = True
                        End If

                        ' When VISIBLE_EXCEL is 1, the identifying and contact fields just written
                        ' are blanked. Columns A, E, I, J, P, S, V, W and X keep their values, so
                        ' the row still shows its mark, category, zone, shift and status.
                        If _h("VISIBLE_EXCEL") = 1 Then
                            xlSheet.Cells(irow, 2).value = ""
                            xlSheet.Cells(irow, 3).value = ""
                            xlSheet.Cells(irow, 4).value = ""
                            xlSheet.Cells(irow, 6).value = ""
                            xlSheet.Cells(irow, 7).value = ""
                            xlSheet.Cells(irow, 8).value = ""
                            xlSheet.Cells(irow, 11).value = ""
                            xlSheet.Cells(irow, 12).value = ""
                            xlSheet.Cells(irow, 13).value = ""
                            xlSheet.Cells(irow, 14).value = ""
                            xlSheet.Cells(irow, 15).value = ""
                            xlSheet.Cells(irow, 17).value = ""
                            xlSheet.Cells(irow, 20).value = ""
                            xlSheet.Cells(irow, 21).value = ""
                        End If
                    End With

                    ' Only the four listed confirmation texts get a fill and font colour. Any
                    ' other value keeps the template's styling. Colours pass through
                    ' ColorTranslator.ToOle because Excel expects OLE colour values.
                    With CType(xlSheet.Cells(irow, 16), Excel.Range)
                        'confirmado
                        If confirmado1 = "CONFIRMADO" Then
                            .Interior.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.PaleGreen)
                            .Font.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.DarkGreen)
                        ElseIf confirmado1 = "PENDIENTE" Then
                            .Interior.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.PaleTurquoise)
                            .Font.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.DodgerBlue)
                        ElseIf confirmado1 = "NO DISPONIBLE" Then
                            .Interior.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.PaleGoldenrod)
                            .Font.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.DarkGoldenrod)
                        ElseIf confirmado1 = "BAJA LISTADO" Then
                            .Interior.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.LightPink)
                            .Font.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.DarkRed)
                        End If
                    End With

                    ' Each person entry always advances exactly one row, including repeats marked
                    ' R.
                    irow += 1
                End If
            Next

            ' Searches upward from row 100000 to the last non-empty cell in column A. Rows below
            ' 100000 are not considered.
            ultima_fila = xlSheet.Range("A" & 100000).End(Excel.XlDirection.xlUp).Row
            ' Hides DNI and SS (C:D), the two surname and name parts (F:G), the phone column (M)
            ' and vehicles and lodging (R:S). The data stays in the saved file.
            xlSheet.Range("C:D").Columns.Hidden = True
            xlSheet.Range("F:G").Columns.Hidden = True
            xlSheet.Range("M:M").Columns.Hidden = True
            xlSheet.Range("M:M").Columns.Hidden = True
            xlSheet.Range("R:S").Columns.Hidden = True

            ' Deletes the row below the last one found, shifting anything below it up.
            xlSheet.Range(ultima_fila + 1 & ":" & ultima_fila + 1).Rows.Delete()

            ' Saves as an .xlsx workbook under ruta plus nombre_archivo. With alerts off, an
            ' existing file of that name is replaced without asking. The template copy on disk
            ' stays as it is.
            If xlBook IsNot Nothing Then
                xlBook.SaveAs(ruta + nombre_archivo, XlFileFormat.xlOpenXMLWorkbook, , , False, False, XlSaveAsAccessMode.xlNoChange, XlSaveConflictResolution.xlLocalSessionChanges)
            End If
            ' The message appears only when every step above succeeded. Any exception skips it.
            MsgBox("Excel generado correctamente")
        Catch ex As Exception
            ' Failures are only written to the console, so the caller gets no exception and no
            ' message box, and no output file exists if the error came before SaveAs.
            System.Console.WriteLine("Excepcion: " & ex.Message)
        Finally
            ' The cleanup runs on both paths. The workbook is closed before Excel quits so the
            ' quit does not stall on an open workbook.
            xlSheet = Nothing
            If xlBook IsNot Nothing Then
                xlBook.Close()
                xlBook = Nothing
            End If
            If xlApp IsNot Nothing Then
                ' Alerts are switched back on before quitting, so the Excel instance does not end
                ' with the setting this method changed.
                xlApp.DisplayAlerts = True
                xlApp.Quit()
                ' Releasing the COM reference lets the Excel process end instead of lingering
                ' after the method returns.
                If System.Runtime.InteropServices.Marshal.IsComObject(xlApp) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(xlApp)
                xlApp = Nothing
            End If
        End Try
    End Sub

End Class
