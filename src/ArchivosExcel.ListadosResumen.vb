' Fills an Excel workbook through COM automation from four DataSets and saves it, with a staff
' listing sheet and a three-section summary sheet. excel_listados2 writes an embedded template
' into ruta and opens it in a new Excel instance. It then walks the first table's rows, where
' nivel1..nivel5, tag1..tag5 and nodo1..nodo5 describe up to five nested levels; a level whose id
' changes from the previous row adds a title row or a worker row. The summary sheet then gets
' per-turn blocks, an area total table and an office table, with each row summed into a TOTALES
' column. Row cursors carry position from step to step, so the steps must run in this order.
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Application = Microsoft.Office.Interop.Excel.Application
Imports DataTable = System.Data.DataTable

Partial Public Class ArchivosExcel

    ''' <summary>
    ''' ruta is joined to file names by plain concatenation, so it must end with a path separator: a
    ''' ruta of "out\" opens "out\Libro1.xlsx". nombre_archivo is appended to ruta as the saved
    ''' file's name. Only Tables(0) of each DataSet is read. Every exception is caught and shown in
    ''' a message box instead of being rethrown, so the caller gets no failure signal. The Finally
    ''' block still closes the workbook and quits Excel on both paths.
    ''' </summary>
    Public Sub excel_listados2(ruta As String, nombre_archivo As String, excel_listado As DataSet, excelresumen_subcapitulos As DataSet, excelresumen_subcapitulos_totales As DataSet, excelresumen_oficinas As DataSet)
        Dim conscapt As New ConsultasCaptador(id_asunto, _auth_id, id_cliente)
        ' Listing rows are read by column name: nivel1..nivel5, tag1..tag5, nodo1..nodo5 and
        ' worker fields such as COD_RRHH, BAJA, RESERVA, IMPRIMIR_NEGRITA and VISIBLE_EXCEL. If a
        ' column is absent from the table, the DataRow indexer throws and the run ends in Catch
        ' before SaveAs, leaving no output file.
        Dim dt As DataTable = excel_listado.Tables(0)
        Dim app As Application = Nothing
        Dim _libro As Workbook = Nothing
        Dim _hoja As Worksheet = Nothing
        Dim _hoja_resumen As Excel.Worksheet = Nothing
        ' nodo1..nodo5 hold the last level id handled at each depth, with -1 meaning none yet. A
        ' node is written only when its id differs from the previous one at the same depth, so
        ' rows must arrive grouped by node, and an id that returns after a different one is
        ' written again. These five values also appear in the error dialog.
        Dim nodo1 As Integer = -1
        Dim nodo2 As Integer = -1
        Dim nodo3 As Integer = -1
        Dim nodo4 As Integer = -1
        Dim nodo5 As Integer = -1
        Dim i As Long
        Dim ii As Long
        Dim trabajadores As Long
        Dim idultimafila As Long
        Dim b As Byte()
        Dim c As Integer
        Dim ncolumnas As Integer
        ' Index of the first DataTable column after the column named trabajador. Those trailing
        ' columns become per-date columns from sheet column 27 (AA) onwards. When no column has
        ' that name the value stays 0, and the date loops then copy every DataTable column
        ' starting at index 0.
        Dim columna_inicio_fechas As Integer = 0


        Try
            Dim count_error As Integer = 0


            ' New Application starts a separate Excel process, which is not visible by default;
            ' Finally quits and releases it.
            app = New Application
            ' With alerts off, Merge on ranges holding several values and SaveAs over an existing
            ' file both run without a blocking prompt. Finally switches alerts back on before
            ' quitting.
            app.DisplayAlerts = False

            i = 1
            ' ii is the listing's write cursor. Row 1 holds the headers, so data starts at row 2,
            ' and each title or worker row written advances it by exactly one.
            ii = 2
            trabajadores = 0
            idultimafila = 0

            'Traemos la plantilla del libro exzcel inicial
            b = My.Resources.Libro1
            ' The template bytes come from the project resources and overwrite any Libro1.xlsx
            ' already in ruta. The result is saved under nombre_archivo, so this copy stays on
            ' disk unless nombre_archivo is also Libro1.xlsx.
            File.WriteAllBytes(ruta + "Libro1.xlsx", b)

            ' Workbooks.Open takes a path, which is why the resource bytes were written to a file
            ' first. The template must contain sheets named Hoja1 and RESUMEN, which are looked up
            ' by name just below.
            _libro = app.Workbooks.Open(ruta + "Libro1.xlsx")
            c = 1

            'definimos las dos hojas del documento
            _hoja = _libro.Worksheets.Item("Hoja1")
            ' Looking up a sheet by a name the workbook lacks raises a COM error, which ends the
            ' run in Catch.
            _hoja_resumen = _libro.Worksheets.Item("RESUMEN")
            _hoja.Activate()
            ' ShowAllData raises an error when no filter is active, hence the FilterMode guard.
            ' When a filter is active, it makes every row of the sheet visible before writing
            ' starts.
            If _hoja.FilterMode Then _hoja.ShowAllData()

            'calcualmos la columna final donde se iniciara la seccion de fechas e incorporaciones            
            ncolumnas = dt.Columns.Count - 1
            ' The scan starts at index 1, so a trabajador column at index 0 is never found.
            ' ncolumnas is the last valid index (Count - 1). Example: 28 columns with trabajador
            ' at index 25 give ncolumnas 27 and columna_inicio_fechas 26, which means two date
            ' columns.
            For columna = 1 To ncolumnas
                If dt.Columns(columna).ColumnName = "trabajador" Then
                    columna_inicio_fechas = columna + 1
                    Exit For
                End If
            Next

            'escribir nombres de las primeras columnas
            _hoja.Cells(1, 1).Value = "Nº"
            ' The 26 fixed headers fill columns A to Z in the same order the worker branches write
            ' their fields, so any change here must be mirrored in all three worker blocks below.
            ' Column C, headed DNI, is filled from the variable cod_rrhh, which is itself read
            ' from the DNI field.
            _hoja.Cells(1, 2).Value = "CODIGO RRHH"
            _hoja.Cells(1, 3).Value = "DNI"
            _hoja.Cells(1, 4).Value = "SS"
            _hoja.Cells(1, 5).Value = "CATEGORIA"
            _hoja.Cells(1, 6).Value = "APELLIDO"
            _hoja.Cells(1, 7).Value = "NOMBRE1"
            _hoja.Cells(1, 8).Value = "NOMBRE"
            _hoja.Cells(1, 9).Value = "ZONA"
            _hoja.Cells(1, 10).Value = "TURNO"
            _hoja.Cells(1, 11).Value = "PUESTO"
            _hoja.Cells(1, 12).Value = "DELEGACION"
            _hoja.Cells(1, 13).Value = "TELEFONO"
            _hoja.Cells(1, 14).Value = "ID CONTRATO"
            _hoja.Cells(1, 15).Value = "SUBROGADO"
            _hoja.Cells(1, 16).Value = "ESTADO"
            _hoja.Cells(1, 17).Value = "CONFIRMADO"
            _hoja.Cells(1, 18).Value = "FECHA INCORP"
            _hoja.Cells(1, 19).Value = "VEHICULOS"
            _hoja.Cells(1, 20).Value = "ALOJAMIENTO"
            _hoja.Cells(1, 21).Value = "ESPECIALIDAD"
            _hoja.Cells(1, 22).Value = "OBSERVACIONES"
            _hoja.Cells(1, 23).Value = "ULTIMO DIA PROYECTO"
            _hoja.Cells(1, 24).Value = "LISTADO COINCIDENTE"
            _hoja.Cells(1, 25).Value = "PUNT_MEDIA"
            _hoja.Cells(1, 26).Value = "RESERVA_HOTEL"

            'escribimos los nombres de las fechas de incorporación correspondientes y definimos sus anchos            
            Dim columna_letras As Integer = 27
            ' If trabajador is the last column, columna_inicio_fechas exceeds ncolumnas and no
            ' date column is written. Example: trabajador at index 30 with ncolumnas 32
            ' writes indexes 31 and 32 to sheet columns 27 and 28 (AA and AB).
            If ncolumnas >= columna_inicio_fechas Then
                For columna = columna_inicio_fechas To ncolumnas
                    ' Each date column is labelled with the DataTable column name as the query
                    ' delivers it.
                    _hoja.Cells(1, columna_letras).Value = dt.Columns(columna).ColumnName
                    ' Columns(columna_letras) of the A:AAA range is the sheet column with that
                    ' number, because the range starts at column A. Each date column gets width
                    ' 15.43.
                    _hoja.Range("A:AAA").Columns(columna_letras).ColumnWidth = 15.43
                    columna_letras = columna_letras + 1
                Next

            End If

            'definimos la posicion final de las columnas de defechas de incorporación
            Dim poscolumnas As Integer = columna_letras - 1

            'definimos el estilo de la fila 1 generica
            _hoja.Range("1:1").HorizontalAlignment = Constants.xlCenter
            ' poscolumnas is the last column written in row 1: 26 (Z) with no date columns, or 28
            ' (AB) with two. Header, title and worker rows are all styled from column A up to this
            ' column, so the formatted width follows the number of date columns.
            With _hoja.Range(_hoja.Cells(1, "A"), _hoja.Cells(1, poscolumnas))
                .Font.Bold = True
                .Font.Size = 14
                .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                ' VB's RGB puts red in the low byte, which is the order Excel's Color property
                ' expects. RGB(224, 224, 224) is 224 + 224*256 + 224*65536 = 14737632, a light
                ' grey.
                .Interior.Color = RGB(224, 224, 224)
                .WrapText = True
                With .Cells.Borders(XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Color = RGB(166, 166, 166)
                    .Weight = XlBorderWeight.xlMedium
                End With
                With .Cells.Borders(XlBordersIndex.xlInsideVertical)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Color = RGB(166, 166, 166)
                    .Weight = XlBorderWeight.xlMedium
                End With
            End With

            'definimos los anchos de las columnas generales
            _hoja.Range("A:A").Columns.ColumnWidth = 5.71
            _hoja.Range("B:B").Columns.ColumnWidth = 8.29
            _hoja.Range("C:C").Columns.ColumnWidth = 17.29
            _hoja.Range("D:D").Columns.ColumnWidth = 17.57
            _hoja.Range("E:E").Columns.ColumnWidth = 23.57
            _hoja.Range("F:F").Columns.ColumnWidth = 26.43
            _hoja.Range("G:G").Columns.ColumnWidth = 26.86
            _hoja.Range("H:H").Columns.ColumnWidth = 35.86
            _hoja.Range("I:I").Columns.ColumnWidth = 32.86
            _hoja.Range("J:J").Columns.ColumnWidth = 10.71
            _hoja.Range("K:K").Columns.ColumnWidth = 18
            _hoja.Range("L:L").Columns.ColumnWidth = 15.71
            _hoja.Range("M:M").Columns.ColumnWidth = 13.71
            _hoja.Range("N:N").Columns.ColumnWidth = 7
            _hoja.Range("O:O").Columns.ColumnWidth = 7
            _hoja.Range("P:P").Columns.ColumnWidth = 14.14
            _hoja.Range("Q:Q").Columns.ColumnWidth = 16.43
            _hoja.Range("R:R").Columns.ColumnWidth = 14.71
            _hoja.Range("S:S").Columns.ColumnWidth = 11.86
            _hoja.Range("T:T").Columns.ColumnWidth = 11.71
            _hoja.Range("U:U").Columns.ColumnWidth = 16.43
            _hoja.Range("V:V").Columns.ColumnWidth = 50.14
            _hoja.Range("W:W").Columns.ColumnWidth = 15.43
            _hoja.Range("X:X").Columns.ColumnWidth = 50.43
            _hoja.Range("Y:Y").Columns.ColumnWidth = 15.43
            _hoja.Range("Z:Z").Columns.ColumnWidth = 50.43

            'recorremos todas las filas de datos del datatable 
            Dim nomhojatemp As String = ""
            ' These worker fields are shared by the level 3, 4 and 5 branches. Each branch
            ' reassigns all of them from the current row before writing, so no value carries over
            ' from the previous worker row.
            Dim numero_trabajador As Integer = -1
            Dim cod_rrhh As String = ""
            Dim ss As String = ""
            Dim categoria As String = ""
            Dim apellido As String = ""
            Dim nombre_1 As String = ""
            Dim nombre As String = ""
            Dim zona As String = ""
            Dim turno As String = ""
            Dim puesto As String = ""
            Dim delegacion As String = ""
            Dim telefono As String = ""
            Dim contrato As Decimal = -1
            Dim subrogado As String = ""
            Dim estado As String = ""
            Dim confirmado As String = ""
            Dim fecha_incorp As String = ""
            Dim vehiculos As String = ""
            Dim alojamiento As String = ""
            Dim especialidades As String = ""
            Dim observaciones As String = ""
            Dim ultimo_dia_proyecto As String = ""
            Dim listado_coincidente As String = ""
            Dim punt_media As Decimal = -1
            Dim reserva_hotel As String = ""
            'almacenar numeros enteros de rrhh para ver si hay repetidos
            Dim arraylist_rrhh As New ArrayList
            ' arraylist_rrhh holds the worker numbers already listed. ArrayList.Contains compares
            ' boxed Integers by value, so a number seen before marks the row as a repeat.
            ' contador_trabajadores is the running number printed in column A; it advances only
            ' for rows that are not repeats and not marked B, RSV, ND or R.
            Dim contador_trabajadores As Integer = 0

            'escribimos las primeras lineas sin agrupar
            For Each filadt In dt.Rows
                ' A level-1 title row is written only when nivel1 has changed and tag1 is 1, 2 or
                ' 5. And, unlike AndAlso, evaluates both sides, so tag1 is read even when the id
                ' is unchanged. With any other tag nodo1 is not updated, so the same test runs
                ' again on the next row.
                If Not IsDBNull(filadt("nivel1")) Then

                    'si es un titulo
                    If nodo1 <> filadt("nivel1") And (filadt("tag1") = 1 Or filadt("tag1") = 2 Or filadt("tag1") = 5) Then
                        ' The node text goes into column B, and the row from A to poscolumnas is
                        ' merged. Merge(True) merges row by row, which for this one-row range
                        ' gives a single wide cell; indent 3 shifts the text inward.
                        nodo1 = filadt("nivel1")
                        nomhojatemp = filadt("nodo1")
                        _hoja.Cells(ii, 2).value = nomhojatemp

                        With _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas))
                            .Font.Bold = True
                            .Interior.Color = RGB(224, 224, 224)
                            .HorizontalAlignment = Constants.xlLeft
                            .VerticalAlignment = Excel.XlVAlign.xlVAlignBottom
                            .Merge(True)
                            .IndentLevel = 3

                            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlMedium, RGB(166, 166, 166), RGB(224, 224, 224))
                        End With

                        ' tag1 picks the title size: 1 gives height 39.75 and font 16, 2 gives
                        ' 42.75 and 22, and 5 gives 45.75 and 28. No other value reaches this
                        ' point, because the condition above admits only these three.
                        If filadt("tag1") = 1 Then
                            _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas)).Rows.RowHeight = 39.75
                            _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas)).Font.Size = 16
                        ElseIf filadt("tag1") = 2 Then
                            _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas)).Rows.RowHeight = 42.75
                            _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas)).Font.Size = 22
                        ElseIf filadt("tag1") = 5 Then
                            _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas)).Rows.RowHeight = 45.75
                            _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas)).Font.Size = 28
                        End If
                        ' Advancing ii puts the next level's row, which may come from this same
                        ' DataRow, on the line below the title.
                        ii = ii + 1
                    End If
                End If

                ' Level 2 follows the same title rule, tracked by nodo2. Deeper trackers are not
                ' reset when a parent changes, so each id is compared only with the previous id at
                ' its own depth, whatever its parent is.
                If Not IsDBNull(filadt("nivel2")) Then

                    'si es un titulo
                    If nodo2 <> filadt("nivel2") And (filadt("tag2") = 1 Or filadt("tag2") = 2 Or filadt("tag2") = 5) Then
                        nodo2 = filadt("nivel2")
                        nomhojatemp = filadt("nodo2")
                        _hoja.Cells(ii, 2).value = nomhojatemp

                        With _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas))
                            .Font.Bold = True
                            .Interior.Color = RGB(224, 224, 224)
                            .HorizontalAlignment = Constants.xlLeft
                            .VerticalAlignment = Excel.XlVAlign.xlVAlignBottom
                            .Merge(True)
                            .IndentLevel = 3

                            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlMedium, RGB(166, 166, 166), RGB(224, 224, 224))
                        End With

                        If filadt("tag2") = 1 Then
                            _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas)).Rows.RowHeight = 39.75
                            _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas)).Font.Size = 16
                        ElseIf filadt("tag2") = 2 Then
                            _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas)).Rows.RowHeight = 42.75
                            _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas)).Font.Size = 22
                        ElseIf filadt("tag2") = 5 Then
                            _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas)).Rows.RowHeight = 45.75
                            _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas)).Font.Size = 28
                        End If
                        ii = ii + 1
                    End If
                End If

                If Not IsDBNull(filadt("nivel3")) Then

                    'titulo
                    If nodo3 <> filadt("nivel3") Then
                        ' Unlike levels 1 and 2, level 3 updates nodo3 whenever nivel3 changes,
                        ' whatever tag3 holds. Tags 1, 2 and 5 give a title row, tags of 1000 and
                        ' above give a worker row, and any other tag gives no row.
                        nodo3 = filadt("nivel3")

                        If filadt("tag3") = 1 Or filadt("tag3") = 2 Or filadt("tag3") = 5 Then
                            nomhojatemp = filadt("nodo3")
                            _hoja.Cells(ii, 2).value = nomhojatemp

                            With _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas))
                                .Font.Bold = True
                                .Interior.Color = RGB(224, 224, 224)
                                .HorizontalAlignment = Constants.xlLeft
                                .VerticalAlignment = Excel.XlVAlign.xlVAlignBottom
                                .Merge(True)
                                .IndentLevel = 3

                                .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlMedium, RGB(166, 166, 166), RGB(224, 224, 224))
                            End With

                            If filadt("tag3") = 1 Then
                                _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas)).Rows.RowHeight = 39.75
                                _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas)).Font.Size = 16
                            ElseIf filadt("tag3") = 2 Then
                                _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas)).Rows.RowHeight = 42.75
                                _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas)).Font.Size = 22
                            ElseIf filadt("tag3") = 5 Then
                                _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas)).Rows.RowHeight = 45.75
                                _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas)).Font.Size = 28
                            End If

                            ii = ii + 1

                        ElseIf filadt("tag3") >= 1000 Then
                            'datos de trabajadores
                            'definimos las variables de trabajadores  
                            numero_trabajador = IIf(IsDBNull(filadt("COD_RRHH")), 0, filadt("COD_RRHH"))
                            ' IIf evaluates both arms but returns the field only when it is not
                            ' DBNull. A null field therefore becomes the default (0 or empty text)
                            ' before the implicit conversion to the variable's type.
                            cod_rrhh = IIf(IsDBNull(filadt("DNI")), "", filadt("DNI"))
                            ss = IIf(IsDBNull(filadt("SS")), "", filadt("SS"))
                            categoria = IIf(IsDBNull(filadt("CATEGORIA")), "", filadt("CATEGORIA"))
                            apellido = IIf(IsDBNull(filadt("APELLIDO")), "", filadt("APELLIDO"))
                            nombre_1 = IIf(IsDBNull(filadt("NOMBRE1")), "", filadt("NOMBRE1"))
                            nombre = IIf(IsDBNull(filadt("NOMBRE")), "", filadt("NOMBRE"))
                            zona = IIf(IsDBNull(filadt("ZONA")), "", filadt("ZONA"))
                            turno = IIf(IsDBNull(filadt("TURNO")), "", filadt("TURNO"))
                            puesto = IIf(IsDBNull(filadt("PUESTO")), "", filadt("PUESTO"))
                            delegacion = IIf(IsDBNull(filadt("DELEGACION")), "", filadt("DELEGACION"))
                            telefono = IIf(IsDBNull(filadt("TELEFONO")), "", filadt("TELEFONO"))
                            ' When null, contrato becomes 0 and subrogado becomes the text "0",
                            ' while the other text fields become empty. So columns N and O show 0
                            ' instead of a blank for a missing value.
                            contrato = IIf(IsDBNull(filadt("CONTRATO")), 0, filadt("CONTRATO"))
                            subrogado = IIf(IsDBNull(filadt("SUBROGADO")), 0, filadt("SUBROGADO"))
                            estado = IIf(IsDBNull(filadt("ESTADO")), "", filadt("ESTADO"))
                            confirmado = IIf(IsDBNull(filadt("CONFIRMADO")), "", filadt("CONFIRMADO"))
                            fecha_incorp = IIf(IsDBNull(filadt("FECHA_INCORP")), "", filadt("FECHA_INCORP"))
                            vehiculos = IIf(IsDBNull(filadt("VEHICULOS")), "", filadt("VEHICULOS"))
                            alojamiento = IIf(IsDBNull(filadt("ALOJAMIENTO")), "", filadt("ALOJAMIENTO"))
                            especialidades = IIf(IsDBNull(filadt("ESPECIALIDAD")), "", filadt("ESPECIALIDAD"))
                            observaciones = IIf(IsDBNull(filadt("OBSERVACIONES")), "", filadt("OBSERVACIONES"))
                            ultimo_dia_proyecto = IIf(IsDBNull(filadt("ULTIMO_DIA_PROYECTO")), "", filadt("ULTIMO_DIA_PROYECTO"))
                            listado_coincidente = IIf(IsDBNull(filadt("LISTADO_COINCIDENTE")), "", filadt("LISTADO_COINCIDENTE"))
                            punt_media = IIf(IsDBNull(filadt("PUNT_MEDIA")), 0, filadt("PUNT_MEDIA"))
                            reserva_hotel = IIf(IsDBNull(filadt("RESERVA_HOTEL")), "", filadt("RESERVA_HOTEL"))

                            'escribimos y damos formato a la fila de trabajador            
                            If filadt("tag3") = 1001 Then
                                'trabajador libre en el arbol padre
                                nombre = filadt("nodo3")
                                ' With tag3 equal to 1001, the row is built from the tree itself.
                                ' The name is the node text, and the number is the level id made
                                ' negative by string concatenation followed by implicit
                                ' conversion: nivel3 17 gives "-17", then -17. These negative
                                ' numbers cannot match positive COD_RRHH values in arraylist_rrhh.
                                numero_trabajador = "-" & filadt("nivel3")
                                ' Category, zone and shift come from the enclosing level whose tag
                                ' is 3, 2 or 4 respectively, testing level 1 before level 2; when
                                ' neither matches, they are empty. Example: tag1 2 and tag2 3 give
                                ' zona = nodo1 and categoria = nodo2, while turno stays empty.
                                categoria = IIf(filadt("tag1") = 3, filadt("nodo1") _
                                                , IIf(filadt("tag2") = 3, filadt("nodo2") _
                                                   , ""))
                                zona = IIf(filadt("tag1") = 2, filadt("nodo1") _
                                                , IIf(filadt("tag2") = 2, filadt("nodo2") _
                                                   , ""))
                                turno = IIf(filadt("tag1") = 4, filadt("nodo1") _
                                                , IIf(filadt("tag2") = 4, filadt("nodo2") _
                                                   , ""))
                            End If

                            ' A number already listed prints R in column A and leaves the counter
                            ' unchanged. At this level 0, the value for a null COD_RRHH, is
                            ' treated like any other number, so only the first such worker
                            ' recorded gets a sequence number.
                            If arraylist_rrhh.Contains(numero_trabajador) = False Then
                                ' A one-character name leaves the number unrecorded, so a later
                                ' row with the same number is still treated as new rather than as
                                ' a repeat.
                                If nombre.ToString.Length <> 1 Then 'no incrementamos el numero cuando el trabajador esta apuntado solo para determinar su columna
                                    arraylist_rrhh.Add(numero_trabajador)
                                End If

                                If Not filadt("tag3") = 1001 Then
                                    ' Status markers are checked in a fixed order: BAJA, then
                                    ' RESERVA, then CONFIRMADO equal to "NO DISPONIBLE". Only a
                                    ' row that matches none of them takes the next sequence
                                    ' number. Example: rows normal, baja, normal give 1, B, 2 in
                                    ' column A.
                                    If filadt("BAJA") = 1 Then 'si es una baja
                                        _hoja.Cells(ii, 1).value = "B"
                                    ElseIf filadt("RESERVA") = 1 Then 'si es una reseva
                                        _hoja.Cells(ii, 1).value = "RSV"
                                    ElseIf confirmado = "NO DISPONIBLE" Then 'si es una nd
                                        _hoja.Cells(ii, 1).value = "ND"
                                    Else
                                        contador_trabajadores = contador_trabajadores + 1
                                        _hoja.Cells(ii, 1).value = contador_trabajadores
                                    End If  'si no es baja
                                Else
                                    'trabajador libre en el arbol padre
                                    If nombre = "R" Then 'si es una baja
                                        ' For tree-built rows, a node text of exactly R prints R
                                        ' instead of a number; any other text takes the next
                                        ' sequence number.
                                        _hoja.Cells(ii, 1).value = "R"
                                    Else
                                        contador_trabajadores = contador_trabajadores + 1
                                        _hoja.Cells(ii, 1).value = contador_trabajadores
                                    End If
                                End If
                            Else
                                _hoja.Cells(ii, 1).value = "R"
                            End If


                            ' Tree-built rows leave column B empty, so their negative number
                            ' serves only the repeat check above.
                            If Not filadt("tag3") = 1001 Then
                                _hoja.Cells(ii, 2).value = numero_trabajador
                            End If
                            ' Each field goes to a fixed column that must match the row-1 headers.
                            ' This holds whether or not the date section exists.
                            _hoja.Cells(ii, 3).value = cod_rrhh
                            _hoja.Cells(ii, 4).value = ss
                            _hoja.Cells(ii, 5).value = categoria
                            _hoja.Cells(ii, 6).value = apellido
                            _hoja.Cells(ii, 7).value = nombre_1
                            _hoja.Cells(ii, 8).value = nombre
                            _hoja.Cells(ii, 9).value = zona
                            _hoja.Cells(ii, 10).value = turno
                            _hoja.Cells(ii, 11).value = puesto
                            _hoja.Cells(ii, 12).value = delegacion
                            _hoja.Cells(ii, 13).value = telefono
                            _hoja.Cells(ii, 14).value = contrato
                            _hoja.Cells(ii, 15).value = subrogado
                            _hoja.Cells(ii, 16).value = estado
                            _hoja.Cells(ii, 17).value = confirmado
                            _hoja.Cells(ii, 18).value = fecha_incorp
                            _hoja.Cells(ii, 19).value = vehiculos
                            _hoja.Cells(ii, 20).value = alojamiento
                            _hoja.Cells(ii, 21).value = especialidades
                            _hoja.Cells(ii, 22).value = observaciones
                            _hoja.Cells(ii, 23).value = ultimo_dia_proyecto
                            _hoja.Cells(ii, 24).value = listado_coincidente
                            ' The score is divided by 100000 and rounded to two decimals using
                            ' Math.Round's default banker's rounding. For example, 456789 gives
                            ' 4.57, and the midpoint 412500 (4.125) gives 4.12. A null score was
                            ' set to 0 above, so it shows 0.
                            _hoja.Cells(ii, 25).value = System.Math.Round(punt_media / 100000, 2)
                            _hoja.Cells(ii, 26).value = reserva_hotel

                            'escribir fechas de incorporacion de los trabajadores
                            columna_letras = 27
                            ' DataTable column columna lands in sheet column 27 + (columna -
                            ' columna_inicio_fechas). This is the same mapping the header labels
                            ' used, so each value sits under its own date header.
                            If ncolumnas >= columna_inicio_fechas Then
                                For columna = columna_inicio_fechas To ncolumnas
                                    Dim frange As Excel.Range = Nothing
                                    frange = _hoja.Cells(ii, columna_letras)
                                    ' A null becomes an empty string, which Excel stores as an
                                    ' empty cell. Reading Value back then returns Nothing, and the
                                    ' guard below skips colouring it.
                                    frange.Value = IIf(IsDBNull(filadt(columna)), "", filadt(columna))

                                    If Not IsNothing(frange.Value) Then
                                        ' The tests look for substrings in this order using
                                        ' case-sensitive String.Contains, so "OK" takes
                                        ' precedence. A value holding both OK and PENDIENTE turns
                                        ' green, and a lowercase "ok" gets no colour.
                                        If frange.Value.ToString.Contains("OK") Then
                                            ' ColorTranslator.ToOle converts the .NET named colour
                                            ' into the OLE colour value that the COM
                                            ' Interior.Color property accepts.
                                            frange.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.PaleGreen)
                                        ElseIf frange.Value.ToString.Contains("PENDIENTE") Then
                                            frange.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.LightPink)
                                        ElseIf frange.Value.ToString.Contains("RENOVAR") Then
                                            frange.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.PaleGoldenrod)
                                        End If
                                    End If
                                    columna_letras = columna_letras + 1
                                Next
                            End If

                            'damos estilo a las filas de trabajadores
                            With _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas))
                                ' Every worker row gets plain 13-point text, wrapping, grey
                                ' vertical inner borders and a fixed height of 39.75. Because the
                                ' height is fixed, long wrapped text is cut off visually instead
                                ' of enlarging the row.
                                .Font.Bold = False
                                .Font.Size = 13
                                .WrapText = True
                                .HorizontalAlignment = Constants.xlLeft
                                .VerticalAlignment = Excel.XlVAlign.xlVAlignBottom

                                With .Cells.Borders(XlBordersIndex.xlInsideVertical)
                                    .LineStyle = XlLineStyle.xlContinuous
                                    .Color = RGB(166, 166, 166)
                                    .Weight = XlBorderWeight.xlMedium
                                End With
                                .Rows.RowHeight = 39.75
                            End With

                            'definimos el estilo de la columna de nombre
                            Dim cel As Excel.Range = _hoja.Cells(ii, 5)
                            ' cel starts on column E and is the cell that receives the
                            ' confirmation colour. Tree-built rows keep it on E. Other rows may
                            ' bold E and H first, and then move cel to Q, the CONFIRMADO column.
                            If Not filadt("tag3") = 1001 Then
                                ' When IMPRIMIR_NEGRITA equals the text "1", the category cell E
                                ' and the name cell H are made bold.
                                If filadt("IMPRIMIR_NEGRITA") = "1" Then
                                    cel.Font.Bold = True
                                    _hoja.Cells(ii, 8).Font.Bold = True
                                End If

                                ' VISIBLE_EXCEL equal to 1 blanks the identity and contact columns
                                ' after they were written. Only A, E, I, J, Q, S, T, X, Y, Z and
                                ' the date columns are kept, so the row still shows its marker or
                                ' number, category, zone, shift and status.
                                If filadt("VISIBLE_EXCEL") = 1 Then
                                    _hoja.Cells(ii, 2).value = ""
                                    _hoja.Cells(ii, 3).value = ""
                                    _hoja.Cells(ii, 4).value = ""
                                    _hoja.Cells(ii, 6).value = ""
                                    _hoja.Cells(ii, 7).value = ""
                                    _hoja.Cells(ii, 8).value = ""
                                    _hoja.Cells(ii, 11).value = ""
                                    _hoja.Cells(ii, 12).value = ""
                                    _hoja.Cells(ii, 13).value = ""
                                    _hoja.Cells(ii, 14).value = ""
                                    _hoja.Cells(ii, 15).value = ""
                                    _hoja.Cells(ii, 16).value = ""
                                    _hoja.Cells(ii, 18).value = ""
                                    _hoja.Cells(ii, 21).value = ""
                                    _hoja.Cells(ii, 22).value = ""
                                    _hoja.Cells(ii, 23).value = ""
                                End If

                                cel = _hoja.Cells(ii, 17)
                            End If

                            ' Only these four exact texts get a fill and font colour. Any other
                            ' status, including an empty one, leaves cel with the row's default
                            ' styling.
                            If confirmado = "CONFIRMADO" Then
                                cel.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.PaleGreen)
                                cel.Font.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.DarkGreen)
                            ElseIf confirmado = "PENDIENTE" Then
                                cel.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.PaleTurquoise)
                                cel.Font.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.DodgerBlue)
                            ElseIf confirmado = "NO DISPONIBLE" Then
                                cel.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.PaleGoldenrod)
                                cel.Font.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.DarkGoldenrod)
                            ElseIf confirmado = "BAJA LISTADO" Then
                                cel.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.LightPink)
                                cel.Font.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.DarkRed)
                            End If

                            ' Only rows that passed the level test and carry a tag of 1000 or more
                            ' reach this increment.
                            ii = ii + 1
                        End If
                    End If
                End If

                'para nodo4
                If Not IsDBNull(filadt("nivel4")) Then
                    ' Level 4 has no title form. A changed nivel4 updates nodo4, and only a tag4
                    ' of 1000 or more writes a worker row, built as at level 3 except where noted
                    ' below.
                    If nodo4 <> filadt("nivel4") Then
                        nodo4 = filadt("nivel4")
                        If filadt("tag4") >= 1000 Then
                            'datos de trabajadores
                            'definimos las variables de trabajadores  
                            numero_trabajador = IIf(IsDBNull(filadt("COD_RRHH")), 0, filadt("COD_RRHH"))
                            cod_rrhh = IIf(IsDBNull(filadt("DNI")), "", filadt("DNI"))
                            ss = IIf(IsDBNull(filadt("SS")), "", filadt("SS"))
                            categoria = IIf(IsDBNull(filadt("CATEGORIA")), "", filadt("CATEGORIA"))
                            apellido = IIf(IsDBNull(filadt("APELLIDO")), "", filadt("APELLIDO"))
                            nombre_1 = IIf(IsDBNull(filadt("NOMBRE1")), "", filadt("NOMBRE1"))
                            nombre = IIf(IsDBNull(filadt("NOMBRE")), "", filadt("NOMBRE"))
                            zona = IIf(IsDBNull(filadt("ZONA")), "", filadt("ZONA"))
                            turno = IIf(IsDBNull(filadt("TURNO")), "", filadt("TURNO"))
                            puesto = IIf(IsDBNull(filadt("PUESTO")), "", filadt("PUESTO"))
                            delegacion = IIf(IsDBNull(filadt("DELEGACION")), "", filadt("DELEGACION"))
                            telefono = IIf(IsDBNull(filadt("TELEFONO")), "", filadt("TELEFONO"))
                            contrato = IIf(IsDBNull(filadt("CONTRATO")), 0, filadt("CONTRATO"))
                            subrogado = IIf(IsDBNull(filadt("SUBROGADO")), 0, filadt("SUBROGADO"))
                            estado = IIf(IsDBNull(filadt("ESTADO")), "", filadt("ESTADO"))
                            confirmado = IIf(IsDBNull(filadt("CONFIRMADO")), "", filadt("CONFIRMADO"))
                            fecha_incorp = IIf(IsDBNull(filadt("FECHA_INCORP")), "", filadt("FECHA_INCORP"))
                            vehiculos = IIf(IsDBNull(filadt("VEHICULOS")), "", filadt("VEHICULOS"))
                            alojamiento = IIf(IsDBNull(filadt("ALOJAMIENTO")), "", filadt("ALOJAMIENTO"))
                            especialidades = IIf(IsDBNull(filadt("ESPECIALIDAD")), "", filadt("ESPECIALIDAD"))
                            observaciones = IIf(IsDBNull(filadt("OBSERVACIONES")), "", filadt("OBSERVACIONES"))
                            ultimo_dia_proyecto = IIf(IsDBNull(filadt("ULTIMO_DIA_PROYECTO")), "", filadt("ULTIMO_DIA_PROYECTO"))
                            listado_coincidente = IIf(IsDBNull(filadt("LISTADO_COINCIDENTE")), "", filadt("LISTADO_COINCIDENTE"))
                            punt_media = IIf(IsDBNull(filadt("PUNT_MEDIA")), 0, filadt("PUNT_MEDIA"))
                            reserva_hotel = IIf(IsDBNull(filadt("RESERVA_HOTEL")), "", filadt("RESERVA_HOTEL"))

                            'escribimos y damos formato a la fila de trabajador            
                            If filadt("tag4") = 1001 Then
                                'trabajador libre en el arbol padre
                                nombre = filadt("nodo4")
                                ' Tree-built rows at this level take a negative number from nivel4
                                ' and look up category and shift across levels 1 to 3, starting
                                ' with level 1. zona keeps the value read from the ZONA field.
                                numero_trabajador = "-" & filadt("nivel4")
                                categoria = IIf(filadt("tag1") = 3, filadt("nodo1") _
                                                , IIf(filadt("tag2") = 3, filadt("nodo2") _
                                                      , IIf(filadt("tag3") = 3, filadt("nodo3") _
                                                         , "")))
                                turno = IIf(filadt("tag1") = 4, filadt("nodo1") _
                                                , IIf(filadt("tag2") = 4, filadt("nodo2") _
                                                      , IIf(filadt("tag3") = 4, filadt("nodo3") _
                                                         , "")))
                            End If

                            ' Unlike level 3, a number of 0 (null COD_RRHH) is never recorded or
                            ' numbered here and always prints R in column A.
                            If arraylist_rrhh.Contains(numero_trabajador) = False And numero_trabajador <> 0 Then
                                If nombre.ToString.Length <> 1 Then 'no incrementamos el numero cuando el trabajador esta apuntado solo para determinar su columna
                                    arraylist_rrhh.Add(numero_trabajador)
                                End If

                                If Not filadt("tag4") = 1001 Then
                                    If filadt("BAJA") = 1 Then 'si es una baja
                                        _hoja.Cells(ii, 1).value = "B"
                                    ElseIf filadt("RESERVA") = 1 Then 'si es una reseva
                                        _hoja.Cells(ii, 1).value = "RSV"
                                    ElseIf confirmado = "NO DISPONIBLE" Then 'si es una nd
                                        _hoja.Cells(ii, 1).value = "ND"
                                    Else
                                        contador_trabajadores = contador_trabajadores + 1
                                        _hoja.Cells(ii, 1).value = contador_trabajadores
                                    End If  'si no es baja
                                Else
                                    'trabajador libre en el arbol padre
                                    If nombre = "R" Then 'si es una baja
                                        _hoja.Cells(ii, 1).value = "R"
                                    Else
                                        contador_trabajadores = contador_trabajadores + 1
                                        _hoja.Cells(ii, 1).value = contador_trabajadores
                                    End If
                                End If
                            Else
                                _hoja.Cells(ii, 1).value = "R"
                            End If


                            ' The single-line If leaves column B empty for tree-built rows, as at
                            ' level 3.
                            If Not filadt("tag4") = 1001 Then _hoja.Cells(ii, 2).value = numero_trabajador
                            _hoja.Cells(ii, 3).value = cod_rrhh
                            _hoja.Cells(ii, 4).value = ss
                            _hoja.Cells(ii, 5).value = categoria
                            _hoja.Cells(ii, 6).value = apellido
                            _hoja.Cells(ii, 7).value = nombre_1
                            _hoja.Cells(ii, 8).value = nombre
                            _hoja.Cells(ii, 9).value = zona
                            _hoja.Cells(ii, 10).value = turno
                            _hoja.Cells(ii, 11).value = puesto
                            _hoja.Cells(ii, 12).value = delegacion
                            _hoja.Cells(ii, 13).value = telefono
                            _hoja.Cells(ii, 14).value = contrato
                            _hoja.Cells(ii, 15).value = subrogado
                            _hoja.Cells(ii, 16).value = estado
                            _hoja.Cells(ii, 17).value = confirmado
                            _hoja.Cells(ii, 18).value = fecha_incorp
                            _hoja.Cells(ii, 19).value = vehiculos
                            _hoja.Cells(ii, 20).value = alojamiento
                            _hoja.Cells(ii, 21).value = especialidades
                            _hoja.Cells(ii, 22).value = observaciones
                            _hoja.Cells(ii, 23).value = ultimo_dia_proyecto
                            _hoja.Cells(ii, 24).value = listado_coincidente
                            _hoja.Cells(ii, 25).value = System.Math.Round(punt_media / 100000, 2)
                            _hoja.Cells(ii, 26).value = reserva_hotel

                            'escribir fechas de incorporacion de los trabajadores
                            columna_letras = 27
                            ' Date values are copied and tested for OK and RENOVAR using the same
                            ' sheet column mapping, starting from column 27.
                            If ncolumnas >= columna_inicio_fechas Then
                                For columna = columna_inicio_fechas To ncolumnas
                                    Dim frange As Excel.Range = Nothing
                                    frange = _hoja.Cells(ii, columna_letras)
                                    frange.Value = IIf(IsDBNull(filadt(columna)), "", filadt(columna))

                                    If Not IsNothing(frange.Value) Then
                                        If frange.Value.ToString.Contains("OK") Then
                                            frange.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.PaleGreen)
                                        ElseIf frange.Value.ToString.Contains("PENDIENTE") Then
                                        ElseIf frange.Value.ToString.Contains("RENOVAR") Then
                                            frange.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.PaleGoldenrod)
                                        End If
                                    End If

                                    columna_letras = columna_letras + 1
                                Next
                            End If

                            'damos estilo a las filas de trabajadores
                            With _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas))
                                .Font.Bold = False
                                .Font.Size = 13
                                .WrapText = True
                                .HorizontalAlignment = Constants.xlLeft
                                .VerticalAlignment = Excel.XlVAlign.xlVAlignBottom

                                With .Cells.Borders(XlBordersIndex.xlInsideVertical)
                                    .LineStyle = XlLineStyle.xlContinuous
                                    .Color = RGB(166, 166, 166)
                                    .Weight = XlBorderWeight.xlMedium
                                End With
                                .Rows.RowHeight = 39.75
                            End With

                            'definimos el estilo de la columna de nombre
                            Dim cel As Excel.Range = _hoja.Cells(ii, 5)
                            ' For rows not built from the tree, bold, blanking and the move of cel
                            ' to Q follow the level 3 rules.
                            If Not filadt("tag4") = 1001 Then
                                If filadt("IMPRIMIR_NEGRITA") = "1" Then
                                    cel.Font.Bold = True
                                    _hoja.Cells(ii, 8).Font.Bold = True
                                End If

                                If filadt("VISIBLE_EXCEL") = 1 Then
                                    _hoja.Cells(ii, 2).value = ""
                                    _hoja.Cells(ii, 3).value = ""
                                    _hoja.Cells(ii, 4).value = ""
                                    _hoja.Cells(ii, 6).value = ""
                                    _hoja.Cells(ii, 7).value = ""
                                    _hoja.Cells(ii, 8).value = ""
                                    _hoja.Cells(ii, 11).value = ""
                                    _hoja.Cells(ii, 12).value = ""
                                    _hoja.Cells(ii, 13).value = ""
                                    _hoja.Cells(ii, 14).value = ""
                                    _hoja.Cells(ii, 15).value = ""
                                    _hoja.Cells(ii, 16).value = ""
                                    _hoja.Cells(ii, 18).value = ""
                                    _hoja.Cells(ii, 21).value = ""
                                    _hoja.Cells(ii, 22).value = ""
                                    _hoja.Cells(ii, 23).value = ""
                                End If

                                cel = _hoja.Cells(ii, 17)
                            End If

                            If confirmado = "CONFIRMADO" Then
                                cel.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.PaleGreen)
                                cel.Font.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.DarkGreen)
                            ElseIf confirmado = "PENDIENTE" Then
                                cel.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.PaleTurquoise)
                                cel.Font.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.DodgerBlue)
                            ElseIf confirmado = "NO DISPONIBLE" Then
                                cel.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.PaleGoldenrod)
                                cel.Font.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.DarkGoldenrod)
                            ElseIf confirmado = "BAJA LISTADO" Then
                                cel.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.LightPink)
                                cel.Font.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.DarkRed)
                            End If
                            ' Advancing ii here lets level 5 of the same DataRow write its own row
                            ' underneath.
                            ii = ii + 1
                        End If
                    End If

                    'para nodo5
                    If Not IsDBNull(filadt("nivel5")) Then
                        ' Level 5 sits inside the nivel4 check, so a DataRow with a null nivel4
                        ' never writes a level-5 row, even when nivel5 has a value.
                        If nodo5 <> filadt("nivel5") Then
                            nodo5 = filadt("nivel5")

                            ' As at level 4, only tags of 1000 and above produce a row; any other
                            ' tag just updates nodo5.
                            If filadt("tag5") >= 1000 Then
                                'datos de trabajadores
                                'definimos las variables de trabajadores  
                                numero_trabajador = IIf(IsDBNull(filadt("COD_RRHH")), 0, filadt("COD_RRHH"))
                                cod_rrhh = IIf(IsDBNull(filadt("DNI")), "", filadt("DNI"))
                                ss = IIf(IsDBNull(filadt("SS")), "", filadt("SS"))
                                categoria = IIf(IsDBNull(filadt("CATEGORIA")), "", filadt("CATEGORIA"))
                                apellido = IIf(IsDBNull(filadt("APELLIDO")), "", filadt("APELLIDO"))
                                nombre_1 = IIf(IsDBNull(filadt("NOMBRE1")), "", filadt("NOMBRE1"))
                                nombre = IIf(IsDBNull(filadt("NOMBRE")), "", filadt("NOMBRE"))
                                zona = IIf(IsDBNull(filadt("ZONA")), "", filadt("ZONA"))
                                turno = IIf(IsDBNull(filadt("TURNO")), "", filadt("TURNO"))
                                puesto = IIf(IsDBNull(filadt("PUESTO")), "", filadt("PUESTO"))
                                delegacion = IIf(IsDBNull(filadt("DELEGACION")), "", filadt("DELEGACION"))
                                telefono = IIf(IsDBNull(filadt("TELEFONO")), "", filadt("TELEFONO"))
                                contrato = IIf(IsDBNull(filadt("CONTRATO")), 0, filadt("CONTRATO"))
                                subrogado = IIf(IsDBNull(filadt("SUBROGADO")), 0, filadt("SUBROGADO"))
                                estado = IIf(IsDBNull(filadt("ESTADO")), "", filadt("ESTADO"))
                                confirmado = IIf(IsDBNull(filadt("CONFIRMADO")), "", filadt("CONFIRMADO"))
                                fecha_incorp = IIf(IsDBNull(filadt("FECHA_INCORP")), "", filadt("FECHA_INCORP"))
                                vehiculos = IIf(IsDBNull(filadt("VEHICULOS")), "", filadt("VEHICULOS"))
                                alojamiento = IIf(IsDBNull(filadt("ALOJAMIENTO")), "", filadt("ALOJAMIENTO"))
                                especialidades = IIf(IsDBNull(filadt("ESPECIALIDAD")), "", filadt("ESPECIALIDAD"))
                                observaciones = IIf(IsDBNull(filadt("OBSERVACIONES")), "", filadt("OBSERVACIONES"))
                                ultimo_dia_proyecto = IIf(IsDBNull(filadt("ULTIMO_DIA_PROYECTO")), "", filadt("ULTIMO_DIA_PROYECTO"))
                                listado_coincidente = IIf(IsDBNull(filadt("LISTADO_COINCIDENTE")), "", filadt("LISTADO_COINCIDENTE"))
                                punt_media = IIf(IsDBNull(filadt("PUNT_MEDIA")), 0, filadt("PUNT_MEDIA"))
                                reserva_hotel = IIf(IsDBNull(filadt("RESERVA_HOTEL")), "", filadt("RESERVA_HOTEL"))

                                'escribimos y damos formato a la fila de trabajador            
                                If filadt("tag5") = 1001 Then
                                    'trabajador libre en el arbol padre
                                    nombre = filadt("nodo5")
                                    ' Tree-built level-5 rows take their negative number from
                                    ' nivel5. They search levels 1 to 4, starting with level 1,
                                    ' for category (tag 3), zone (tag 2) and shift (tag 4).
                                    ' Example: tag1 5, tag2 2, tag3 4 and tag4 3 give zona nodo2,
                                    ' turno nodo3 and categoria nodo4.
                                    numero_trabajador = "-" & filadt("nivel5")
                                    categoria = IIf(filadt("tag1") = 3, filadt("nodo1") _
                                                    , IIf(filadt("tag2") = 3, filadt("nodo2") _
                                                          , IIf(filadt("tag3") = 3, filadt("nodo3") _
                                                            , IIf(filadt("tag4") = 3, filadt("nodo4") _
                                                             , ""))))
                                    zona = IIf(filadt("tag1") = 2, filadt("nodo1") _
                                                    , IIf(filadt("tag2") = 2, filadt("nodo2") _
                                                          , IIf(filadt("tag3") = 2, filadt("nodo3") _
                                                            , IIf(filadt("tag4") = 2, filadt("nodo4") _
                                                             , ""))))
                                    turno = IIf(filadt("tag1") = 4, filadt("nodo1") _
                                                    , IIf(filadt("tag2") = 4, filadt("nodo2") _
                                                          , IIf(filadt("tag3") = 4, filadt("nodo3") _
                                                            , IIf(filadt("tag4") = 4, filadt("nodo4") _
                                                             , ""))))
                                End If

                                ' The same repeat and zero rules as at level 4 apply: 0 or an
                                ' already listed number prints R.
                                If arraylist_rrhh.Contains(numero_trabajador) = False And numero_trabajador <> 0 Then
                                    If nombre.ToString.Length <> 1 Then 'no incrementamos el numero cuando el trabajador esta apuntado solo para determinar su columna
                                        arraylist_rrhh.Add(numero_trabajador)
                                    End If

                                    If Not filadt("tag5") = 1001 Then
                                        If filadt("BAJA") = 1 Then 'si es una baja
                                            _hoja.Cells(ii, 1).value = "B"
                                        ElseIf filadt("RESERVA") = 1 Then 'si es una reseva
                                            _hoja.Cells(ii, 1).value = "RSV"
                                        ElseIf confirmado = "NO DISPONIBLE" Then 'si es una nd
                                            _hoja.Cells(ii, 1).value = "ND"
                                        Else
                                            contador_trabajadores = contador_trabajadores + 1
                                            _hoja.Cells(ii, 1).value = contador_trabajadores
                                        End If  'si no es baja
                                    Else
                                        'trabajador libre en el arbol padre
                                        If nombre = "R" Then 'si es una baja
                                            _hoja.Cells(ii, 1).value = "R"
                                        Else
                                            contador_trabajadores = contador_trabajadores + 1
                                            _hoja.Cells(ii, 1).value = contador_trabajadores
                                        End If
                                    End If
                                Else
                                    _hoja.Cells(ii, 1).value = "R"
                                End If

                                If Not filadt("tag5") = 1001 Then _hoja.Cells(ii, 2).value = numero_trabajador
                                _hoja.Cells(ii, 3).value = cod_rrhh
                                _hoja.Cells(ii, 4).value = ss
                                _hoja.Cells(ii, 5).value = categoria
                                _hoja.Cells(ii, 6).value = apellido
                                _hoja.Cells(ii, 7).value = nombre_1
                                _hoja.Cells(ii, 8).value = nombre
                                _hoja.Cells(ii, 9).value = zona
                                _hoja.Cells(ii, 10).value = turno
                                _hoja.Cells(ii, 11).value = puesto
                                _hoja.Cells(ii, 12).value = delegacion
                                _hoja.Cells(ii, 13).value = telefono
                                _hoja.Cells(ii, 14).value = contrato
                                _hoja.Cells(ii, 15).value = subrogado
                                _hoja.Cells(ii, 16).value = estado
                                _hoja.Cells(ii, 17).value = confirmado
                                _hoja.Cells(ii, 18).value = fecha_incorp
                                _hoja.Cells(ii, 19).value = vehiculos
                                _hoja.Cells(ii, 20).value = alojamiento
                                _hoja.Cells(ii, 21).value = especialidades
                                _hoja.Cells(ii, 22).value = observaciones
                                _hoja.Cells(ii, 23).value = ultimo_dia_proyecto
                                _hoja.Cells(ii, 24).value = listado_coincidente
                                _hoja.Cells(ii, 25).value = System.Math.Round(punt_media / 100000, 2)
                                _hoja.Cells(ii, 26).value = reserva_hotel

                                'escribir fechas de incorporacion de los trabajadores
                                columna_letras = 27
                                If ncolumnas >= columna_inicio_fechas Then
                                    For columna = columna_inicio_fechas To ncolumnas
                                        Dim frange As Excel.Range = Nothing
                                        frange = _hoja.Cells(ii, columna_letras)
                                        frange.Value = IIf(IsDBNull(filadt(columna)), "", filadt(columna))

                                        If Not IsNothing(frange.Value) Then
                                            If frange.Value.ToString.Contains("OK") Then
                                                frange.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.PaleGreen)
                                            ElseIf frange.Value.ToString.Contains("PENDIENTE") Then
                                                frange.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.LightPink)
                                            ElseIf frange.Value.ToString.Contains("RENOVAR") Then
                                                frange.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.PaleGoldenrod)
                                            End If
                                        End If
                                        columna_letras = columna_letras + 1
                                    Next
                                End If

                                'damos estilo a las filas de trabajadores
                                With _hoja.Range(_hoja.Cells(ii, "A"), _hoja.Cells(ii, poscolumnas))
                                    .Font.Bold = False
                                    .Font.Size = 13
                                    .WrapText = True
                                    .HorizontalAlignment = Constants.xlLeft
                                    .VerticalAlignment = Excel.XlVAlign.xlVAlignBottom

                                    With .Cells.Borders(XlBordersIndex.xlInsideVertical)
                                        .LineStyle = XlLineStyle.xlContinuous
                                        .Color = RGB(166, 166, 166)
                                        .Weight = XlBorderWeight.xlMedium
                                    End With
                                    .Rows.RowHeight = 39.75
                                End With

                                'definimos el estilo de la columna de nombre
                                Dim cel As Excel.Range = _hoja.Cells(ii, 5)
                                If Not filadt("tag5") = 1001 Then
                                    If filadt("IMPRIMIR_NEGRITA") = "1" Then
                                        cel.Font.Bold = True
                                        _hoja.Cells(ii, 8).Font.Bold = True
                                    End If

                                    If filadt("VISIBLE_EXCEL") = 1 Then
                                        _hoja.Cells(ii, 2).value = ""
                                        _hoja.Cells(ii, 3).value = ""
                                        _hoja.Cells(ii, 4).value = ""
                                        _hoja.Cells(ii, 6).value = ""
                                        _hoja.Cells(ii, 7).value = ""
                                        _hoja.Cells(ii, 8).value = ""
                                        _hoja.Cells(ii, 11).value = ""
                                        _hoja.Cells(ii, 12).value = ""
                                        _hoja.Cells(ii, 13).value = ""
                                        _hoja.Cells(ii, 14).value = ""
                                        _hoja.Cells(ii, 15).value = ""
                                        _hoja.Cells(ii, 16).value = ""
                                        _hoja.Cells(ii, 18).value = ""
                                        _hoja.Cells(ii, 21).value = ""
                                        _hoja.Cells(ii, 22).value = ""
                                        _hoja.Cells(ii, 23).value = ""
                                    End If

                                    cel = _hoja.Cells(ii, 17)
                                End If


                                If confirmado = "CONFIRMADO" Then
                                    cel.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.PaleGreen)
                                    cel.Font.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.DarkGreen)
                                ElseIf confirmado = "PENDIENTE" Then
                                    cel.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.PaleTurquoise)
                                    cel.Font.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.DodgerBlue)
                                ElseIf confirmado = "NO DISPONIBLE" Then
                                    cel.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.PaleGoldenrod)
                                    cel.Font.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.DarkGoldenrod)
                                ElseIf confirmado = "BAJA LISTADO" Then
                                    cel.Interior.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.LightPink)
                                    cel.Font.Color = Drawing.ColorTranslator.ToOle(Drawing.Color.DarkRed)
                                End If
                                ' This is the last write for the DataRow. The next DataRow starts
                                ' again at level 1, with the trackers still holding this row's
                                ' ids.
                                ii = ii + 1
                            End If
                        End If
                    End If
                End If


            Next

            'calcular ultima fila 100000
            idultimafila = _hoja.Range("A100000").End(XlDirection.xlUp).Row

            'definir fin listado
            'Ocultamos i/o mostramos columnas
            _hoja.Range("C:D").Columns.Hidden = True
            ' These lines hide DNI and SS (C:D), APELLIDO and NOMBRE1 (F:G), TELEFONO (M), and
            ' FECHA INCORP with VEHICULOS (R:S). The values stay in the cells and show again if
            ' the columns are unhidden.
            _hoja.Range("F:G").Columns.Hidden = True
            _hoja.Range("M:M").Columns.Hidden = True

            _hoja.Range("M:M").Columns.Hidden = True

            _hoja.Range("R:S").Columns.Hidden = True
            ' The listing sheet is renamed to "LP " followed by the current day, month and year in
            ' dd-MM-yyyy form, so two runs on the same day produce the same sheet name.
            Dim nombre_hoja As String = "LP " + Format(Now(), "dd-MM-yyyy")
            _hoja.Name = nombre_hoja


            'definimos el texto para saber si pintar fila de nombre de columnas o no
            _hoja_resumen.Activate()
            ' Same FilterMode guard as on the listing sheet: ShowAllData is called only when a
            ' filter is active on RESUMEN.
            If _hoja_resumen.FilterMode Then _hoja_resumen.ShowAllData()
            ' toca_color decides whether the current summary row keeps its values and gets a row
            ' total. totales flags that the row just written closes a turn block, which triggers
            ' that block's formatting.
            Dim toca_color As Boolean = True
            Dim totales As Boolean = False


            'recorremos el datatable de subcapitulos
            Dim dt_resumen_subcapitulos As DataTable = excelresumen_subcapitulos.Tables(0)
            ' The first section's title goes in row 5, merged from column B across one column per
            ' DataTable column plus the TOTALES column. With 6 columns it spans B (2) to H (8).
            _hoja_resumen.Cells(5, 2).value = "RESUMEN PERSONAL POR ÁREA Y POR TURNO"
            Dim tit_resumen As Excel.Range = _hoja_resumen.Cells(5, 2)
            Dim tit_resumen_b As Excel.Range = _hoja_resumen.Cells(5, 2 + dt_resumen_subcapitulos.Columns.Count)

            Dim range1 As Excel.Range = _hoja_resumen.Range(tit_resumen, tit_resumen_b)
            With range1
                .Font.Bold = True
                .Font.Size = 18
                .Merge()
                .HorizontalAlignment = XlHAlign.xlHAlignCenter
                .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                ' BorderAround2 given only a weight draws a thin outline around the merged title.
                .Cells.BorderAround2(, XlBorderWeight.xlThin)
            End With


            'definimos filas y columnas del exceel
            Dim fila_excel As Integer = 7
            ' Summary cursors: columna_excel is the fixed first column B. fila_excel2 is the row
            ' for the next header and starts at 7. fila_excel_tot_head is the row for the next
            ' data row and starts one below the header, at 8. columna_excel2 moves across the
            ' columns while writing.
            Dim columna_excel As Integer = 2
            Dim fila_excel2 As Integer = fila_excel
            Dim columna_excel2 As Integer = columna_excel
            Dim fila_excel_tot_head As Integer = fila_excel + 1
            Dim columna_excel_tot_head As Integer = columna_excel

            'recorremos un primer datatable que contiene todos los datos para guardarlo en un hashtable y asi poder ordenarlo
            Dim ArTable As New List(Of Hashtable)
            ' Each row is copied into a Hashtable keyed by column name. Hashtable enumeration
            ' order is unrelated to column order, so the later loops place each value by matching
            ' its key against the DataTable column names instead of relying on key order.
            For Each filadt In dt_resumen_subcapitulos.Rows
                Dim ht As New Hashtable
                For cc = 0 To dt_resumen_subcapitulos.Columns.Count - 1
                    ht.Add(dt_resumen_subcapitulos.Columns(cc).ColumnName, filadt(cc))
                Next
                ArTable.Add(ht)
            Next

            Dim cellRange As Excel.Range
            Dim primera As Excel.Range
            Dim segunda As Excel.Range
            ' fila_excel_guarda is the header row of the turn block being built and is the top
            ' edge of its formatted range. After each block's totals row it moves to the next
            ' header row.
            Dim fila_excel_guarda As Integer = 7
            ' fila_excel_tur1 is the bottom edge of the block's formatted range; it is set to the
            ' totals row when a row with a null AREA is written.
            Dim fila_excel_tur1 As Integer = -1
            ' valor_nodo keeps the last TURNO text seen. Because it starts empty, the first
            ' non-null TURNO opens a new block.
            Dim valor_nodo As String = ""

            For Each hashn In ArTable
                Dim hash2 As New Hashtable
                hash2 = hashn

                'hemos cambiado de bloque escribiremos su cabecera
                Dim cambio_bloque As Boolean = False
                ' A non-null TURNO that differs from the previous one starts a new block, and the
                ' key loop exits as soon as that change is found. A null TURNO never starts a
                ' block.
                For Each item As DictionaryEntry In hash2
                    If Not IsDBNull(item.Value) Then
                        If item.Key = "TURNO" Then
                            Dim nombretalla As String = CStr(item.Value)
                            If nombretalla <> valor_nodo Then
                                cambio_bloque = True
                                ' fila_excel_tot_head - 1 is the last data row written so far. It
                                ' serves as a provisional bottom edge until the AREA-null row
                                ' replaces it.
                                fila_excel_tur1 = fila_excel_tot_head - 1
                                valor_nodo = nombretalla
                                Exit For
                            End If
                        End If
                    End If
                Next

                ' The header row lists the DataTable column names from B onward and ends with
                ' TOTALES, whose column then holds each row's sum; data starts on the next row.
                ' Example: 6 columns put the names in B to G and TOTALES in H.
                If cambio_bloque Then
                    columna_excel2 = columna_excel
                    For c = 0 To dt_resumen_subcapitulos.Columns.Count - 1
                        _hoja_resumen.Cells(fila_excel2, columna_excel2).value = dt_resumen_subcapitulos.Columns(c).ColumnName 'nombre columna
                        columna_excel2 = columna_excel2 + 1
                    Next

                    _hoja_resumen.Cells(fila_excel2, columna_excel2).value = "TOTALES"
                    fila_excel_tot_head = fila_excel2 + 1

                End If


                columna_excel2 = columna_excel
                ' Null values decide the row's role. A null TURNO discards the row and stops the
                ' loop, possibly before other keys were written. A null AREA writes TOTALES in
                ' column C and marks the row as the block's totals row. Non-null values go to
                ' column 2 + their column index.
                For Each item2 As DictionaryEntry In hash2
                    If IsDBNull(item2.Value) Then
                        If item2.Key = "TURNO" Then
                            toca_color = False
                            Exit For
                        ElseIf item2.Key = "AREA" Then
                            _hoja_resumen.Cells(fila_excel_tot_head, columna_excel2 + 1).value = "TOTALES"
                            toca_color = True
                            totales = True
                            fila_excel_tur1 = fila_excel_tot_head
                        End If
                    Else
                        For i2 = 0 To dt_resumen_subcapitulos.Columns.Count - 1
                            If item2.Key = dt_resumen_subcapitulos.Columns(i2).ColumnName Then
                                _hoja_resumen.Cells(fila_excel_tot_head, columna_excel2 + i2).value = item2.Value
                            End If
                        Next
                        toca_color = True
                    End If

                Next
                ' WorksheetFunction.Sum over the row from B to the TOTALES column adds the numeric
                ' cells and ignores text such as turn and area names. The TOTALES cell is still
                ' empty when summed. Example: a row holding dia, X, 3 and 4 gets 7.
                If toca_color Then

                    primera = _hoja_resumen.Cells(fila_excel_tot_head, columna_excel2)
                    segunda = _hoja_resumen.Cells(fila_excel_tot_head, columna_excel2 + dt_resumen_subcapitulos.Columns.Count)
                    cellRange = _hoja_resumen.Range(primera, segunda)
                    'sumar el total de los clientes
                    _hoja_resumen.Cells(fila_excel_tot_head, columna_excel2 + dt_resumen_subcapitulos.Columns.Count).value = app.Application.WorksheetFunction.Sum(cellRange)
                    'pasar linea
                    fila_excel_tot_head = fila_excel_tot_head + 1
                    ' After a summed row the data cursor moves down one row, and the next header
                    ' row is placed two blank rows below that. So a block whose totals row is row
                    ' 11 has its successor's header on row 14.
                    fila_excel2 = fila_excel_tot_head + 2
                Else
                    ' A row with a null TURNO is wiped with ClearContents and the cursor does not
                    ' move, so the next row is written over the same line.
                    _hoja_resumen.Range(fila_excel_tot_head & ":" & fila_excel_tot_head).ClearContents()
                End If


                ' On a totals row the whole block is formatted: from its header row to the totals
                ' row, and from B to the TOTALES column. It gets bold, centred 11-point text, a
                ' thin outline and thin inner grid lines.
                If totales Then

                    tit_resumen = _hoja_resumen.Cells(fila_excel_guarda, 2)
                    tit_resumen_b = _hoja_resumen.Cells(fila_excel_tur1, 2 + dt_resumen_subcapitulos.Columns.Count)
                    range1 = _hoja_resumen.Range(tit_resumen, tit_resumen_b)

                    With range1
                        .Font.Bold = True
                        .Font.Size = 11
                        .WrapText = True
                        .HorizontalAlignment = XlHAlign.xlHAlignCenter
                        .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        .Cells.BorderAround2(, XlBorderWeight.xlThin)
                        .Cells.Borders(XlBordersIndex.xlInsideVertical).LineStyle = XlLineStyle.xlContinuous
                        .Cells.Borders(XlBordersIndex.xlInsideVertical).Weight = XlBorderWeight.xlThin
                        .Cells.Borders(XlBordersIndex.xlInsideHorizontal).LineStyle = XlLineStyle.xlContinuous
                        .Cells.Borders(XlBordersIndex.xlInsideHorizontal).Weight = XlBorderWeight.xlThin
                    End With

                    ' The block's fill depends on the text in column B of its first data row.
                    ' "dia" gives a light green, "noche" gives a light blue, and anything else
                    ' keeps the default fill.
                    If (_hoja_resumen.Cells(fila_excel_guarda + 1, 2).value = "dia") Then
                        range1.Cells.Interior.Color = RGB(198, 224, 180)
                    ElseIf (_hoja_resumen.Cells(fila_excel_guarda + 1, 2).value = "noche") Then
                        range1.Cells.Interior.Color = RGB(180, 198, 231)
                    End If


                    ' Column B is merged from the first data row down to the totals row. Excel
                    ' keeps only the top value, so the turn name appears once per block, and with
                    ' alerts off no confirmation is shown.
                    tit_resumen = _hoja_resumen.Cells(fila_excel_guarda + 1, 2)
                    tit_resumen_b = _hoja_resumen.Cells(fila_excel_tur1, 2)
                    range1 = _hoja_resumen.Range(tit_resumen, tit_resumen_b)

                    With range1
                        .Merge()
                    End With

                    ' The data body is reset to plain text on white: columns C to count + 1, rows
                    ' from the first data row to the row above the totals. The header, totals row,
                    ' column B and TOTALES column stay coloured. Example: 6 columns whiten C to G
                    ' and leave H.
                    tit_resumen = _hoja_resumen.Cells(fila_excel_guarda + 1, 3)
                    tit_resumen_b = _hoja_resumen.Cells(fila_excel_tur1 - 1, 3 + dt_resumen_subcapitulos.Columns.Count - 2)
                    range1 = _hoja_resumen.Range(tit_resumen, tit_resumen_b)

                    With range1
                        .Font.Bold = False
                        .Cells.Interior.Color = RGB(255, 255, 255)
                    End With

                    totales = False
                    ' fila_excel2 already points two rows below this block, where the next header
                    ' will go, so it becomes the top edge of the next formatted range.
                    fila_excel_guarda = fila_excel2

                End If
            Next

            ' Columns A to AA of the summary sheet get one common width, and the later sections
            ' use these same columns.
            range1 = _hoja_resumen.Range("A:AA")
            With range1
                .Cells.ColumnWidth = 16.57
            End With


            'recorremos el datatable de subcapitulos
            Dim dt_resumen_subcapitulos_totales As DataTable = excelresumen_subcapitulos_totales.Tables(0)
            ' The second section starts on fila_excel2, two blank rows below the first section.
            ' Its title is merged from B across the DataTable columns plus the TOTALES column.
            _hoja_resumen.Cells(fila_excel2, 2).value = "RESUMEN PERSONAL POR AREA SUMANDO LOS TURNOS"
            tit_resumen = _hoja_resumen.Cells(fila_excel2, 2)
            tit_resumen_b = _hoja_resumen.Cells(fila_excel2, 2 + dt_resumen_subcapitulos_totales.Columns.Count)

            range1 = _hoja_resumen.Range(tit_resumen, tit_resumen_b)
            With range1
                .Font.Bold = True
                .Font.Size = 18
                .Merge()
                .HorizontalAlignment = XlHAlign.xlHAlignCenter
                .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                .Cells.BorderAround2(, XlBorderWeight.xlThin)
            End With

            'incrementamos el cursor el equivalente a x2 sitio
            fila_excel2 = fila_excel2 + 2

            'recorremos un primer datatable que contiene todos los datos para guardarlo en un hashtable y asi poder ordenarlo
            Dim ArTable_totales As New List(Of Hashtable)
            ' Rows are copied into Hashtables as in the first section and placed by key lookup, so
            ' each value's sheet column still follows its column position in the table.
            For Each filadt In dt_resumen_subcapitulos_totales.Rows
                Dim ht As New Hashtable
                For c = 0 To dt_resumen_subcapitulos_totales.Columns.Count - 1
                    ht.Add(dt_resumen_subcapitulos_totales.Columns(c).ColumnName, filadt(c))
                Next
                ArTable_totales.Add(ht)
            Next

            valor_nodo = ""
            ' firstime makes the header appear once, on the row two below the title. Every later
            ' row goes one line lower, and this section has no block splitting.
            Dim firstime As Boolean = True
            For Each hashn In ArTable_totales
                Dim hash2 As New Hashtable
                hash2 = hashn

                'se crea la cabecera solo la primera vez
                If firstime Then
                    columna_excel2 = columna_excel
                    For c = 0 To dt_resumen_subcapitulos_totales.Columns.Count - 1
                        _hoja_resumen.Cells(fila_excel2, columna_excel2).value = dt_resumen_subcapitulos_totales.Columns(c).ColumnName 'nombre columna
                        columna_excel2 = columna_excel2 + 1
                    Next

                    _hoja_resumen.Cells(fila_excel2, columna_excel2).value = "TOTALES"
                    fila_excel_tot_head = fila_excel2 + 1
                    firstime = False
                End If


                columna_excel2 = columna_excel
                ' toca_color is always True in this section, so every row is kept and summed,
                ' including one with a null TURNO.
                toca_color = True
                For Each item2 As DictionaryEntry In hash2
                    If IsDBNull(item2.Value) Then
                        If item2.Key = "TURNO" Then
                            ' A null TURNO labels the row TOTALES in column B, which Sum then
                            ' skips as text.
                            _hoja_resumen.Cells(fila_excel_tot_head, columna_excel2).value = "TOTALES"
                        End If
                    Else
                        For c = 0 To dt_resumen_subcapitulos_totales.Columns.Count - 1
                            If item2.Key = dt_resumen_subcapitulos_totales.Columns(c).ColumnName Then
                                _hoja_resumen.Cells(fila_excel_tot_head, columna_excel2 + c).value = item2.Value
                            End If
                        Next
                    End If
                Next
                If toca_color Then

                    primera = _hoja_resumen.Cells(fila_excel_tot_head, columna_excel2)
                    segunda = _hoja_resumen.Cells(fila_excel_tot_head, columna_excel2 + dt_resumen_subcapitulos_totales.Columns.Count)
                    cellRange = _hoja_resumen.Range(primera, segunda)
                    'sumar el total de los clientes
                    _hoja_resumen.Cells(fila_excel_tot_head, columna_excel2 + dt_resumen_subcapitulos_totales.Columns.Count).value = app.Application.WorksheetFunction.Sum(cellRange)
                    'pasar linea
                    fila_excel_tot_head = fila_excel_tot_head + 1
                End If
            Next

            'pintamos la totalizacion
            tit_resumen = _hoja_resumen.Cells(fila_excel2, 2)
            ' The formatting ranges below rely on fila_excel_tot_head having been moved by this
            ' section's loop. With an empty table it still holds the next free row of the first
            ' section.
            tit_resumen_b = _hoja_resumen.Cells(fila_excel_tot_head - 1, 2 + dt_resumen_subcapitulos_totales.Columns.Count)
            range1 = _hoja_resumen.Range(tit_resumen, tit_resumen_b)

            With range1
                .Font.Bold = True
                .Font.Size = 11
                .WrapText = True
                .HorizontalAlignment = XlHAlign.xlHAlignCenter
                .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                .Cells.BorderAround2(, XlBorderWeight.xlThin)
                .Cells.Borders(XlBordersIndex.xlInsideVertical).LineStyle = XlLineStyle.xlContinuous
                .Cells.Borders(XlBordersIndex.xlInsideVertical).Weight = XlBorderWeight.xlThin
                .Cells.Borders(XlBordersIndex.xlInsideHorizontal).LineStyle = XlLineStyle.xlContinuous
                .Cells.Borders(XlBordersIndex.xlInsideHorizontal).Weight = XlBorderWeight.xlThin
                ' The whole table, from the header to the last row, gets the same bold grid as a
                ' turn block plus a peach fill.
                .Cells.Interior.Color = RGB(248, 203, 173)

            End With

            'Merge del totalizador
            tit_resumen = _hoja_resumen.Cells(fila_excel2 + 1, 2)
            ' Column B is merged from the first data row to the last row, so only the top label
            ' stays visible.
            tit_resumen_b = _hoja_resumen.Cells(fila_excel_tot_head - 1, 2)
            range1 = _hoja_resumen.Range(tit_resumen, tit_resumen_b)
            With range1
                .Merge()
            End With

            'pintamos el blanco del contorno
            tit_resumen = _hoja_resumen.Cells(fila_excel2 + 1, 3)
            ' The white body covers rows from the first data row to the row before the last, and
            ' columns C to count + 2, which is the TOTALES column itself. With 5 columns it
            ' whitens C to G, leaving the header row, column B and the last row coloured.
            tit_resumen_b = _hoja_resumen.Cells(fila_excel_tot_head - 2, 3 + dt_resumen_subcapitulos_totales.Columns.Count - 1)
            range1 = _hoja_resumen.Range(tit_resumen, tit_resumen_b)

            With range1
                .Font.Bold = False
                .Cells.Interior.Color = RGB(255, 255, 255)
            End With

            ' fila_excel_tot_head is the next free row, so adding 2 leaves two blank rows before
            ' the office section.
            fila_excel2 = fila_excel_tot_head + 2


            'recorremos el datatable de oficinas y varios
            Dim dt_resumen_oficinas As DataTable = excelresumen_oficinas.Tables(0)
            ' The office section repeats the area table's layout: title on fila_excel2, header two
            ' rows below, and one row per DataTable row with its sum in TOTALES.
            _hoja_resumen.Cells(fila_excel2, 2).value = "RESUMEN OFICINA Y VARIOS"
            tit_resumen = _hoja_resumen.Cells(fila_excel2, 2)
            tit_resumen_b = _hoja_resumen.Cells(fila_excel2, 2 + dt_resumen_oficinas.Columns.Count)

            range1 = _hoja_resumen.Range(tit_resumen, tit_resumen_b)
            With range1
                .Font.Bold = True
                .Font.Size = 18
                .Merge()
                .HorizontalAlignment = XlHAlign.xlHAlignCenter
                .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                .Cells.BorderAround2(, XlBorderWeight.xlThin)
            End With


            'incrementamos el cursor el equivalente a x2 sitio
            fila_excel2 = fila_excel2 + 2


            'recorremos un primer datatable que contiene todos los datos para guardarlo en un hashtable y asi poder ordenarlo
            Dim ArTable_oficinas As New List(Of Hashtable)
            For Each filadt In dt_resumen_oficinas.Rows
                Dim ht As New Hashtable
                For c = 0 To dt_resumen_oficinas.Columns.Count - 1
                    ht.Add(dt_resumen_oficinas.Columns(c).ColumnName, filadt(c))
                Next
                ArTable_oficinas.Add(ht)
            Next
            valor_nodo = ""
            Dim firstime2 As Boolean = True
            For Each hashn In ArTable_oficinas
                Dim hash2 As New Hashtable
                hash2 = hashn

                'se crea la cabecera solo la primera vez
                If firstime2 Then
                    columna_excel2 = columna_excel
                    For c = 0 To dt_resumen_oficinas.Columns.Count - 1
                        _hoja_resumen.Cells(fila_excel2, columna_excel2).value = dt_resumen_oficinas.Columns(c).ColumnName 'nombre columna
                        columna_excel2 = columna_excel2 + 1
                    Next

                    _hoja_resumen.Cells(fila_excel2, columna_excel2).value = "TOTALES"
                    fila_excel_tot_head = fila_excel2 + 1
                    firstime2 = False
                End If


                columna_excel2 = columna_excel
                ' Every office row is kept and summed, and a null TURNO puts TOTALES in column B.
                toca_color = True
                For Each item2 As DictionaryEntry In hash2
                    If IsDBNull(item2.Value) Then
                        If item2.Key = "TURNO" Then
                            _hoja_resumen.Cells(fila_excel_tot_head, columna_excel2).value = "TOTALES"
                        End If
                    Else
                        For c = 0 To dt_resumen_oficinas.Columns.Count - 1
                            If item2.Key = dt_resumen_oficinas.Columns(c).ColumnName Then
                                _hoja_resumen.Cells(fila_excel_tot_head, columna_excel2 + c).value = item2.Value
                            End If
                        Next
                    End If
                Next
                If toca_color Then

                    primera = _hoja_resumen.Cells(fila_excel_tot_head, columna_excel2)
                    segunda = _hoja_resumen.Cells(fila_excel_tot_head, columna_excel2 + dt_resumen_oficinas.Columns.Count)
                    cellRange = _hoja_resumen.Range(primera, segunda)
                    'sumar el total de los clientes
                    _hoja_resumen.Cells(fila_excel_tot_head, columna_excel2 + dt_resumen_oficinas.Columns.Count).value = app.Application.WorksheetFunction.Sum(cellRange)
                    'pasar linea
                    fila_excel_tot_head = fila_excel_tot_head + 1
                End If
            Next

            tit_resumen = _hoja_resumen.Cells(fila_excel2, 2)
            ' The whole office table gets the bold grid and a lighter peach fill; this section
            ' merges no column.
            tit_resumen_b = _hoja_resumen.Cells(fila_excel_tot_head - 1, 2 + dt_resumen_oficinas.Columns.Count)
            range1 = _hoja_resumen.Range(tit_resumen, tit_resumen_b)
            With range1
                .Font.Bold = True
                .Font.Size = 11
                .WrapText = True
                .HorizontalAlignment = XlHAlign.xlHAlignCenter
                .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                .Cells.BorderAround2(, XlBorderWeight.xlThin)
                .Cells.Borders(XlBordersIndex.xlInsideVertical).LineStyle = XlLineStyle.xlContinuous
                .Cells.Borders(XlBordersIndex.xlInsideVertical).Weight = XlBorderWeight.xlThin
                .Cells.Borders(XlBordersIndex.xlInsideHorizontal).LineStyle = XlLineStyle.xlContinuous
                .Cells.Borders(XlBordersIndex.xlInsideHorizontal).Weight = XlBorderWeight.xlThin
                .Cells.Interior.Color = RGB(252, 228, 214)
            End With


            'pintamos la totalizacion
            tit_resumen = _hoja_resumen.Cells(fila_excel2 + 1, 2)
            ' Here the white body starts at column B and stops at column count + 1, the last data
            ' column, ending at the row before the last. With 4 columns it whitens B to E and
            ' leaves the TOTALES column F and the last row coloured.
            tit_resumen_b = _hoja_resumen.Cells(fila_excel_tot_head - 2, 2 + dt_resumen_oficinas.Columns.Count - 1)
            range1 = _hoja_resumen.Range(tit_resumen, tit_resumen_b)

            With range1
                .Font.Bold = False
                .Cells.Interior.Color = RGB(255, 255, 255)
            End With


            ' Activating the listing sheet before saving makes it the sheet shown when the file is
            ' opened.
            _hoja.Activate()

            'guardamos libro
            If _libro IsNot Nothing Then
                ' SaveAs writes an xlOpenXMLWorkbook file at ruta & nombre_archivo. With alerts
                ' off, an existing file of that name is replaced without asking, and
                ' xlLocalSessionChanges resolves any conflict in favour of this session's changes.
                _libro.SaveAs(ruta & nombre_archivo, XlFileFormat.xlOpenXMLWorkbook, Type.Missing, Type.Missing, False, False, XlSaveAsAccessMode.xlNoChange, XlSaveConflictResolution.xlLocalSessionChanges, Type.Missing, Type.Missing)
            End If

            'hemoss acabado
            MsgBox("Excel generado correctamente")

        Catch ex As Exception
            ' Any failure ends here, whether a missing column or a COM error. The message is
            ' written to the console and shown in a dialog, and the method then returns normally.
            Console.WriteLine("Excepcion: " + ex.Message)
            ' The trailing numbers are nodo1 to nodo5 at the moment of failure, and -1 means no
            ' node was handled at that depth yet. They keep their last values when the failure
            ' happens later, in the summary sheet.
            MsgBox("Excepcion: " + ex.Message + " " + CStr(nodo1) + " " + CStr(nodo2) + " " + CStr(nodo3) + " " + CStr(nodo4) + " " + CStr(nodo5))
        Finally
            _hoja = Nothing

            If _libro IsNot Nothing Then
                ' The workbook is closed whether or not SaveAs was reached, so the opened template
                ' copy is not left held by Excel.
                _libro.Close()
                _libro = Nothing
            End If

            If app IsNot Nothing Then
                ' Alerts are restored before Quit, so the Excel instance ends with its normal
                ' setting.
                app.DisplayAlerts = True
                app.Quit()
                ' ReleaseComObject drops the runtime wrapper's reference to the Excel application
                ' once Quit has been called.
                If System.Runtime.InteropServices.Marshal.IsComObject(app) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(app)
                app = Nothing
            End If
        End Try
    End Sub

End Class
