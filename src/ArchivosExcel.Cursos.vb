' Fills the Excel template stored in the resource Listado_curso with the rows of the first table
' of excel_listado and saves the result under a new name. The template bytes are written into the
' folder ruta and then opened through Excel interop. A header row and one numbered row per record
' are written to the "Listado" sheet, which then gets a print area and sheet protection before
' being saved as .xlsx. The Finally block closes the workbook, quits Excel and releases the sheet,
' workbook, Workbooks collection and application, in that order. Errors are shown in a message box
' and on the console, not rethrown.
Imports System.IO
Imports System.Reflection
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports Application = Microsoft.Office.Interop.Excel.Application
Partial Public Class ArchivosExcel
    'generar excel listado_curso
    Sub excel_listados_curso(ruta As String, nombre_archivo As String, excel_listado As DataSet)

        Dim baseDatos_acciones As New ConsultasCaptador(id_asunto, _auth_id, id_cliente)
        Dim Tabla_listados As DataTable
        Tabla_listados = excel_listado.Tables(0)
        Dim Sheet As Microsoft.Office.Interop.Excel.Worksheet  ' worksheet
        Dim newbook As Microsoft.Office.Interop.Excel.Workbook
        Dim app As Microsoft.Office.Interop.Excel.Application
        Dim books As Microsoft.Office.Interop.Excel.Workbooks = Nothing
        Dim pIndex As Integer = 0
        Dim rowx As Long = 1
        ' Data rows start at row 2 because row 1 receives the column headers.
        Dim rowxx As Long = 2
        Dim rowxxx As Long = 0
        Dim ult_fila As Long = 0
        Try
            app = New Application
            app.DisplayAlerts = False

            Dim Buffer As Byte() = My.Resources.Listado_curso  'resource buffer
            ' ruta is joined to the file name without a separator, so it must already end with
            ' one. Any existing Listado_curso.XLSX there is overwritten.
            File.WriteAllBytes(ruta & "Listado_curso.XLSX", Buffer)
            books = app.Workbooks
            newbook = books.Open(ruta & "Listado_curso.XLSX")

            pIndex = 1
            Sheet = newbook.Worksheets("Listado")

            ' Clears a filter saved in the template so that all rows are visible.
            If Sheet.FilterMode Then Sheet.ShowAllData()

            Dim fila As Integer = 13
            Dim cod_empleado As String = ""
            Dim nombre As String = ""
            Dim estado As String = ""
            Dim cta_coti As String = ""
            Dim puesto_solvirel As String = ""
            Dim f_realizacion As String = ""
            Dim f_vencimiento As String = ""
            ' Running order number written to column A, starting at 1 for the first record.
            Dim in_def = 1

            '        cod_empleado, nombre_completo, estado_empleado, cuenta_cotizacion, puesto_solvirel, f_realizacion, f_vencimiento
            ''inserta_orden

            Sheet.Cells(1, 1).value = "orden_empleados"
            Sheet.Cells(1, 2).value = "cod_empleado"
            Sheet.Cells(1, 3).value = "nombre_completo"
            Sheet.Cells(1, 4).value = "estado_empleado"
            Sheet.Cells(1, 5).value = "cuenta_cotizacion"
            Sheet.Cells(1, 6).value = "puesto_solvirel"
            Sheet.Cells(1, 7).value = "f_realizacion"
            Sheet.Cells(1, 8).value = "f_vencimiento"

            For Each Row In Tabla_listados.Rows
                ' A null employee code becomes 0, which is stored as the text "0" because
                ' cod_empleado is a String. Null text and date columns become empty strings.
                cod_empleado = IIf(IsDBNull(Row("cod_empleado")), 0, Row("cod_empleado"))
                nombre = IIf(IsDBNull(Row("nombre_completo")), "", Row("nombre_completo"))
                estado = IIf(IsDBNull(Row("estado_empleado")), "", Row("estado_empleado"))
                cta_coti = IIf(IsDBNull(Row("cuenta_cotizacion")), "", Row("cuenta_cotizacion"))
                puesto_solvirel = IIf(IsDBNull(Row("puesto_solvirel")), "", Row("puesto_solvirel"))
                f_realizacion = IIf(IsDBNull(Row("f_realizacion")), "", Row("f_realizacion"))
                f_vencimiento = IIf(IsDBNull(Row("f_vencimiento")), "", Row("f_vencimiento"))

                Sheet.Cells(rowxx, 1).value = in_def
                Sheet.Cells(rowxx, 2).value = cod_empleado
                Sheet.Cells(rowxx, 3).value = nombre
                Sheet.Cells(rowxx, 4).value = estado
                Sheet.Cells(rowxx, 5).value = cta_coti
                Sheet.Cells(rowxx, 6).value = puesto_solvirel
                ' Empty dates leave the cell blank. Other values are converted with CDate, which
                ' parses with the current culture.
                If f_realizacion <> "" Then Sheet.Cells(rowxx, 7).value = CDate(f_realizacion)
                If f_vencimiento <> "" Then Sheet.Cells(rowxx, 8).value = CDate(f_vencimiento)
                in_def = in_def + 1
                rowxx = rowxx + 1
            Next
            ' Jumps up from A100000 to the last filled cell in column A. With 3 records in rows 2
            ' to 4 this gives 4. With no records it gives the header row, 1.
            ult_fila = Sheet.Range("A100000").End(Microsoft.Office.Interop.Excel.XlDirection.xlUp).Row

            If newbook IsNot Nothing Then

                'impreme
                Sheet.PageSetup.PrintArea = Sheet.Range("A1:O" & ult_fila).Address
                Sheet.Protect("", True)


                ' Saves a separate copy as nombre_archivo in Open XML format, so the template copy
                ' stays in ruta.
                newbook.SaveAs(ruta & nombre_archivo, Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook, Type.Missing, Type.Missing, False, False, Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange, Microsoft.Office.Interop.Excel.XlSaveConflictResolution.xlLocalSessionChanges, Type.Missing, Type.Missing)
                MsgBox("Excel generado correctamente")

            End If

        Catch eq As Exception
            Console.WriteLine("Excepcion: " & eq.Message)
            MsgBox("Excepcion: " & eq.Message & " ")

        Finally
            ' COM references are released from the innermost object out to the application so that
            ' the Excel process can exit.
            If Sheet IsNot Nothing AndAlso Marshal.IsComObject(Sheet) Then Marshal.ReleaseComObject(Sheet)
            Sheet = Nothing

            If newbook IsNot Nothing Then
                newbook.Close()
                If Marshal.IsComObject(newbook) Then Marshal.ReleaseComObject(newbook)
                newbook = Nothing
            End If

            If books IsNot Nothing AndAlso Marshal.IsComObject(books) Then Marshal.ReleaseComObject(books)
            books = Nothing

            If app IsNot Nothing Then
                ' Alerts are switched back on before this Excel instance is shut down.
                app.DisplayAlerts = True
                app.Quit()

                If Marshal.IsComObject(app) Then Marshal.ReleaseComObject(app)

                app = Nothing
            End If

        End Try


    End Sub


End Class
