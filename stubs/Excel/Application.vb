' Stand-in for the Microsoft.Office.Interop.Excel assembly, written for this project (it is not
' Microsoft's interop assembly and needs no COM or Excel): plain classes that do the work through
' ClosedXML. This file: Application, Workbooks and WorksheetFunction.
' "New Excel.Application" builds an in-process object; no Excel process exists, so Quit only closes
' the workbooks it still holds. Marshal.ReleaseComObject cannot take this object (it is not COM).

Imports System.IO
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Class Application
        Private ReadOnly _workbooks As Workbooks
        Private ReadOnly _worksheetFunction As WorksheetFunction

        ' The range last given to Range.Copy, for Range.PasteSpecial.
        Friend CopiedRange As Range

        Public Sub New()
            _workbooks = New Workbooks(Me)
            _worksheetFunction = New WorksheetFunction()
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return _workbooks
            End Get
        End Property

        Public ReadOnly Property WorksheetFunction As WorksheetFunction
            Get
                Return _worksheetFunction
            End Get
        End Property

        ' Nothing prompts, so this is only remembered.
        Public Property DisplayAlerts As Boolean = True

        ' Setting 0 or False ends copy mode, as in Excel (PasteSpecial then has nothing to paste).
        Public WriteOnly Property CutCopyMode As XlCutCopyMode
            Set(value As XlCutCopyMode)
                If value = 0 Then CopiedRange = Nothing
            End Set
        End Property

        Public Sub Quit()
            _workbooks.CloseAll()
            CopiedRange = Nothing
        End Sub
    End Class

    Public Class Workbooks
        Private ReadOnly _app As Application
        Private ReadOnly _list As New List(Of Workbook)

        Friend Sub New(app As Application)
            _app = app
        End Sub

        ''' <summary>Reads a real .xlsx. The path goes through System.IO as given (the same way the
        ''' program's own File calls see it); if no such file exists and the path has backslashes, the
        ''' path with slashes is tried.</summary>
        Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing,
                             Optional Format As Object = Nothing, Optional Password As Object = Nothing,
                             Optional WriteResPassword As Object = Nothing, Optional IgnoreReadOnlyRecommended As Object = Nothing,
                             Optional Origin As Object = Nothing, Optional Delimiter As Object = Nothing,
                             Optional Editable As Object = Nothing, Optional Notify As Object = Nothing,
                             Optional Converter As Object = Nothing, Optional AddToMru As Object = Nothing,
                             Optional Local As Object = Nothing, Optional CorruptLoad As Object = Nothing) As Workbook
            Dim path As String = Filename
            If Not File.Exists(path) AndAlso System.IO.Path.DirectorySeparatorChar = "/"c AndAlso path.Contains("\") Then
                Dim alt As String = path.Replace("\"c, "/"c)
                If File.Exists(alt) Then path = alt
            End If
            ' ClosedXML keeps reading from the stream it was loaded from when it saves, so the bytes
            ' stay in memory until Close; the file itself is not held open.
            Dim ms As New MemoryStream(File.ReadAllBytes(path))
            Dim wb As New Workbook(_app, New XLWorkbook(ms), ms, System.IO.Path.GetFullPath(path))
            _list.Add(wb)
            Return wb
        End Function

        Friend Sub Remove(wb As Workbook)
            _list.Remove(wb)
        End Sub

        Friend Sub CloseAll()
            For Each wb In _list.ToArray()
                wb.Close()
            Next
        End Sub
    End Class

    Public Class WorksheetFunction
        Friend Sub New()
        End Sub

        ''' <summary>Adds the numbers in the given ranges (text, booleans and blanks are skipped, as
        ''' Excel's SUM does) and any numeric arguments.</summary>
        Public Function Sum(ParamArray args As Object()) As Double
            Dim total As Double = 0
            For Each a In args
                If a Is Nothing OrElse TypeOf a Is System.Reflection.Missing Then Continue For
                Dim r = TryCast(a, Range)
                If r IsNot Nothing Then
                    For Each c In r.XL.CellsUsed(XLCellsUsedOptions.Contents)
                        If c.DataType = XLDataType.Number Then total += c.GetDouble()
                    Next
                ElseIf TypeOf a Is String Then
                    total += Double.Parse(CStr(a), Globalization.CultureInfo.CurrentCulture)
                Else
                    total += Convert.ToDouble(a, Globalization.CultureInfo.InvariantCulture)
                End If
            Next
            Return total
        End Function
    End Class

End Namespace
