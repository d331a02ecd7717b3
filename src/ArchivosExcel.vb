' Builds and reads back the Excel score sheet through Office interop, so that a supervisor can
' fill in employee scores offline. crear_excel_puntuaciones copies an embedded template to disk,
' writes header data and one block per subchapter, and saves a protected workbook where only the
' score column can be edited. leer_excel_puntuaciones opens a file the user picks, reads the
' hidden ids back from column F and the header cells, and updates or inserts each score through
' ConsultasCaptador. Both methods rely on the same layout: header values in rows 1, 3 and 5, ids
' in column F, and employee rows starting at row 11.
Imports System.IO.File
Imports Microsoft.Office.Interop
Imports System.Drawing
Partial Public Class ArchivosExcel

    Public _auth_id As String
    Public _permisos As System.Collections.ArrayList
    Public id_asunto As Integer
    Public id_cliente As Integer
    ''' <summary>
    ''' The string arguments are converted to Integer when assigned to the fields, so they must hold
    ''' numeric text.
    ''' </summary>
    Public Sub New(id_asunto As String, _auth_id As String, id_cliente As String)
        Me.id_asunto = id_asunto
        Me._auth_id = _auth_id
        Me.id_cliente = id_cliente
    End Sub
    Sub crear_excel_puntuaciones(ruta As String, nombre_archivo As String, excel_puntuacion As System.Collections.ArrayList, asunto As String, mando As String, id_asunto As Integer, id_mando As Integer)
        ' Each method creates its own Excel instance, and its Finally block closes and releases it
        ' even when an exception occurs.
        Dim consulta As New ConsultasCaptador(id_asunto, _auth_id, id_cliente)
        Dim aplicacionExcel As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim documento_trabajo As Microsoft.Office.Interop.Excel.Workbook = Nothing
        Dim hoja_trabajo As Microsoft.Office.Interop.Excel.Worksheet = Nothing

        Try
            Dim correcto As Integer = 0
            'Creamos un Objeto Excel para trabajar Excel          
            aplicacionExcel = New Excel.Application
            With aplicacionExcel
                .DisplayAlerts = False

            End With

            Dim fila As Long = 1
            Dim fila_puntuacion As Long = 9
            Dim fila_ultima As Long = 0
            Dim columna_ultima As Long = 0
            '---------------  LEER ARCHIVO
            Dim doc As Byte() = My.Resources.Libro1
            ' The embedded template is written to disk so Excel can open it; the result is later
            ' saved under nombre_archivo rather than over the template.
            System.IO.File.WriteAllBytes(ruta & "Libro1.xlsx", doc)
            documento_trabajo = aplicacionExcel.Workbooks.Open(ruta & "Libro1.xlsx") 'Abrimos el libro de excel donde esta Hoja1 y Hoja2
            Dim contador As Integer = 1
            hoja_trabajo = documento_trabajo.Worksheets("Hoja1")
            If hoja_trabajo.FilterMode Then
                hoja_trabajo.ShowAllData()
            End If
            hoja_trabajo.Cells(1, 1).Value = "Obra"
            hoja_trabajo.Cells(1, 2).Value = asunto
            ' Column F holds machine ids next to the readable labels, and leer_excel_puntuaciones
            ' reads F1 and F3 back to find the records.
            hoja_trabajo.Cells(1, 6).Value = id_asunto
            hoja_trabajo.Cells(3, 1).Value = "Mando"
            hoja_trabajo.Cells(3, 2).Value = mando
            hoja_trabajo.Cells(3, 6).Value = id_mando
            hoja_trabajo.Cells(5, 1).Value = "Fecha"
            hoja_trabajo.Cells(5, 2).Value = Date.Now


            hoja_trabajo.Range("A1:E6").Font.Bold = True

            hoja_trabajo.Range("A:E").HorizontalAlignment = Excel.Constants.xlLeft
            hoja_trabajo.Range("B:B").HorizontalAlignment = Excel.Constants.xlCenter
            hoja_trabajo.Range("E:E").HorizontalAlignment = Excel.Constants.xlCenter
            hoja_trabajo.Range("A:E").VerticalAlignment = Excel.Constants.xlCenter
            Dim sub_capitulo_anterior As String = ""
            ' Rows are expected to be ordered by subchapter, because a new header block starts
            ' whenever cod_subcapitulo differs from the previous row.
            For Each ht As Hashtable In excel_puntuacion
                Dim cod_subcapitulo As String = ht("cod_subcapitulo")
                Dim id_subcapitulo As String = ht("id_subcapitulo")
                Dim cod_empleado As Integer = ht("cod_empleado")
                Dim nombre_completo As String = ht("nombre_completo")
                Dim categoria As String = ht("categoria")
                Dim puntuacion As Decimal = IIf(IsDBNull(ht("valor")) Or ht("valor") = "", 0, ht("valor"))
                'salta a la siguente linea 
                If sub_capitulo_anterior <> cod_subcapitulo Then
                    'sub capitulo 
                    hoja_trabajo.Cells(fila_puntuacion, 1).value = cod_subcapitulo
                    ' Each subchapter takes two rows, a merged title over A:E and a column-label
                    ' row. With fila_puntuacion at 9, the title goes in row 9, the labels in row
                    ' 10 and the first employee in row 11. That is why the reader starts at row
                    ' 11.
                    hoja_trabajo.Range("A" & fila_puntuacion & ":E" & fila_puntuacion).Merge(True)
                    hoja_trabajo.Range("A" & fila_puntuacion & ":E" & fila_puntuacion).HorizontalAlignment = Excel.Constants.xlCenter
                    hoja_trabajo.Range("A" & fila_puntuacion & ":E" & fila_puntuacion).VerticalAlignment = Excel.Constants.xlCenter
                    hoja_trabajo.Range("A" & fila_puntuacion & ":E" & fila_puntuacion + 1).Font.Bold = True
                    hoja_trabajo.Cells(fila_puntuacion, 6).value = id_subcapitulo
                    hoja_trabajo.Cells(fila_puntuacion + 1, 2).value = "Cod Empleado"
                    hoja_trabajo.Cells(fila_puntuacion + 1, 3).value = "Nombre Completo"
                    hoja_trabajo.Cells(fila_puntuacion + 1, 4).value = "Categoria"
                    hoja_trabajo.Cells(fila_puntuacion + 1, 5).value = "Puntuación"

                    fila_puntuacion = fila_puntuacion + 2
                    sub_capitulo_anterior = cod_subcapitulo
                End If 'if end sub_capitulo_anterior <> cod_subcapitulo

                ' Column A gets a running counter across all subchapters, and the reader uses this
                ' numeric value to tell employee rows from title and label rows.
                hoja_trabajo.Cells(fila_puntuacion, 1).value = contador
                hoja_trabajo.Cells(fila_puntuacion, 2).value = cod_empleado
                hoja_trabajo.Cells(fila_puntuacion, 3).value = nombre_completo
                hoja_trabajo.Cells(fila_puntuacion, 4).value = categoria
                If puntuacion > 0 Then
                    hoja_trabajo.Cells(fila_puntuacion, 5).value = puntuacion
                End If
                hoja_trabajo.Cells(fila_puntuacion, 5).Locked = False
                ' The subchapter id is repeated on each employee row in the hidden column F.
                hoja_trabajo.Cells(fila_puntuacion, 6).value = id_subcapitulo

                fila_puntuacion = fila_puntuacion + 1
                contador = contador + 1
            Next

            'get the max row of column B  - not using .Count() because it counts all empty cells 

            columna_ultima = hoja_trabajo.Range("B100000").End(Excel.XlDirection.xlUp).Row
            ' Autofit runs after all rows are written so that widths match the longest content.
            ' Column F is then hidden, keeping its ids out of view while they stay readable.
            hoja_trabajo.Range("A:E").Columns.AutoFit()
            hoja_trabajo.Range("F:F").Columns.Hidden = True
            hoja_trabajo.Protect("1", True) 'IMPORTANTE

            If Not documento_trabajo Is Nothing Then
                documento_trabajo.SaveAs(ruta & nombre_archivo, Excel.XlFileFormat.xlOpenXMLWorkbook, Type.Missing, Type.Missing, False, False, Excel.XlSaveAsAccessMode.xlNoChange, Excel.XlSaveConflictResolution.xlLocalSessionChanges, Type.Missing, Type.Missing)
            End If


        Catch ex As Exception
            ' Errors are only written to the console, so the caller gets no signal that the file
            ' was not created.
            Console.WriteLine("Excepcion: " & ex.Message)
        Finally
            hoja_trabajo = Nothing
            'Cerramos el libro de Excel
            If Not documento_trabajo Is Nothing Then
                ' DisplayAlerts is False at this point, so closing the unsaved template does not
                ' prompt the user.
                documento_trabajo.Close()
                documento_trabajo = Nothing
            End If
            If Not aplicacionExcel Is Nothing Then
                aplicacionExcel.DisplayAlerts = True
                'Salimos
                aplicacionExcel.Quit()
                If Runtime.InteropServices.Marshal.IsComObject(aplicacionExcel) Then Runtime.InteropServices.Marshal.ReleaseComObject(aplicacionExcel)
                aplicacionExcel = Nothing
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Returns a Hashtable with id_asunto and id_mando as read from the sheet. If the dialog is
    ''' cancelled, or if an exception is caught, the function ends without reaching Return, so the
    ''' result is Nothing.
    ''' </summary>
    Public Function leer_excel_puntuaciones(ruta As String) As Hashtable
        Dim retornar As New Hashtable
        Dim dialog As New OpenFileDialog
        dialog.InitialDirectory = ruta
        Dim nombre As String
        Dim dialogFinal As String
        Dim cod_empleado As Integer
        Dim id_asunto As String
        Dim id_mando As String
        Dim id_puntuacion_mando As Integer
        Dim id_puntuacion As String
        Dim puntuacion As String = ""
        Dim aplicacionExcel As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim documento_trabajo As Microsoft.Office.Interop.Excel.Workbook = Nothing
        Dim hoja_trabajo As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        Dim contador As Long
        Try
            Dim correcto As Integer = 0
            'Creamos un Objeto Excel para trabajar Excel          
            aplicacionExcel = New Excel.Application
            With aplicacionExcel
                .DisplayAlerts = False
            End With

            Dim fila As Long = 9


            '---------------  LEER ARCHIVO
            If dialog.ShowDialog() = DialogResult.Cancel Then
                ' Exit Function still runs the Finally block, which quits the Excel instance
                ' created above.
                Exit Function
            End If
            nombre = dialog.FileName
            documento_trabajo = aplicacionExcel.Workbooks.Open(nombre) ' Abrimos el libro de excel donde esta Hoja1 y Hoja2
            hoja_trabajo = documento_trabajo.Worksheets("Hoja1")
            If hoja_trabajo.FilterMode Then
                hoja_trabajo.ShowAllData()
            End If
            ' The last used row is found by searching upward from row 100000 in column A. Rows
            ' past 100000 would not be read.
            Dim fila_ultima As Long = hoja_trabajo.Range("A100000").End(Excel.XlDirection.xlUp).Row

            id_asunto = hoja_trabajo.Cells(1, 6).Value
            id_mando = hoja_trabajo.Cells(3, 6).Value
            ' The date cell from row 5 must convert with CDate, or the exception handler aborts
            ' the whole import.
            dialogFinal = CDate(hoja_trabajo.Cells(5, 2).Value).ToString("yyyy-MM-dd")

            Dim consulta As New ConsultasCaptador(id_asunto, _auth_id, id_cliente)
            Dim id_asunto_numero As Long
            Dim id_mando_numero As Long
            ' If the hidden id is not numeric, TryParse leaves it as 0, and the lookup then runs
            ' with 0.
            Long.TryParse(id_asunto, id_asunto_numero)
            Long.TryParse(id_mando, id_mando_numero)
            ' Every score row hangs off this header record, found by asunto and mando. Its id is
            ' used in both the update and the insert below.
            id_puntuacion_mando = consulta.consulta_string("SELECT id_puntuacion_mando FROM cptcn_puntuaciones_mandos WHERE id_asunto = " & id_asunto_numero & " AND mando = " & id_mando_numero & " AND f_eliminar IS NULL;", "id_puntuacion_mando")
            retornar.Add("id_asunto", id_asunto)
            retornar.Add("id_mando", id_mando)

            For contador = 11 To fila_ultima

                ' Only rows with a numeric value in column A, the counter written by
                ' crear_excel_puntuaciones, are imported as employee rows.
                If IsNumeric(hoja_trabajo.Cells(contador, 1).value) Then
                    cod_empleado = hoja_trabajo.Cells(contador, 2).value
                    puntuacion = hoja_trabajo.Cells(contador, 5).value
                    'comprobamos si existe la puntuacion
                    If Not IsNothing(puntuacion) Then
                        ' Commas are turned into dots before an invariant-culture parse, so "7,5"
                        ' becomes "7.5" and is parsed as 7.5. It is then formatted back as "7.5"
                        ' for the SQL text. Values that fail to parse are skipped silently.
                        puntuacion = puntuacion.Replace(",", ".")
                        Dim valor_numerico As Decimal
                        If Decimal.TryParse(puntuacion, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, valor_numerico) Then
                            puntuacion = valor_numerico.ToString(Globalization.CultureInfo.InvariantCulture)
                            id_puntuacion = consulta.consulta_string("SELECT id_puntuacion FROM cptcn_puntuaciones WHERE id_puntuacion_mando = " & id_puntuacion_mando & " AND cod_empleado = " & cod_empleado & " AND f_eliminar IS NULL;", "id_puntuacion")
                            ' An existing, not deleted score for this employee is updated. When
                            ' the lookup returns an empty string, a new row is inserted, stamped
                            ' with _auth_id as the creator.
                            If id_puntuacion <> "" Then
                                consulta.ejecutar_update("UPDATE cptcn_puntuaciones SET valor = " & puntuacion & " WHERE id_puntuacion = " & id_puntuacion)
                            Else
                                consulta.ejecutar_insert("INSERT INTO cptcn_puntuaciones (cod_empleado, id_puntuacion_mando, valor, e_crear, f_crear) VALUES (" & cod_empleado & ", " & vbCrLf & id_puntuacion_mando & ", " & puntuacion & ", " & _auth_id & ", Now())")
                            End If
                        End If
                    End If

                End If
            Next
            ' The message is shown after the loop finishes, even if no rows were imported.
            MsgBox("Importacion realizada")

            Return retornar

        Catch ex As Exception
            Console.WriteLine("Excepcion: " & ex.Message)

        Finally
            hoja_trabajo = Nothing
            'Cerramos el libro de Excel
            If Not documento_trabajo Is Nothing Then
                documento_trabajo.Close()
                documento_trabajo = Nothing
            End If
            If Not aplicacionExcel Is Nothing Then
                aplicacionExcel.DisplayAlerts = True
                'Salimos
                aplicacionExcel.Quit()
                If Runtime.InteropServices.Marshal.IsComObject(aplicacionExcel) Then Runtime.InteropServices.Marshal.ReleaseComObject(aplicacionExcel)
                aplicacionExcel = Nothing
            End If
        End Try
    End Function

End Class
