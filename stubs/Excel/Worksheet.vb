' Stand-in for the Microsoft.Office.Interop.Excel assembly, written for this project (it is not
' Microsoft's interop assembly and needs no COM or Excel): plain classes that do the work through
' ClosedXML. This file: Worksheet and PageSetup.

Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Class Worksheet
        Private ReadOnly _book As Workbook
        Friend ReadOnly XL As IXLWorksheet
        Private ReadOnly _pageSetup As PageSetup

        Friend Sub New(book As Workbook, xs As IXLWorksheet)
            _book = book
            XL = xs
            _pageSetup = New PageSetup(xs)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return _book.Application
            End Get
        End Property

        Public WriteOnly Property Name As String
            Set(value As String)
                XL.Name = value
            End Set
        End Property

        ''' <summary>All cells; Cells(row, col) and Cells(row, "A") go through Range's default
        ''' property.</summary>
        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, MaxRow, MaxCol, RangeKind.Cells)
            End Get
        End Property

        ''' <summary>All columns; Columns(n) / Columns.Item(n) is sheet column n.</summary>
        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, 1, 1, MaxRow, MaxCol, RangeKind.Columns)
            End Get
        End Property

        ''' <summary>Range("A1:E6"), Range("A:E"), Range("7:7"), Range("B100000"), or the box
        ''' spanning two cells/ranges/addresses: Range(Cells(1, "A"), Cells(1, 26)).</summary>
        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Dim a As Range = ToRange(Cell1)
                If Cell2 Is Nothing OrElse TypeOf Cell2 Is System.Reflection.Missing Then Return a
                Dim b As Range = ToRange(Cell2)
                Return New Range(Me, Math.Min(a.Row1, b.Row1), Math.Min(a.Col1, b.Col1),
                                 Math.Max(a.Row2, b.Row2), Math.Max(a.Col2, b.Col2), RangeKind.Cells)
            End Get
        End Property

        Private Function ToRange(cell As Object) As Range
            Dim r = TryCast(cell, Range)
            If r IsNot Nothing Then Return r
            Dim addr = XL.Range(CStr(cell)).RangeAddress
            Return New Range(Me, addr.FirstAddress.RowNumber, addr.FirstAddress.ColumnNumber,
                             addr.LastAddress.RowNumber, addr.LastAddress.ColumnNumber, RangeKind.Cells)
        End Function

        Public ReadOnly Property PageSetup As PageSetup
            Get
                Return _pageSetup
            End Get
        End Property

        ''' <summary>Makes this the workbook's active (and only selected) sheet.</summary>
        Public Sub Activate()
            For Each other In XL.Workbook.Worksheets
                other.TabActive = False
                other.TabSelected = False
            Next
            XL.TabActive = True
            XL.TabSelected = True
        End Sub

        ''' <summary>True when an autofilter hides rows.</summary>
        Public ReadOnly Property FilterMode As Boolean
            Get
                Return XL.AutoFilter.IsEnabled AndAlso XL.AutoFilter.HiddenRows.Any()
            End Get
        End Property

        ''' <summary>Shows the rows an autofilter hid and drops its criteria; the filter buttons
        ''' stay.</summary>
        Public Sub ShowAllData()
            If Not XL.AutoFilter.IsEnabled Then Return
            Dim area = XL.AutoFilter.Range
            For Each r In XL.AutoFilter.HiddenRows.ToList()
                r.WorksheetRow().Unhide()
            Next
            XL.AutoFilter.Clear()
            area.SetAutoFilter()
        End Sub

        ''' <summary>Protects the sheet (with the password unless it is empty); cells whose Locked
        ''' is False stay editable. Only Password is used.</summary>
        Public Sub Protect(Optional Password As Object = Nothing, Optional DrawingObjects As Object = Nothing,
                           Optional Contents As Object = Nothing, Optional Scenarios As Object = Nothing,
                           Optional UserInterfaceOnly As Object = Nothing)
            Dim pwd As String = If(Password Is Nothing OrElse TypeOf Password Is System.Reflection.Missing, "", CStr(Password))
            If pwd = "" Then XL.Protect() Else XL.Protect(pwd)
        End Sub
    End Class

    Public Class PageSetup
        Private ReadOnly _xs As IXLWorksheet

        Friend Sub New(xs As IXLWorksheet)
            _xs = xs
        End Sub

        ''' <summary>One print area, as an address such as "$A$1:$O$20" (Range.Address).</summary>
        Public WriteOnly Property PrintArea As String
            Set(value As String)
                _xs.PageSetup.PrintAreas.Clear()
                If Not String.IsNullOrEmpty(value) Then _xs.PageSetup.PrintAreas.Add(value)
            End Set
        End Property
    End Class

End Namespace
