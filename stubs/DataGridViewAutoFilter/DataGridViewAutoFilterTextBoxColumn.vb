' Stand-in written for this project, not the original DataGridViewAutoFilter library (Microsoft's
' sample of that name), which can't be had here. Its own code, with only what SeleccionPersonal
' uses: the program builds DataGridViewAutoFilterTextBoxColumn columns (DataPropertyName,
' Name, HeaderText, Visible) on grids bound to a BindingSource over a DataTable.
'
' Each column's header shows a drop-down button. Clicking it lists "(Todos)", the column's
' distinct values (those left by the filters of the other columns) and "(Vacías)" when some
' are empty; choosing a value filters the grid's BindingSource on the column's DataPropertyName.
' The filters of several columns combine with AND; "(Todos)" removes the column's filter.
' Clicking the header outside the button sorts by the column, as usual.
' The filter can also be applied from code (tests):
'     CType(column.HeaderCell, DataGridViewAutoFilterColumnHeaderCell).ApplyFilter("value")
' The header cells own BindingSource.Filter: it is the AND of their filters.

Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Globalization
Imports System.Windows.Forms

Namespace DataGridViewAutoFilter

    ''' <summary>A text box column whose header offers a filter over the column's values.</summary>
    Public Class DataGridViewAutoFilterTextBoxColumn
        Inherits DataGridViewTextBoxColumn

        Private _grid As DataGridView

        Public Sub New()
            MyBase.New()
            HeaderCell = New DataGridViewAutoFilterColumnHeaderCell()
            ' Header clicks are handled below, so that a click on the drop-down button does not sort.
            SortMode = DataGridViewColumnSortMode.Programmatic
        End Sub

        Protected Overrides Sub OnDataGridViewChanged()
            MyBase.OnDataGridViewChanged()
            If _grid IsNot Nothing Then RemoveHandler _grid.ColumnHeaderMouseClick, AddressOf Grid_ColumnHeaderMouseClick
            _grid = DataGridView
            If _grid IsNot Nothing Then AddHandler _grid.ColumnHeaderMouseClick, AddressOf Grid_ColumnHeaderMouseClick
        End Sub

        ' e.X and e.Y are relative to the header cell.
        Private Sub Grid_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
            If DataGridView Is Nothing OrElse e.ColumnIndex <> Index OrElse e.Button <> MouseButtons.Left Then Return
            Dim cell = TryCast(HeaderCell, DataGridViewAutoFilterColumnHeaderCell)
            Dim headerSize = DataGridView.GetCellDisplayRectangle(Index, -1, False).Size
            If cell IsNot Nothing AndAlso cell.FilteringAvailable AndAlso
               cell.DropDownButtonBounds(headerSize).Contains(e.X, e.Y) Then
                cell.ShowDropDownList()
            Else
                Dim direction = ListSortDirection.Ascending
                If DataGridView.SortedColumn Is Me AndAlso DataGridView.SortOrder = SortOrder.Ascending Then
                    direction = ListSortDirection.Descending
                End If
                Try
                    DataGridView.Sort(Me, direction)
                Catch ex As InvalidOperationException
                    ' The data source can't sort (or the column is not bound): leave the order.
                End Try
            End If
        End Sub

    End Class

    ''' <summary>Header cell of a DataGridViewAutoFilterTextBoxColumn: drop-down button and filter.</summary>
    Public Class DataGridViewAutoFilterColumnHeaderCell
        Inherits DataGridViewColumnHeaderCell

        ''' <summary>List entry that removes the column's filter.</summary>
        Public Const TodosText As String = "(Todos)"
        ''' <summary>List entry that keeps the rows whose value in the column is empty or null.</summary>
        Public Const VaciasText As String = "(Vacías)"

        Private Const ButtonWidth As Integer = 16
        Private Const ButtonMargin As Integer = 4
        Private Const MaxListLines As Integer = 20

        Private _filterValue As String = TodosText
        Private _filterExpression As String = ""
        Private _list As ListBox

        Public Sub New()
            MyBase.New()
            ' Keep the header text clear of the button.
            Style.Padding = New Padding(0, 0, ButtonWidth + ButtonMargin, 0)
        End Sub

        Private ReadOnly Property Column As DataGridViewColumn
            Get
                Return OwningColumn
            End Get
        End Property

        ''' <summary>The grid's BindingSource when it can filter, else Nothing.</summary>
        Private Function GetBindingSource() As BindingSource
            If DataGridView Is Nothing Then Return Nothing
            Dim bs = TryCast(DataGridView.DataSource, BindingSource)
            If bs Is Nothing OrElse Not bs.SupportsFiltering Then Return Nothing
            Return bs
        End Function

        ''' <summary>True when the grid is bound to a filtering BindingSource and the column to a field.</summary>
        Friend ReadOnly Property FilteringAvailable As Boolean
            Get
                Return Column IsNot Nothing AndAlso Not String.IsNullOrEmpty(Column.DataPropertyName) AndAlso
                       GetBindingSource() IsNot Nothing
            End Get
        End Property

        ''' <summary>The drop-down button's rectangle, relative to a header cell of the given size.</summary>
        Friend Function DropDownButtonBounds(cellSize As Size) As Rectangle
            Dim h = Math.Max(4, Math.Min(cellSize.Height - 4, ButtonWidth + 2))
            Return New Rectangle(cellSize.Width - ButtonWidth - ButtonMargin, (cellSize.Height - h) \ 2, ButtonWidth, h)
        End Function

        Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle,
                                      rowIndex As Integer, dataGridViewElementState As DataGridViewElementStates,
                                      value As Object, formattedValue As Object, errorText As String,
                                      cellStyle As DataGridViewCellStyle,
                                      advancedBorderStyle As DataGridViewAdvancedBorderStyle,
                                      paintParts As DataGridViewPaintParts)
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, dataGridViewElementState, value,
                         formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
            If Not FilteringAvailable OrElse cellBounds.Width < ButtonWidth + 2 * ButtonMargin Then Return
            Dim r = DropDownButtonBounds(cellBounds.Size)
            r.Offset(cellBounds.Location)
            ControlPaint.DrawComboButton(graphics, r, If(_filterExpression.Length > 0, ButtonState.Checked, ButtonState.Normal))
        End Sub

        ''' <summary>
        ''' The drop-down list's entries: TodosText, the column's distinct values as the grid shows
        ''' them (among the rows the other columns' filters leave), and VaciasText when some are empty.
        ''' </summary>
        Public Function GetFilterValues() As String()
            Dim result As New List(Of String) From {TodosText}
            Dim hasBlanks As Boolean
            For Each entry In DistinctValues(hasBlanks)
                result.Add(entry.Key)
            Next
            If hasBlanks Then result.Add(VaciasText)
            Return result.ToArray()
        End Function

        ''' <summary>
        ''' Filters the grid's BindingSource to the rows whose value in this column shows as
        ''' <paramref name="value"/> (an entry of GetFilterValues), keeping the other columns'
        ''' filters. TodosText (or Nothing/"") removes this column's filter; VaciasText keeps the
        ''' empty values.
        ''' </summary>
        Public Sub ApplyFilter(value As String)
            Dim bs = GetBindingSource()
            If bs Is Nothing OrElse Column Is Nothing OrElse String.IsNullOrEmpty(Column.DataPropertyName) Then
                Throw New InvalidOperationException("Filtering needs a column with DataPropertyName on a grid whose DataSource is a BindingSource that supports filtering.")
            End If

            Dim columnRef = "[" & Column.DataPropertyName.Replace("\", "\\").Replace("]", "\]") & "]"
            Dim expression As String
            If String.IsNullOrEmpty(value) OrElse value = TodosText Then
                value = TodosText
                expression = ""
            ElseIf value = VaciasText Then
                expression = "LEN(ISNULL(CONVERT(" & columnRef & ", 'System.String'), '')) = 0"
            Else
                Dim raw As List(Of Object) = Nothing
                For Each entry In DistinctValues(False)
                    If entry.Key = value Then raw = entry.Value : Exit For
                Next
                If raw Is Nothing Then
                    Throw New ArgumentException("'" & value & "' is not a value of column " & Column.Name & ".", NameOf(value))
                End If
                Dim parts As New List(Of String)
                For Each v In raw
                    parts.Add(Condition(columnRef, v))
                Next
                expression = String.Join(" OR ", parts)
            End If

            _filterValue = value
            _filterExpression = expression
            Dim filter = ComposeFilter(DataGridView, Nothing)
            If filter.Length = 0 Then
                bs.RemoveFilter()
            Else
                bs.Filter = filter
            End If
            DataGridView.InvalidateCell(Column.Index, -1)
        End Sub

        ''' <summary>Shows the list of GetFilterValues under the header; choosing an entry applies it.</summary>
        Public Sub ShowDropDownList()
            HideDropDownList()
            Dim grid = DataGridView
            If grid Is Nothing OrElse Not FilteringAvailable Then Return

            Dim values = GetFilterValues()
            Dim lb As New ListBox With {.IntegralHeight = False, .Font = grid.Font}
            lb.Items.AddRange(values)
            lb.SelectedIndex = Math.Max(0, Array.IndexOf(values, _filterValue))

            Dim header = grid.GetCellDisplayRectangle(Column.Index, -1, False)
            Dim width = header.Width
            For Each v In values
                width = Math.Max(width, TextRenderer.MeasureText(v, lb.Font).Width + SystemInformation.VerticalScrollBarWidth + 8)
            Next
            width = Math.Min(width, Math.Max(header.Width, grid.ClientSize.Width))
            Dim lines = Math.Min(values.Length, MaxListLines)
            Dim height = lines * lb.ItemHeight + 4
            Dim room = grid.ClientSize.Height - header.Bottom
            If height > room Then height = Math.Max(room, 3 * lb.ItemHeight + 4)
            Dim left = header.Left
            If left + width > grid.ClientSize.Width Then left = Math.Max(0, grid.ClientSize.Width - width)
            lb.SetBounds(left, header.Bottom, width, height)

            AddHandler lb.MouseClick, AddressOf List_MouseClick
            AddHandler lb.KeyDown, AddressOf List_KeyDown
            AddHandler lb.LostFocus, AddressOf List_LostFocus
            _list = lb
            grid.Controls.Add(lb)
            lb.BringToFront()
            lb.Focus()
        End Sub

        Private Sub List_MouseClick(sender As Object, e As MouseEventArgs)
            Dim lb = DirectCast(sender, ListBox)
            If lb.IndexFromPoint(e.Location) >= 0 Then ChooseFromList(lb)
        End Sub

        Private Sub List_KeyDown(sender As Object, e As KeyEventArgs)
            Select Case e.KeyCode
                Case Keys.Enter
                    ChooseFromList(DirectCast(sender, ListBox))
                    e.Handled = True
                Case Keys.Escape
                    HideDropDownList()
                    e.Handled = True
            End Select
        End Sub

        Private Sub List_LostFocus(sender As Object, e As EventArgs)
            HideDropDownList()
        End Sub

        Private Sub ChooseFromList(lb As ListBox)
            Dim chosen = TryCast(lb.SelectedItem, String)
            Dim grid = DataGridView
            HideDropDownList()
            If chosen IsNot Nothing Then ApplyFilter(chosen)
            If grid IsNot Nothing Then grid.Focus()
        End Sub

        Private Sub HideDropDownList()
            Dim lb = _list
            If lb Is Nothing Then Return
            _list = Nothing
            RemoveHandler lb.LostFocus, AddressOf List_LostFocus
            If lb.Parent IsNot Nothing Then lb.Parent.Controls.Remove(lb)
            ' Disposed later: this may run inside one of the list's own event handlers.
            If DataGridView IsNot Nothing AndAlso DataGridView.IsHandleCreated Then
                DataGridView.BeginInvoke(New MethodInvoker(AddressOf lb.Dispose))
            Else
                lb.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' The column's distinct non-empty values among the rows the other columns' filters leave,
        ''' keyed by the text the grid shows, in value order; each with the raw values showing so.
        ''' </summary>
        Private Function DistinctValues(ByRef hasBlanks As Boolean) As List(Of KeyValuePair(Of String, List(Of Object)))
            hasBlanks = False
            Dim groups As New Dictionary(Of String, List(Of Object))
            Dim order As New List(Of String)
            Dim bs = GetBindingSource()
            If bs Is Nothing OrElse Column Is Nothing OrElse String.IsNullOrEmpty(Column.DataPropertyName) Then
                Return New List(Of KeyValuePair(Of String, List(Of Object)))
            End If
            Dim field = Column.DataPropertyName

            Dim rawValues As New List(Of Object)
            Dim view = TryCast(bs.List, DataView)
            If view IsNot Nothing Then
                If view.Table IsNot Nothing AndAlso view.Table.Columns.Contains(field) Then
                    Dim others As New DataView(view.Table, ComposeFilter(DataGridView, Me), "", DataViewRowState.CurrentRows)
                    For Each row As DataRowView In others
                        rawValues.Add(row.Row(field))
                    Next
                End If
            Else
                ' Another filtering list: the values of the rows it shows now.
                Dim prop = bs.GetItemProperties(Nothing).Find(field, True)
                If prop IsNot Nothing Then
                    For Each item In bs.List
                        rawValues.Add(prop.GetValue(item))
                    Next
                End If
            End If

            For Each v In rawValues
                If v Is Nothing OrElse TypeOf v Is DBNull OrElse (TypeOf v Is String AndAlso CStr(v).Length = 0) Then
                    hasBlanks = True
                    Continue For
                End If
                Dim shown = FormatValue(v)
                Dim list As List(Of Object) = Nothing
                If Not groups.TryGetValue(shown, list) Then
                    list = New List(Of Object)
                    groups.Add(shown, list)
                    order.Add(shown)
                End If
                If Not list.Contains(v) Then list.Add(v)
            Next

            Dim result As New List(Of KeyValuePair(Of String, List(Of Object)))
            For Each shown In order
                result.Add(New KeyValuePair(Of String, List(Of Object))(shown, groups(shown)))
            Next
            result.Sort(Function(a, b) CompareEntries(a, b))
            Return result
        End Function

        Private Shared Function CompareEntries(a As KeyValuePair(Of String, List(Of Object)), b As KeyValuePair(Of String, List(Of Object))) As Integer
            Dim x = a.Value(0), y = b.Value(0)
            If x.GetType() Is y.GetType() AndAlso TypeOf x Is IComparable Then
                Dim c = DirectCast(x, IComparable).CompareTo(y)
                If c <> 0 Then Return c
            End If
            Return String.Compare(a.Key, b.Key, StringComparison.CurrentCulture)
        End Function

        ''' <summary>The text the grid shows for a value of this column.</summary>
        Private Function FormatValue(v As Object) As String
            Dim format = Column.DefaultCellStyle.Format
            Dim provider As IFormatProvider = Column.DefaultCellStyle.FormatProvider
            If String.IsNullOrEmpty(format) AndAlso DataGridView IsNot Nothing Then
                format = DataGridView.DefaultCellStyle.Format
                If provider Is Nothing Then provider = DataGridView.DefaultCellStyle.FormatProvider
            End If
            If provider Is Nothing Then provider = CultureInfo.CurrentCulture
            Dim f = TryCast(v, IFormattable)
            If f IsNot Nothing AndAlso Not String.IsNullOrEmpty(format) Then Return f.ToString(format, provider)
            Return Convert.ToString(v, provider)
        End Function

        ''' <summary>A DataView filter condition: the column equals the value.</summary>
        Private Shared Function Condition(columnRef As String, v As Object) As String
            Dim inv = CultureInfo.InvariantCulture
            Select Case Type.GetTypeCode(v.GetType())
                Case TypeCode.String, TypeCode.Char
                    Return columnRef & " = '" & Convert.ToString(v, inv).Replace("'", "''") & "'"
                Case TypeCode.DateTime
                    Return columnRef & " = #" & DirectCast(v, DateTime).ToString("yyyy-MM-ddTHH:mm:ss.fffffff", inv) & "#"
                Case TypeCode.Boolean
                    Return columnRef & " = " & If(DirectCast(v, Boolean), "true", "false")
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32,
                     TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Decimal
                    Return columnRef & " = " & Convert.ToString(v, inv)
                Case TypeCode.Double, TypeCode.Single
                    Dim d = Convert.ToDouble(v, inv)
                    If Not Double.IsNaN(d) AndAlso Not Double.IsInfinity(d) Then
                        Return columnRef & " = " & d.ToString("R", inv)
                    End If
            End Select
            ' Other types (TimeSpan from MySQL TIME, Guid, ...): compare as text, written the way
            ' the DataView expression CONVERT writes it (XmlConvert form for TimeSpan).
            Dim asText = If(TypeOf v Is TimeSpan, Xml.XmlConvert.ToString(DirectCast(v, TimeSpan)), Convert.ToString(v, inv))
            Return "CONVERT(" & columnRef & ", 'System.String') = '" & asText.Replace("'", "''") & "'"
        End Function

        ''' <summary>AND of the filters of the grid's auto-filter columns, leaving out <paramref name="except"/>.</summary>
        Private Shared Function ComposeFilter(grid As DataGridView, except As DataGridViewAutoFilterColumnHeaderCell) As String
            Dim parts As New List(Of String)
            If grid IsNot Nothing Then
                For Each col As DataGridViewColumn In grid.Columns
                    Dim cell = TryCast(col.HeaderCell, DataGridViewAutoFilterColumnHeaderCell)
                    If cell IsNot Nothing AndAlso cell IsNot except AndAlso cell._filterExpression.Length > 0 Then
                        parts.Add("(" & cell._filterExpression & ")")
                    End If
                Next
            End If
            Return String.Join(" AND ", parts)
        End Function

        Public Overrides Function Clone() As Object
            Dim copy = DirectCast(MyBase.Clone(), DataGridViewAutoFilterColumnHeaderCell)
            copy._filterValue = TodosText
            copy._filterExpression = ""
            copy._list = Nothing
            Return copy
        End Function

    End Class

End Namespace
