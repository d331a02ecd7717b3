' Stand-in for the Microsoft.Office.Interop.Excel assembly, written for this project (it is not
' Microsoft's interop assembly and needs no COM or Excel): plain classes that do the work through
' ClosedXML. This file: Range, Font, Interior, Borders and Border.
' A Range is a rectangle of one sheet (row1, col1)-(row2, col2). Whole columns ("A:E") and whole
' rows ("7:7") are styled through ClosedXML's column/row objects, which is what keeps them fast.
' As in the interop assembly, the default property (Cells(r, c), Columns(n), Item(n)) and Value
' return Object, so the program's "hoja.Cells(1, 2).Value = x" and ".Font.Bold = True" on that
' Object run through VB's late binder.

Imports System.Globalization
Imports System.Text.RegularExpressions
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Friend Module Limits
        Public Const MaxRow As Integer = 1048576
        Public Const MaxCol As Integer = 16384

        ' Colours arrive as OLE/RGB integers (VB's RGB(r, g, b) = r + g*256 + b*65536) or as
        ' System.Drawing.Color values.
        Public Function ToXLColor(value As Object) As XLColor
            If TypeOf value Is System.Drawing.Color Then
                Dim c = DirectCast(value, System.Drawing.Color)
                Return XLColor.FromArgb(255, c.R, c.G, c.B)
            End If
            Dim v As Long = Convert.ToInt64(value, CultureInfo.InvariantCulture)
            Return XLColor.FromArgb(255, CInt(v And &HFF), CInt((v >> 8) And &HFF), CInt((v >> 16) And &HFF))
        End Function

        Public Function IsMissing(o As Object) As Boolean
            Return o Is Nothing OrElse TypeOf o Is System.Reflection.Missing
        End Function
    End Module

    Friend Enum RangeKind
        Cells
        Rows
        Columns
    End Enum

    Public Class Range
        Private ReadOnly _sheet As Worksheet
        Private ReadOnly _kind As RangeKind
        Friend ReadOnly Row1, Col1, Row2, Col2 As Integer

        Friend Sub New(sheet As Worksheet, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, kind As RangeKind)
            ' An address outside the sheet throws ArgumentOutOfRangeException in this stub, where
            ' Excel raises a COMException for the same reference.
            If r1 < 1 OrElse c1 < 1 OrElse r2 > MaxRow OrElse c2 > MaxCol OrElse r1 > r2 OrElse c1 > c2 Then
                Throw New ArgumentOutOfRangeException("Range", "Cell reference out of the sheet: R" & r1 & "C" & c1 & ":R" & r2 & "C" & c2)
            End If
            _sheet = sheet
            Row1 = r1 : Col1 = c1 : Row2 = r2 : Col2 = c2
            _kind = kind
        End Sub

        Friend ReadOnly Property XL As IXLRange
            Get
                Return _sheet.XL.Range(Row1, Col1, Row2, Col2)
            End Get
        End Property

        Private ReadOnly Property FullColumns As Boolean
            Get
                Return Row1 = 1 AndAlso Row2 = MaxRow
            End Get
        End Property

        Private ReadOnly Property FullRows As Boolean
            Get
                Return Col1 = 1 AndAlso Col2 = MaxCol
            End Get
        End Property

        ' Where a style change goes: whole columns/rows through their own objects (a Range("A:E")
        ' style set cell by cell takes about a minute in ClosedXML).
        Friend ReadOnly Property Style As IXLStyle
            Get
                If FullColumns Then Return _sheet.XL.Columns(Col1, Col2).Style
                If FullRows Then Return _sheet.XL.Rows(Row1, Row2).Style
                Return XL.Style
            End Get
        End Property

        ' Getters read the top-left cell.
        Friend ReadOnly Property FirstStyle As IXLStyle
            Get
                Return _sheet.XL.Cell(Row1, Col1).Style
            End Get
        End Property

        Private Function Area(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, kind As RangeKind) As Range
            Return New Range(_sheet, r1, c1, r2, c2, kind)
        End Function

        Private Shared Function ColumnNumber(index As Object) As Integer
            If TypeOf index Is String Then Return XLHelper.GetColumnNumberFromLetter(CStr(index))
            Return CInt(index)
        End Function

        '---------------------------------------------------------------- addressing

        ''' <summary>Cells(row, col) / Cells(row, "A"): the cell at that offset from the top-left.
        ''' With one argument: the n-th column of a Columns range, the n-th row of a Rows range, or
        ''' the n-th cell (row by row) otherwise.</summary>
        Default Public ReadOnly Property _Default(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
            Get
                Return Item(RowIndex, ColumnIndex)
            End Get
        End Property

        Public ReadOnly Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
            Get
                If Not IsMissing(ColumnIndex) Then
                    Dim r = Row1 + CInt(RowIndex) - 1
                    Dim c = Col1 + ColumnNumber(ColumnIndex) - 1
                    Return Area(r, c, r, c, RangeKind.Cells)
                End If
                Dim n = CInt(RowIndex)
                Select Case _kind
                    Case RangeKind.Columns
                        Dim c = Col1 + n - 1
                        Return Area(Row1, c, Row2, c, RangeKind.Columns)
                    Case RangeKind.Rows
                        Dim r = Row1 + n - 1
                        Return Area(r, Col1, r, Col2, RangeKind.Rows)
                    Case Else
                        Dim w = Col2 - Col1 + 1
                        Dim r = Row1 + (n - 1) \ w
                        Dim c = Col1 + (n - 1) Mod w
                        Return Area(r, c, r, c, RangeKind.Cells)
                End Select
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return Area(Row1, Col1, Row2, Col2, RangeKind.Cells)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return Area(Row1, Col1, Row2, Col2, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return Area(Row1, Col1, Row2, Col2, RangeKind.Columns)
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return Row1
            End Get
        End Property

        ''' <summary>Absolute A1 address: "$A$1:$O$20", "$A$1", "$A:$E" or "$7:$7".</summary>
        Public ReadOnly Property Address As String
            Get
                Dim l1 = XLHelper.GetColumnLetterFromNumber(Col1), l2 = XLHelper.GetColumnLetterFromNumber(Col2)
                If FullColumns AndAlso Not FullRows Then Return "$" & l1 & ":$" & l2
                If FullRows AndAlso Not FullColumns Then Return "$" & Row1 & ":$" & Row2
                If Row1 = Row2 AndAlso Col1 = Col2 Then Return "$" & l1 & "$" & Row1
                Return "$" & l1 & "$" & Row1 & ":$" & l2 & "$" & Row2
            End Get
        End Property

        ''' <summary>Like Ctrl+arrow from the top-left cell: to the edge of the block of filled
        ''' cells, or to the next filled cell, or to the sheet's edge.</summary>
        Public ReadOnly Property [End](Direction As XlDirection) As Range
            Get
                Dim vertical = Direction = XlDirection.xlUp OrElse Direction = XlDirection.xlDown
                Dim used As New HashSet(Of Integer)
                If vertical Then
                    For Each c In _sheet.XL.Column(Col1).CellsUsed(XLCellsUsedOptions.Contents)
                        used.Add(c.Address.RowNumber)
                    Next
                Else
                    For Each c In _sheet.XL.Row(Row1).CellsUsed(XLCellsUsedOptions.Contents)
                        used.Add(c.Address.ColumnNumber)
                    Next
                End If
                Dim pos = If(vertical, Row1, Col1)
                Dim stp = If(Direction = XlDirection.xlUp OrElse Direction = XlDirection.xlToLeft, -1, 1)
                Dim limit = If(stp < 0, 1, If(vertical, MaxRow, MaxCol))
                If pos <> limit Then
                    If used.Contains(pos) AndAlso used.Contains(pos + stp) Then
                        While pos <> limit AndAlso used.Contains(pos + stp)
                            pos += stp
                        End While
                    Else
                        Dim start = pos
                        Dim ahead = used.Where(Function(p) (p - start) * stp > 0).ToList()
                        pos = If(ahead.Count = 0, limit, If(stp < 0, ahead.Max(), ahead.Min()))
                    End If
                End If
                If vertical Then Return Area(pos, Col1, pos, Col1, RangeKind.Cells)
                Return Area(Row1, pos, Row1, pos, RangeKind.Cells)
            End Get
        End Property

        '---------------------------------------------------------------- values

        ' A text that is a plain number (at most 15 digits) is stored as a number, as Excel does
        ' when a string is put in Value; any other text stays text (dates in text are not parsed).
        Private Shared ReadOnly NumberText As New Regex("^\s*[+-]?(\d+\.?\d*|\.\d+)([eE][+-]?\d+)?\s*$")

        Friend Shared Sub SetCellValue(c As IXLCell, v As Object)
            If v Is Nothing OrElse TypeOf v Is DBNull OrElse TypeOf v Is System.Reflection.Missing Then
                c.Clear(XLClearOptions.Contents)
                Return
            End If
            Select Case Type.GetTypeCode(v.GetType())
                Case TypeCode.String, TypeCode.Char
                    Dim s = v.ToString()
                    Dim d As Double
                    If s = "" Then
                        c.Clear(XLClearOptions.Contents) ' "" leaves the cell empty, as in Excel
                    ElseIf NumberText.IsMatch(s) AndAlso s.Split("eE".ToCharArray())(0).Count(AddressOf Char.IsDigit) <= 15 AndAlso
                           Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then
                        c.SetValue(d)
                    Else
                        c.SetValue(s)
                    End If
                Case TypeCode.Boolean
                    c.SetValue(CBool(v))
                Case TypeCode.DateTime
                    c.SetValue(CDate(v))
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    c.SetValue(Convert.ToDouble(v, CultureInfo.InvariantCulture))
                Case Else
                    If TypeOf v Is TimeSpan Then c.SetValue(DirectCast(v, TimeSpan)) Else c.SetValue(v.ToString())
            End Select
        End Sub

        ' Empty cell: Nothing. Number: Double. Text: String. Date-formatted: Date. Boolean: Boolean.
        Friend Shared Function GetCellValue(c As IXLCell) As Object
            If c.IsEmpty(XLCellsUsedOptions.Contents) Then Return Nothing
            Dim v As Object
            Try
                v = c.Value
            Catch ex As Exception
                v = c.CachedValue ' a formula ClosedXML cannot evaluate
            End Try
            If v Is Nothing OrElse (TypeOf v Is String AndAlso CStr(v) = "") Then Return Nothing
            Select Case Type.GetTypeCode(v.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Decimal
                    Return Convert.ToDouble(v, CultureInfo.InvariantCulture)
            End Select
            Return v
        End Function

        ''' <summary>One cell: its value (see GetCellValue). Several cells: a 1-based 2-D array.
        ''' Setting writes every cell of the range.</summary>
        Public Property Value As Object
            Get
                Return ReadValues()
            End Get
            Set(value As Object)
                For r = Row1 To Row2
                    For c = Col1 To Col2
                        SetCellValue(_sheet.XL.Cell(r, c), value)
                    Next
                Next
            End Set
        End Property

        Private Function ReadValues() As Object
            Dim one = Function(r As Integer, c As Integer) As Object
                          Dim v = GetCellValue(_sheet.XL.Cell(r, c))
                          Return v
                      End Function
            If Row1 = Row2 AndAlso Col1 = Col2 Then Return one(Row1, Col1)
            Dim arr = Array.CreateInstance(GetType(Object), {Row2 - Row1 + 1, Col2 - Col1 + 1}, {1, 1})
            For r = Row1 To Row2
                For c = Col1 To Col2
                    arr.SetValue(one(r, c), r - Row1 + 1, c - Col1 + 1)
                Next
            Next
            Return arr
        End Function

        Public Function ClearContents() As Object
            XL.Clear(XLClearOptions.Contents)
            Return True
        End Function

        '---------------------------------------------------------------- formats

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(Me)
            End Get
        End Property

        ''' <summary>Constants.xlLeft/xlCenter or an XlHAlign value.</summary>
        Public WriteOnly Property HorizontalAlignment As Object
            Set(value As Object)
                Dim h As XLAlignmentHorizontalValues
                Select Case CInt(value)
                    Case XlHAlign.xlHAlignLeft : h = XLAlignmentHorizontalValues.Left
                    Case XlHAlign.xlHAlignCenter : h = XLAlignmentHorizontalValues.Center
                    ' Any value other than left or center, such as Excel's xlHAlignRight, gives
                    ' General alignment in this stub, where Excel applies the alignment that was
                    ' asked for.
                    Case Else : h = XLAlignmentHorizontalValues.General
                End Select
                Style.Alignment.Horizontal = h
            End Set
        End Property

        ''' <summary>Constants.xlCenter or an XlVAlign value.</summary>
        Public WriteOnly Property VerticalAlignment As Object
            Set(value As Object)
                Dim v As XLAlignmentVerticalValues
                Select Case CInt(value)
                    Case XlVAlign.xlVAlignCenter : v = XLAlignmentVerticalValues.Center
                    ' Any value other than center, such as Excel's xlVAlignTop, gives bottom
                    ' alignment in this stub, where Excel applies the alignment that was asked
                    ' for.
                    Case Else : v = XLAlignmentVerticalValues.Bottom
                End Select
                Style.Alignment.Vertical = v
            End Set
        End Property

        Public WriteOnly Property WrapText As Object
            Set(value As Object)
                Style.Alignment.WrapText = CBool(value)
            End Set
        End Property

        Public WriteOnly Property IndentLevel As Object
            Set(value As Object)
                Style.Alignment.Indent = CInt(value)
            End Set
        End Property

        ''' <summary>Whether the cells stay locked once the sheet is protected (default True).</summary>
        Public WriteOnly Property Locked As Object
            Set(value As Object)
                Style.Protection.Locked = CBool(value)
            End Set
        End Property

        ''' <summary>Width of every column the range spans, in Excel's character units.</summary>
        Public WriteOnly Property ColumnWidth As Object
            Set(value As Object)
                _sheet.XL.Columns(Col1, Col2).Width = CDbl(value)
            End Set
        End Property

        ''' <summary>Height of every row the range spans, in points.</summary>
        Public WriteOnly Property RowHeight As Object
            Set(value As Object)
                _sheet.XL.Rows(Row1, Row2).Height = CDbl(value)
            End Set
        End Property

        ''' <summary>Hides the columns (Columns ranges, whole columns) or the rows (Rows ranges,
        ''' whole rows) the range spans.</summary>
        Public WriteOnly Property Hidden As Object
            Set(value As Object)
                If _kind = RangeKind.Columns OrElse (FullColumns AndAlso Not FullRows) Then
                    If CBool(value) Then _sheet.XL.Columns(Col1, Col2).Hide() Else _sheet.XL.Columns(Col1, Col2).Unhide()
                ElseIf _kind = RangeKind.Rows OrElse FullRows Then
                    If CBool(value) Then _sheet.XL.Rows(Row1, Row2).Hide() Else _sheet.XL.Rows(Row1, Row2).Unhide()
                Else
                    Throw New InvalidOperationException("Unable to set the Hidden property of the Range class (use whole rows or columns)")
                End If
            End Set
        End Property

        ''' <summary>Fits column widths (Columns ranges, whole columns) or row heights to the
        ''' contents.</summary>
        Public Function AutoFit() As Object
            If _kind = RangeKind.Rows OrElse (FullRows AndAlso Not FullColumns) Then
                _sheet.XL.Rows(Row1, Row2).AdjustToContents()
            ElseIf FullColumns Then
                _sheet.XL.Columns(Col1, Col2).AdjustToContents()
            Else
                ' For a plain cell range (one not made through Rows or Columns and not spanning
                ' whole rows or columns), this stub fits the columns to the contents of the
                ' range's own rows. Excel's AutoFit raises an error on such a range.
                _sheet.XL.Columns(Col1, Col2).AdjustToContents(Row1, Row2)
            End If
            Return True
        End Function

        ''' <summary>Merge(): one merged area. Merge(True): one merged area per row. Only the
        ''' top-left value is kept, as Excel does.</summary>
        Public Sub Merge(Optional Across As Object = Nothing)
            If Not IsMissing(Across) AndAlso CBool(Across) Then
                For r = Row1 To Row2
                    MergeArea(r, Col1, r, Col2)
                Next
            Else
                MergeArea(Row1, Col1, Row2, Col2)
            End If
        End Sub

        Private Sub MergeArea(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer)
            If r1 = r2 AndAlso c1 = c2 Then Return
            Dim area = _sheet.XL.Range(r1, c1, r2, c2)
            For Each c In area.CellsUsed(XLCellsUsedOptions.Contents).ToList()
                If c.Address.RowNumber <> r1 OrElse c.Address.ColumnNumber <> c1 Then c.Clear(XLClearOptions.Contents)
            Next
            area.Merge()
        End Sub

        ''' <summary>A border round the outside. Color (an RGB integer or System.Drawing.Color) sets
        ''' its colour; ColorIndex is accepted and ignored.</summary>
        Public Function BorderAround(Optional LineStyle As Object = Nothing, Optional Weight As Object = Nothing,
                                     Optional ColorIndex As Object = Nothing, Optional Color As Object = Nothing) As Object
            Dim ls = If(IsMissing(LineStyle), XlLineStyle.xlContinuous, CType(CInt(LineStyle), XlLineStyle))
            Dim w = If(IsMissing(Weight), XlBorderWeight.xlThin, CType(CInt(Weight), XlBorderWeight))
            Dim col = If(IsMissing(Color), Nothing, ToXLColor(Color))
            For Each side In {XlBordersIndex.xlEdgeLeft, XlBordersIndex.xlEdgeTop, XlBordersIndex.xlEdgeBottom, XlBordersIndex.xlEdgeRight}
                Borders(side).Apply(ls, w, col)
            Next
            Return True
        End Function

        Public Function BorderAround2(Optional LineStyle As Object = Nothing, Optional Weight As Object = Nothing,
                                      Optional ColorIndex As Object = Nothing, Optional Color As Object = Nothing,
                                      Optional ThemeColor As Object = Nothing) As Object
            ' ThemeColor is dropped in this stub, while Excel's BorderAround2 applies it.
            Return BorderAround(LineStyle, Weight, ColorIndex, Color)
        End Function

        '---------------------------------------------------------------- structure

        ''' <summary>Whole rows/columns are removed and the rest shift up/left; a part-range is
        ''' deleted shifting cells up (left for a Columns range or Shift:=xlToLeft).</summary>
        Public Function Delete(Optional Shift As Object = Nothing) As Object
            Dim wholeCols = FullColumns AndAlso (Not FullRows OrElse _kind = RangeKind.Columns)
            If wholeCols Then
                _sheet.XL.Columns(Col1, Col2).Delete()
            ElseIf FullRows Then
                _sheet.XL.Rows(Row1, Row2).Delete()
            ElseIf _kind = RangeKind.Columns OrElse (Not IsMissing(Shift) AndAlso CInt(Shift) = XlDirection.xlToLeft) Then
                XL.Delete(XLShiftDeletedCells.ShiftCellsLeft)
            Else
                ' When Shift is omitted on a part-range that is not a Columns range, the cells
                ' always shift up in this stub. Excel instead picks the direction from the range's
                ' shape.
                XL.Delete(XLShiftDeletedCells.ShiftCellsUp)
            End If
            Return True
        End Function

        ''' <summary>Copy() marks the range for PasteSpecial; Copy(destination) pastes values and
        ''' formats there at once. Nothing goes to the system clipboard.</summary>
        Public Function Copy(Optional Destination As Object = Nothing) As Object
            If Not IsMissing(Destination) Then
                DirectCast(Destination, Range).PasteFrom(Me, True, True)
            Else
                _sheet.Application.CopiedRange = Me
            End If
            Return True
        End Function

        ''' <summary>Pastes the copied range at this range's top-left: xlPasteFormats copies cell
        ''' formats (and, for whole rows, the row format and height), xlPasteValues the values,
        ''' xlPasteAll both. Operation, SkipBlanks and Transpose are ignored.</summary>
        Public Function PasteSpecial(Optional Paste As XlPasteType = XlPasteType.xlPasteAll,
                                     Optional Operation As XlPasteSpecialOperation = XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                                     Optional SkipBlanks As Object = Nothing, Optional Transpose As Object = Nothing) As Object
            Dim src = _sheet.Application.CopiedRange
            If src Is Nothing Then Throw New InvalidOperationException("PasteSpecial method of Range class failed: nothing was copied")
            PasteFrom(src, Paste <> XlPasteType.xlPasteValues, Paste <> XlPasteType.xlPasteFormats)
            Return True
        End Function

        Friend Sub PasteFrom(src As Range, formats As Boolean, values As Boolean)
            Dim sx = src._sheet.XL, dx = _sheet.XL
            If src.FullRows AndAlso FullRows Then
                For i = 0 To src.Row2 - src.Row1
                    Dim sRow = sx.Row(src.Row1 + i), dRow = dx.Row(Row1 + i)
                    If formats Then
                        dRow.Style = sRow.Style
                        dRow.Height = sRow.Height
                    End If
                    For Each c In sRow.CellsUsed(XLCellsUsedOptions.All)
                        Dim d = dx.Cell(Row1 + i, c.Address.ColumnNumber)
                        If formats Then d.Style = c.Style
                        If values Then SetCellValue(d, GetCellValue(c))
                    Next
                Next
            Else
                For i = 0 To src.Row2 - src.Row1
                    For j = 0 To src.Col2 - src.Col1
                        Dim c = sx.Cell(src.Row1 + i, src.Col1 + j), d = dx.Cell(Row1 + i, Col1 + j)
                        If formats Then d.Style = c.Style
                        If values Then SetCellValue(d, GetCellValue(c))
                    Next
                Next
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Bold, Size and Color can only be set in this stub. Excel's Font also lets them be read, so a
    ''' late-bound read such as x = r.Font.Bold fails here.
    ''' </summary>
    Public Class Font
        Private ReadOnly _r As Range

        Friend Sub New(r As Range)
            _r = r
        End Sub

        Public WriteOnly Property Bold As Object
            Set(value As Object)
                _r.Style.Font.Bold = CBool(value)
            End Set
        End Property

        Public WriteOnly Property Size As Object
            Set(value As Object)
                _r.Style.Font.FontSize = CDbl(value)
            End Set
        End Property

        ''' <summary>An RGB integer (VB RGB()) or a System.Drawing.Color.</summary>
        Public WriteOnly Property Color As Object
            Set(value As Object)
                _r.Style.Font.FontColor = ToXLColor(value)
            End Set
        End Property
    End Class

    Public Class Interior
        Private ReadOnly _r As Range

        Friend Sub New(r As Range)
            _r = r
        End Sub

        ''' <summary>Solid fill: an RGB integer (VB RGB()) or a System.Drawing.Color.</summary>
        Public WriteOnly Property Color As Object
            Set(value As Object)
                Dim fill = _r.Style.Fill
                fill.PatternType = XLFillPatternValues.Solid
                fill.BackgroundColor = ToXLColor(value)
            End Set
        End Property
    End Class

    Public Class Borders
        Private ReadOnly _r As Range

        Friend Sub New(r As Range)
            _r = r
        End Sub

        Default Public ReadOnly Property Item(Index As XlBordersIndex) As Border
            Get
                Return New Border(_r, Index)
            End Get
        End Property
    End Class

    ''' <summary>One edge set of a range (left, top, inside vertical, ...). LineStyle, Weight and
    ''' Color may be set in any order; each keeps what the others set.</summary>
    Public Class Border
        Private ReadOnly _r As Range
        Private ReadOnly _index As XlBordersIndex

        Friend Sub New(r As Range, index As XlBordersIndex)
            _r = r
            _index = index
        End Sub

        Public WriteOnly Property LineStyle As Object
            Set(value As Object)
                Apply(CType(CInt(value), XlLineStyle), Nothing, Nothing)
            End Set
        End Property

        Public WriteOnly Property Weight As Object
            Set(value As Object)
                Apply(Nothing, CType(CInt(value), XlBorderWeight), Nothing)
            End Set
        End Property

        Public WriteOnly Property Color As Object
            Set(value As Object)
                Apply(Nothing, Nothing, ToXLColor(value))
            End Set
        End Property

        ' The style the first affected cell has now on this edge.
        Private Function Current() As XLBorderStyleValues
            Dim b = _r.FirstStyle.Border
            Select Case _index
                Case XlBordersIndex.xlEdgeLeft : Return b.LeftBorder
                Case XlBordersIndex.xlEdgeTop : Return b.TopBorder
                Case XlBordersIndex.xlEdgeBottom, XlBordersIndex.xlInsideHorizontal : Return b.BottomBorder
                Case XlBordersIndex.xlEdgeRight, XlBordersIndex.xlInsideVertical : Return b.RightBorder
                Case Else : Return b.DiagonalBorder
            End Select
        End Function

        Private Shared Function Split(s As XLBorderStyleValues) As KeyValuePair(Of XlLineStyle, XlBorderWeight)
            Select Case s
                Case XLBorderStyleValues.None : Return New KeyValuePair(Of XlLineStyle, XlBorderWeight)(XlLineStyle.xlLineStyleNone, XlBorderWeight.xlThin)
                Case XLBorderStyleValues.Hair : Return New KeyValuePair(Of XlLineStyle, XlBorderWeight)(XlLineStyle.xlContinuous, XlBorderWeight.xlHairline)
                Case XLBorderStyleValues.Medium : Return New KeyValuePair(Of XlLineStyle, XlBorderWeight)(XlLineStyle.xlContinuous, XlBorderWeight.xlMedium)
                Case XLBorderStyleValues.Thick : Return New KeyValuePair(Of XlLineStyle, XlBorderWeight)(XlLineStyle.xlContinuous, XlBorderWeight.xlThick)
                Case XLBorderStyleValues.Dashed : Return New KeyValuePair(Of XlLineStyle, XlBorderWeight)(XlLineStyle.xlDash, XlBorderWeight.xlThin)
                Case XLBorderStyleValues.MediumDashed : Return New KeyValuePair(Of XlLineStyle, XlBorderWeight)(XlLineStyle.xlDash, XlBorderWeight.xlMedium)
                Case XLBorderStyleValues.Dotted : Return New KeyValuePair(Of XlLineStyle, XlBorderWeight)(XlLineStyle.xlDot, XlBorderWeight.xlThin)
                Case XLBorderStyleValues.Double : Return New KeyValuePair(Of XlLineStyle, XlBorderWeight)(XlLineStyle.xlDouble, XlBorderWeight.xlThick)
                Case XLBorderStyleValues.DashDot : Return New KeyValuePair(Of XlLineStyle, XlBorderWeight)(XlLineStyle.xlDashDot, XlBorderWeight.xlThin)
                Case XLBorderStyleValues.MediumDashDot : Return New KeyValuePair(Of XlLineStyle, XlBorderWeight)(XlLineStyle.xlDashDot, XlBorderWeight.xlMedium)
                Case XLBorderStyleValues.DashDotDot : Return New KeyValuePair(Of XlLineStyle, XlBorderWeight)(XlLineStyle.xlDashDotDot, XlBorderWeight.xlThin)
                Case XLBorderStyleValues.MediumDashDotDot : Return New KeyValuePair(Of XlLineStyle, XlBorderWeight)(XlLineStyle.xlDashDotDot, XlBorderWeight.xlMedium)
                Case XLBorderStyleValues.SlantDashDot : Return New KeyValuePair(Of XlLineStyle, XlBorderWeight)(XlLineStyle.xlSlantDashDot, XlBorderWeight.xlMedium)
                Case Else : Return New KeyValuePair(Of XlLineStyle, XlBorderWeight)(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            End Select
        End Function

        Private Shared Function Join(ls As XlLineStyle, w As XlBorderWeight) As XLBorderStyleValues
            Dim heavy = w = XlBorderWeight.xlMedium OrElse w = XlBorderWeight.xlThick
            Select Case ls
                Case XlLineStyle.xlLineStyleNone : Return XLBorderStyleValues.None
                Case XlLineStyle.xlDash : Return If(heavy, XLBorderStyleValues.MediumDashed, XLBorderStyleValues.Dashed)
                Case XlLineStyle.xlDot : Return XLBorderStyleValues.Dotted
                Case XlLineStyle.xlDouble : Return XLBorderStyleValues.Double
                Case XlLineStyle.xlDashDot : Return If(heavy, XLBorderStyleValues.MediumDashDot, XLBorderStyleValues.DashDot)
                Case XlLineStyle.xlDashDotDot : Return If(heavy, XLBorderStyleValues.MediumDashDotDot, XLBorderStyleValues.DashDotDot)
                Case XlLineStyle.xlSlantDashDot : Return XLBorderStyleValues.SlantDashDot
            End Select
            Select Case w
                Case XlBorderWeight.xlHairline : Return XLBorderStyleValues.Hair
                Case XlBorderWeight.xlMedium : Return XLBorderStyleValues.Medium
                Case XlBorderWeight.xlThick : Return XLBorderStyleValues.Thick
                Case Else : Return XLBorderStyleValues.Thin
            End Select
        End Function

        ' Missing parts keep what the edge has; a colour or weight on an edge with no line gives a
        ' continuous line, as Excel does.
        Friend Sub Apply(ls As XlLineStyle?, w As XlBorderWeight?, color As XLColor)
            Dim cur = Current()
            Dim parts = Split(cur)
            Dim none = cur = XLBorderStyleValues.None
            Dim style = Join(If(ls, If(none, XlLineStyle.xlContinuous, parts.Key)), If(w, If(none, XlBorderWeight.xlThin, parts.Value)))
            Dim x = _r.XL
            Select Case _index
                Case XlBordersIndex.xlEdgeLeft : SetSide(x.FirstColumn().Style.Border, 0, style, color)
                Case XlBordersIndex.xlEdgeRight : SetSide(x.LastColumn().Style.Border, 1, style, color)
                Case XlBordersIndex.xlEdgeTop : SetSide(x.FirstRow().Style.Border, 2, style, color)
                Case XlBordersIndex.xlEdgeBottom : SetSide(x.LastRow().Style.Border, 3, style, color)
                Case XlBordersIndex.xlInsideVertical
                    For c = 1 To x.ColumnCount() - 1
                        SetSide(x.Column(c).Style.Border, 1, style, color)
                        SetSide(x.Column(c + 1).Style.Border, 0, style, color)
                    Next
                Case XlBordersIndex.xlInsideHorizontal
                    For r = 1 To x.RowCount() - 1
                        SetSide(x.Row(r).Style.Border, 3, style, color)
                        SetSide(x.Row(r + 1).Style.Border, 2, style, color)
                    Next
            End Select
        End Sub

        Private Shared Sub SetSide(b As IXLBorder, side As Integer, style As XLBorderStyleValues, color As XLColor)
            Select Case side
                Case 0 : b.LeftBorder = style : If color IsNot Nothing Then b.LeftBorderColor = color
                Case 1 : b.RightBorder = style : If color IsNot Nothing Then b.RightBorderColor = color
                Case 2 : b.TopBorder = style : If color IsNot Nothing Then b.TopBorderColor = color
                Case 3 : b.BottomBorder = style : If color IsNot Nothing Then b.BottomBorderColor = color
                Case Else : b.DiagonalBorder = style : If color IsNot Nothing Then b.DiagonalBorderColor = color
            End Select
        End Sub
    End Class

End Namespace
