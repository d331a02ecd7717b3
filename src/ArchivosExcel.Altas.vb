' Builds the "altas" Excel report through Excel interop. It writes the embedded ALTAS template to
' the target folder, opens it, and fills the header from the hashtable and one detail row per
' DataTable row, starting at row 7. It then copies row 7's formatting down and highlights rows
' whose column E is empty with a title in column O. Finally it deletes column J, sets the print
' area, protects the sheet and saves under the requested name. The Finally block always closes the
' workbook and quits Excel, whether or not an error occurred.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices

Partial Public Class ArchivosExcel

    Public Sub excel_altas(ByVal ruta As String, ByVal nombre_archivo As String, ByVal excel_listado As DataSet, ByVal ccc As Hashtable)

        Dim consultas_captador As New ConsultasCaptador(id_asunto, _auth_id, id_cliente)
        Dim tabla_listado As DataTable = excel_listado.Tables(0)
        Dim appXLS1 As Excel.Application = Nothing
        Dim libro As Excel.Workbook = Nothing
        Dim hoja_excel As Excel.Worksheet = Nothing

        Try

            Dim cont_trab_alta As Long = 7
            Dim linea_final_trabajadores As Long = 0

            appXLS1 = New Excel.Application

            ' Alerts are turned off so that SaveAs overwrites an existing file and Close discards
            ' changes without prompting. They are only turned back on in Finally, just before
            ' Quit.
            appXLS1.DisplayAlerts = False

            'copia fichero plantilla
            IO.File.WriteAllBytes(String.Concat(ruta, "ALTAS.XLSX"), My.Resources.ALTAS)


            ' The path is built by plain concatenation, so ruta must already end with a directory
            ' separator. The same applies to the SaveAs path.
            libro = appXLS1.Workbooks.Open(ruta + "ALTAS.XLSX")


            Dim n As Integer = 1


            hoja_excel = libro.Worksheets.Item("Altas")

            Dim fila_hoja_excel As Integer = 13
            Dim nif As String = ""
            Dim naf As String = ""
            Dim cod_trab As String = ""
            Dim fecha_nacimiento As String = ""
            Dim nombre_completo As String = ""
            Dim fecha_inicio_contrato As String = ""
            Dim fecha_efecto_baja As String = ""
            Dim tipo_movimiento_baja As String = ""
            Dim fecha_alta_rlab As String = ""
            Dim grupo_cotizacion As String = ""
            Dim categoria_profesional As String = ""
            Dim nivel_formativo As String = ""
            Dim causa_baja As String = ""


            '** CABECERA **'
            For Each key1 As DictionaryEntry In ccc
                ' Only the keys "delegacion", "ccc" and "id_centro_cotizacion" are used, written
                ' to L3, L4 and M4. Any other key in the hashtable is ignored.
                If key1.Key = "delegacion" Then
                    Dim ccc_prov As String = key1.Value
                    hoja_excel.Cells(3, 12).value = ccc_prov
                ElseIf key1.Key = "ccc" Then
                    Dim ccc_ As String = key1.Value
                    hoja_excel.Cells(4, 12).value = ccc_

                ElseIf key1.Key = "id_centro_cotizacion" Then
                    Dim id_centro_cotizacion As String = key1.Value
                    hoja_excel.Cells(4, 13).value = id_centro_cotizacion

                End If
            Next

            Dim contador_altas As Integer = 1

            ' Each source row fills sheet row cont_trab_alta with running number contador_altas.
            ' For example, the third data row lands on sheet row 9, numbered 3.
            For Each row As Object In tabla_listado.Rows
                ' A null NAF becomes 0 rather than an empty string, so column B is never left
                ' blank.
                naf = IIf(IsDBNull(row("naf")), 0, row("naf"))
                nif = IIf(IsDBNull(row("nif")), "", row("nif"))
                fecha_nacimiento = IIf(IsDBNull(row("f_nacimiento")), "", row("f_nacimiento"))
                cod_trab = IIf(IsDBNull(row("cod_empleado")), "", row("cod_empleado"))
                nombre_completo = IIf(IsDBNull(row("nombre_completo")), "", row("nombre_completo"))
                fecha_alta_rlab = IIf(IsDBNull(row("f_alta_baja")), "", row("f_alta_baja"))

                categoria_profesional = IIf(IsDBNull(row("categoria")), "", row("categoria"))
                nivel_formativo = IIf(IsDBNull(row("oficio")), "", row("oficio"))
                grupo_cotizacion = IIf(IsDBNull(row("grupo_cotizacion")), "", row("grupo_cotizacion"))
                ' Despite their names, these four locals carry tipo_contrato, duracion,
                ' condiciones and observaciones into columns 11 to 14.
                tipo_movimiento_baja = IIf(IsDBNull(row("tipo_contrato")), "", row("tipo_contrato"))
                fecha_inicio_contrato = IIf(IsDBNull(row("duracion")), "", row("duracion"))
                fecha_efecto_baja = IIf(IsDBNull(row("condiciones")), "", row("condiciones"))
                causa_baja = IIf(IsDBNull(row("observaciones")), "", row("observaciones"))


                '**DETALLE **'
                hoja_excel.Cells(cont_trab_alta, 1).value = contador_altas


                hoja_excel.Cells(cont_trab_alta, 2).value = naf

                hoja_excel.Cells(cont_trab_alta, 3).value = nif


                ' A null birth date leaves an empty string, and the cell is left blank.
                If fecha_nacimiento <> "" Then hoja_excel.Cells(cont_trab_alta, 4).value = CDate(fecha_nacimiento)

                ' When the code is numeric, a value above 100000 is written as "" and any other
                ' value is written as is: "42" gives 42, "100001" gives "". When the code is not
                ' numeric, E is left unset, so the later pass treats the row as a new hire.
                If IsNumeric(cod_trab) Then hoja_excel.Cells(cont_trab_alta, 5).value = IIf(cod_trab > 100000, "", cod_trab)

                hoja_excel.Cells(cont_trab_alta, 6).value = nombre_completo

                If fecha_alta_rlab <> "" Then hoja_excel.Cells(cont_trab_alta, 7).value = CDate(fecha_alta_rlab)

                hoja_excel.Cells(cont_trab_alta, 8).value = (categoria_profesional)
                hoja_excel.Cells(cont_trab_alta, 8).WrapText = True

                hoja_excel.Cells(cont_trab_alta, 9).value = (nivel_formativo)
                hoja_excel.Cells(cont_trab_alta, 9).WrapText = True
                hoja_excel.Cells(cont_trab_alta, 9).HorizontalAlignment = Excel.Constants.xlCenter

                hoja_excel.Cells(cont_trab_alta, 10).value = (grupo_cotizacion)

                hoja_excel.Cells(cont_trab_alta, 11).value = (tipo_movimiento_baja)

                hoja_excel.Cells(cont_trab_alta, 12).value = fecha_inicio_contrato

                hoja_excel.Cells(cont_trab_alta, 13).value = (fecha_efecto_baja)

                hoja_excel.Cells(cont_trab_alta, 14).value = (causa_baja)
                hoja_excel.Cells(cont_trab_alta, 14).WrapText = True

                hoja_excel.Cells(cont_trab_alta, 14).Font.Bold = False


                contador_altas += 1
                cont_trab_alta = cont_trab_alta + 1

            Next

            'ÚLTIMA LÍNEA CON DATOS EN LA COLUMNA A
            linea_final_trabajadores = hoja_excel.Range("A" & 100000).End(Excel.XlDirection.xlUp).Row

            ' min_altas starts high so that the first blank-code row found lowers it. If rows 9
            ' and 11 have an empty E, it ends at 9.
            Dim min_altas As Integer = 1000
            Dim mostrar_titulo As Boolean = False


            ' Runs from row 7 down to the last row that has data in column A, as found by the xlUp
            ' search from A100000.
            For quitar_amarillo As Long = 7 To linea_final_trabajadores
                'LA PRIMERA LINEA ES LA QUE COPIAMOS
                If quitar_amarillo > 7 Then

                    ' Row 7 serves as the formatting model. Its formats, not its values, are
                    ' pasted onto each later row. Resetting CutCopyMode clears Excel's copy state
                    ' after each paste.
                    Dim rango1 As Range = hoja_excel.Range("7:7")
                    rango1.Copy()
                    Dim rango2 As Range = hoja_excel.Range(quitar_amarillo & ":" & quitar_amarillo)
                    rango2.PasteSpecial(XlPasteType.xlPasteFormats, XlPasteSpecialOperation.xlPasteSpecialOperationNone, False, False)
                    appXLS1.CutCopyMode = CType(0, XlCutCopyMode)
                End If

                'OBTENEMOS LOS ALTAS QUE SON PARA PONER EL TÍTULO
                If IsNothing(hoja_excel.Cells(quitar_amarillo, 5).value) = True Then
                    ' Rows with an empty E get light blue in columns A and E. All other rows get
                    ' grey in E only.
                    hoja_excel.Cells(quitar_amarillo, 1).Interior.Color = RGB(218, 238, 243)
                    hoja_excel.Cells(quitar_amarillo, 5).Interior.Color = RGB(218, 238, 243)
                    If Not (quitar_amarillo > min_altas) Then
                        min_altas = quitar_amarillo
                    End If
                    mostrar_titulo = True

                Else
                    hoja_excel.Cells(quitar_amarillo, 5).Interior.Color = RGB(217, 217, 217)
                End If


            Next

            ' The title block is added only if at least one row has an empty E. It covers column O
            ' from the first such row down to the last data row.
            If mostrar_titulo Then
                'MOSTRAMOS EL TÍTULO Y EL GIFT
                Const letra_para_gift As String = "O"
                Dim rango_gift As Range = hoja_excel.Range(letra_para_gift & min_altas & ":" & letra_para_gift & linea_final_trabajadores)
                hoja_excel.Range(letra_para_gift & ":" & letra_para_gift).Columns.ColumnWidth = 22.57
                'PONEMOS EL TÍTULO
                hoja_excel.Cells(min_altas, letra_para_gift).Value = "TRABAJADORES DE NUEVA CONTRATACION"

                ' Merge(True) merges across within each row of the range. BorderAround draws a
                ' hairline border around the whole block.
                With rango_gift
                    .Font.Bold = True
                    .Interior.Color = RGB(218, 238, 243)
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .VerticalAlignment = Excel.XlVAlign.xlVAlignBottom
                    .Merge(True)

                    .BorderAround(XlLineStyle.xlContinuous,
                                 XlBorderWeight.xlHairline,
                                 RGB(166, 166, 166),
                                 RGB(224, 224, 224))
                End With

            End If

            If Not libro Is Nothing Then
                ' Deleting column J removes the grupo_cotizacion data and shifts K through O one
                ' column left, so the title block ends up in column N. The print area is set after
                ' the deletion, using the last row found earlier.
                CType(hoja_excel.Columns.Item(10), Excel.Range).Delete()
                hoja_excel.PageSetup.PrintArea = hoja_excel.Range("A1:O" & linea_final_trabajadores).Address
                hoja_excel.Protect("", True)

                libro.SaveAs(ruta & nombre_archivo,
                            Excel.XlFileFormat.xlOpenXMLWorkbook,
                            Type.Missing, Type.Missing, False, False,
                            XlSaveAsAccessMode.xlNoChange,
                            XlSaveConflictResolution.xlLocalSessionChanges,
                            Type.Missing, Type.Missing)

                ' The success message appears only after SaveAs returns.
                MsgBox("Excel generado correctamente")


            End If

        Catch ex As Exception
            ' The error is logged and shown, then rethrown so the caller still sees the failure.
            ' Finally runs afterwards either way.
            Console.WriteLine("Excepcion: " & ex.Message)
            MsgBox("Excepcion: " & ex.Message & " ")
            Throw
        Finally
            hoja_excel = Nothing
            If Not IsNothing(libro) Then
                ' Close is called while DisplayAlerts is still False, so on the error path any
                ' unsaved changes are discarded without a prompt.
                libro.Close()
                libro = Nothing
            End If
            If Not IsNothing(appXLS1) Then
                appXLS1.DisplayAlerts = True
                appXLS1.Quit()
                ' The Application COM object is released after Quit and the reference is cleared.
                ' The workbook and worksheet references are only set to Nothing.
                If Marshal.IsComObject(appXLS1) Then Marshal.ReleaseComObject(appXLS1)
                appXLS1 = Nothing
            End If
        End Try


    End Sub

End Class
