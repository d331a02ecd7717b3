' Fills a copy of an embedded spreadsheet template with one row per employee leaving and saves it
' under a new name. excel_bajas writes the template bytes to disk as BAJAS.XLSX in the given
' folder and opens it through Excel automation. It puts header values from the hashtable into
' fixed cells of the "Bajas" sheet and writes the rows of the data set's first table from row 7
' down. It then copies row 7's formatting onto later rows, shades column 5, protects the sheet and
' saves as .xlsx. The Excel instance is closed and released in every outcome.
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO
Imports Renci.SshNet
Partial Public Class ArchivosExcel


    Public Sub excel_bajas(ruta As String, nombre_archivo As String, excel_listado As DataSet, ccc As Hashtable)
        '-----------------Obtenemos Dataset para consulta----------------------

        Dim consulta As ConsultasCaptador = New ConsultasCaptador(id_asunto, _auth_id, id_cliente)
        '----------------------Dataset excel----------------------------
        Dim tabla As DataTable = excel_listado.Tables(0)

        'Creamos los objetos 
        Dim aplicacion_excel As Excel.Application = Nothing
        Dim workbook As Excel.Workbook = Nothing

        Dim worksheet As Excel.Worksheet = Nothing
        Try
            Dim maximo As Integer = 0
            'Iniciamos variables excel
            aplicacion_excel = New Excel.Application()
            Dim cont As Long = 1

            ' Row 7 is the template's first data row; the value grows by one per employee.
            Dim fila_inicial As Long = 7
            Dim dato_final As Long = 0
            Dim fila_final As Long = 0

            '---------------Creamos libro y añadimos datos extraidos en hojas diferentes-------------------------

            aplicacion_excel.DisplayAlerts = False
            '---Cargamos el archivo modelo-------

            Dim archivoBytes As Byte() = My.Resources.BAJAS
            ' The path is built by plain concatenation, so ruta must already end with a directory
            ' separator; any existing BAJAS.XLSX there is overwritten.
            File.WriteAllBytes((ruta + "BAJAS.XLSX"), archivoBytes)

            '----Recorremos y cargamos------
            workbook = aplicacion_excel.Workbooks.Open(ruta + "BAJAS.XLSX")

            Dim contador_objeto As Integer = 1

            worksheet = workbook.Worksheets("Bajas")

            Dim ultima_columna As Integer = 12

            '------------------------Iniciamos variables empleado-------------------------------
            Dim naf As String = ""
            Dim nombre_empleado As String = ""
            Dim nif As String = ""
            Dim f_clase As String = ""
            Dim f_nacimiento As String = ""
            Dim id_empleado As String = ""
            Dim nombre_completo As String = ""
            Dim f_alta_baja As String = ""
            Dim categoria As String = ""
            Dim oficio As String = ""
            Dim tipo_contrato As String = ""
            Dim causa_baja As String = ""
            Dim observaciones As String = ""

            ' Only three keys are used: delegacion goes to L3, ccc to L4 and id_centro_cotizacion
            ' to M4; any other key is ignored.
            For Each elemento As DictionaryEntry In ccc
                If elemento.Key = "delegacion" Then
                    Dim delegacion As String = elemento.Value
                    worksheet.Cells(3, 12).value = delegacion
                ElseIf elemento.Key = "ccc" Then
                    Dim dato As String = elemento.Value

                    worksheet.Cells(4, 12).value = dato
                ElseIf elemento.Key = "id_centro_cotizacion" Then
                    Dim dato As String = elemento.Value

                    worksheet.Cells(4, 13).value = dato

                End If

            Next
            '--------------------------EMPLEADOS--------------------------------
            Dim cont_empleado As Integer = 1
            For Each fila In tabla.Rows
                'Empresa
                naf = IIf(IsDBNull(fila("naf")), 0, fila("naf"))
                nif = IIf(IsDBNull(fila("nif")), "", fila("nif"))
                f_nacimiento = IIf(IsDBNull(fila("f_nacimiento")), "", fila("f_nacimiento"))
                id_empleado = IIf(IsDBNull(fila("cod_empleado")), "", fila("cod_empleado"))
                nombre_completo = IIf(IsDBNull(fila("nombre_completo")), "", fila("nombre_completo"))
                f_alta_baja = IIf(IsDBNull(fila("f_alta_baja")), "", fila("f_alta_baja"))
                categoria = IIf(IsDBNull(fila("categoria")), "", fila("categoria"))
                oficio = IIf(IsDBNull(fila("oficio")), "", fila("oficio"))
                tipo_contrato = IIf(IsDBNull(fila("tipo_contrato")), "", fila("tipo_contrato"))
                ' If is used here instead of IIf because IIf evaluates both branches, which would
                ' call id_dato even when the value is DBNull.
                causa_baja = If(IsDBNull(fila("causa_de_baja")), "", consulta.id_dato(fila("causa_de_baja")))
                observaciones = IIf(IsDBNull(fila("observaciones")), "", fila("observaciones"))

                worksheet.Cells(fila_inicial, 1).value = cont_empleado
                worksheet.Cells(fila_inicial, 2).value = naf
                worksheet.Cells(fila_inicial, 3).value = nif

                ' A null date arrives as an empty string, and its cell is left blank.
                If f_nacimiento <> "" Then worksheet.Cells(fila_inicial, 4).value = CDate(f_nacimiento)
                worksheet.Cells(fila_inicial, 5).value = id_empleado
                worksheet.Cells(fila_inicial, 6).value = nombre_completo

                worksheet.Cells(fila_inicial, 7).value = causa_baja
                ' The value went through a String and is parsed back with CDate under the current
                ' culture; text that cannot be parsed throws and ends in the Catch.
                If f_alta_baja <> "" Then worksheet.Cells(fila_inicial, 8).value = CDate(f_alta_baja)
                worksheet.Cells(fila_inicial, 9).value = categoria
                worksheet.Cells(fila_inicial, 9).WrapText = True
                worksheet.Cells(fila_inicial, 10).value = oficio
                worksheet.Cells(fila_inicial, 10).WrapText = True
                worksheet.Cells(fila_inicial, 10).HorizontalAlignment = Excel.Constants.xlCenter
                worksheet.Cells(fila_inicial, 11).value = tipo_contrato
                worksheet.Cells(fila_inicial, 12).value = observaciones

                cont_empleado += 1
                fila_inicial += 1

            Next
            'Sombreado de paleta


            fila_final = worksheet.Range("A100000").End(Excel.XlDirection.xlUp).Row
            ' Column A always receives the counter, so this finds the last written employee row;
            ' for example, three employees give rows 7 to 9 and fila_final = 9.
            For x = 7 To fila_final

                ' Row 7 keeps the template's formatting, and each later row gets a formats-only
                ' paste of it through the clipboard; with three employees, rows 8 and 9 copy row
                ' 7.
                If x > 7 Then
                    Dim rangoSombreado As Excel.Range = worksheet.Range("7:7")
                    rangoSombreado.Copy()
                    Dim rangoActual As Excel.Range = worksheet.Range(x & ":" & x)
                    rangoActual.PasteSpecial(Excel.XlPasteType.xlPasteFormats)
                    ' Clears copy mode after each paste so the copied range is not left marked.
                    aplicacion_excel.CutCopyMode = False
                End If

                ' Column E, the employee code, is shaded grey on every data row, row 7 included.
                worksheet.Cells(x, 5).Interior.Color = RGB(217, 217, 217)



            Next
            '---------------------Protegemos en la princiap------------------------------------
            worksheet.Protect("", True)
            '-----------------------------Guardamos----------------------------------
            If workbook IsNot Nothing Then
                ' Because DisplayAlerts is False, an existing file with this name is replaced
                ' without a prompt; the BAJAS.XLSX template copy stays in the folder.
                workbook.SaveAs(ruta + nombre_archivo, Excel.XlFileFormat.xlOpenXMLWorkbook, Type.Missing, Type.Missing, False, False, Excel.XlSaveAsAccessMode.xlNoChange, Excel.XlSaveConflictResolution.xlLocalSessionChanges, Type.Missing, Type.Missing)
                MsgBox("Excel generado correctamente")

            End If
        Catch ex As Exception
            Console.WriteLine("Excepcion: " & ex.Message)
            ' Errors are shown to the user and rethrown, so the caller knows the file was not
            ' produced.
            MsgBox("Excepcion: " & ex.Message & " ")
            Throw
        Finally
            'Limpiamos los objetos
            worksheet = Nothing
            ' This runs on both success and failure, so the Excel process started above is not
            ' left running.
            If (workbook IsNot Nothing) Then
                workbook.Close()
                workbook = Nothing
            End If
            If (aplicacion_excel IsNot Nothing) Then
                aplicacion_excel.DisplayAlerts = True
                aplicacion_excel.Quit()
                ' Only the Application object is released explicitly; the workbook and worksheet
                ' references are just set to Nothing.
                If System.Runtime.InteropServices.Marshal.IsComObject(aplicacion_excel) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(aplicacion_excel)
                aplicacion_excel = Nothing
            End If

        End Try

    End Sub

End Class
