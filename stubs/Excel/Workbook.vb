' Stand-in for the Microsoft.Office.Interop.Excel assembly, written for this project (it is not
' Microsoft's interop assembly and needs no COM or Excel): plain classes that do the work through
' ClosedXML. This file: Workbook and Sheets (Worksheets).

Imports System.IO
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Class Workbook
        Private ReadOnly _app As Application
        Private _source As MemoryStream
        Private _fullName As String
        Private ReadOnly _sheets As Sheets
        Friend XL As XLWorkbook

        Friend Sub New(app As Application, xl As XLWorkbook, source As MemoryStream, fullName As String)
            _app = app
            Me.XL = xl
            _source = source
            _fullName = fullName
            _sheets = New Sheets(Me)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return _app
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return _sheets
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return _fullName
            End Get
        End Property

        ''' <summary>Writes a real .xlsx through ClosedXML. ".xlsx" is added unless the name already
        ''' ends in .xlsx or .xlsm, as the callers expect (they build "name.xlsx" themselves). The path
        ''' goes through System.IO as given, like the program's own File calls; a missing parent
        ''' folder is created. An existing file is replaced (DisplayAlerts makes no difference).
        ''' The other arguments are accepted and ignored.</summary>
        Public Sub SaveAs(Optional Filename As Object = Nothing, Optional FileFormat As Object = Nothing,
                          Optional Password As Object = Nothing, Optional WriteResPassword As Object = Nothing,
                          Optional ReadOnlyRecommended As Object = Nothing, Optional CreateBackup As Object = Nothing,
                          Optional AccessMode As Object = Nothing, Optional ConflictResolution As Object = Nothing,
                          Optional AddToMru As Object = Nothing, Optional TextCodepage As Object = Nothing,
                          Optional TextVisualLayout As Object = Nothing, Optional Local As Object = Nothing)
            Dim path As String
            If Filename Is Nothing OrElse TypeOf Filename Is System.Reflection.Missing Then
                path = FullName
            Else
                path = CStr(Filename)
            End If
            If Not path.EndsWith(".xlsx", StringComparison.OrdinalIgnoreCase) AndAlso
               Not path.EndsWith(".xlsm", StringComparison.OrdinalIgnoreCase) Then
                path &= ".xlsx"
            End If
            Dim dir As String = System.IO.Path.GetDirectoryName(path)
            If Not String.IsNullOrEmpty(dir) AndAlso Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
            ' ClosedXML rewrites a copy of the workbook it loaded, so it needs a stream it can also
            ' read; the finished bytes are then written in one go.
            Using ms As New MemoryStream()
                XL.SaveAs(ms)
                File.WriteAllBytes(path, ms.ToArray())
            End Using
            _fullName = System.IO.Path.GetFullPath(path)
        End Sub

        ''' <summary>Closes without saving (the arguments are accepted and ignored).</summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing, Optional Filename As Object = Nothing,
                         Optional RouteWorkbook As Object = Nothing)
            If XL Is Nothing Then Return
            XL.Dispose()
            XL = Nothing
            If _source IsNot Nothing Then _source.Dispose()
            _source = Nothing
            _app.Workbooks.Remove(Me)
        End Sub
    End Class

    Public Class Sheets
        Private ReadOnly _book As Workbook
        Private ReadOnly _wrappers As New Dictionary(Of IXLWorksheet, Worksheet)

        Friend Sub New(book As Workbook)
            _book = book
        End Sub

        ''' <summary>A sheet by name (case-insensitive) or by 1-based position. Returns Object, as
        ''' the interop assembly does.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                Dim xs As IXLWorksheet
                If TypeOf Index Is String Then
                    xs = _book.XL.Worksheet(CStr(Index))
                Else
                    xs = _book.XL.Worksheet(CInt(Index))
                End If
                Return Wrap(xs)
            End Get
        End Property

        Friend Function Wrap(xs As IXLWorksheet) As Worksheet
            Dim w As Worksheet = Nothing
            If Not _wrappers.TryGetValue(xs, w) Then
                w = New Worksheet(_book, xs)
                _wrappers.Add(xs, w)
            End If
            Return w
        End Function
    End Class

End Namespace
