Imports System.Windows.Forms
''' <summary>
''' Keeps the caller's subject number, auth id, permissions, an optional target grid and a company
''' id that both constructors set to "1". convertir_datagridview_to_datatable copies a grid's
''' visible data into a DataTable, and convertir_en_autofiltro calls it and then returns a newly
''' created grid.
''' </summary>
Public Class filtro_datagridview
    Public _auth_id As String
    Public _permisos As ArrayList
    Public asunto As Integer
    Public dtg As DataGridView
    Public ids As System.Collections.Hashtable = New System.Collections.Hashtable()
    Public id_empresa As String = ""
    ''' <summary>
    ''' The asunto text is converted to the Integer field on assignment, so it must hold numeric
    ''' text.
    ''' </summary>
    Public Sub New(ByVal asunto As String, ByVal _auth_id As String)
        Me.asunto = asunto
        Me._auth_id = _auth_id
        id_empresa = "1"
    End Sub
    Public Sub New(ByVal asunto As String, ByVal _auth_id As String, dtg As DataGridView)
        Me.asunto = asunto
        Me._auth_id = _auth_id
        id_empresa = "1"
        Me.dtg = dtg
    End Sub

    Public Function convertir_en_autofiltro(dtg As DataGridView) As DataGridView
        Dim dtb_tabla As System.Data.DataTable
        Dim bindingsource_dtb_tabla As System.Windows.Forms.BindingSource
        dtb_tabla = New System.Data.DataTable
        bindingsource_dtb_tabla = New System.Windows.Forms.BindingSource
        dtb_tabla = convertir_datagridview_to_datatable(dtg)

        Dim autofiltro_data As System.Windows.Forms.DataGridView
        autofiltro_data = New System.Windows.Forms.DataGridView
        Return autofiltro_data
    End Function
        ''' <summary>
        ''' Columns are created by grid column name, and cells are copied by position into the
        ''' matching column. A grid with no rows gives a table with no columns, and any exception
        ''' gives an empty table.
        ''' </summary>
        Public Function convertir_datagridview_to_datatable(dtg As DataGridView) As DataTable
        Dim dtb As New DataTable
            Dim drow As DataRow
            Dim i As Integer
            Try
                If dtg.RowCount > 0 Then
                    For Each col In dtg.Columns
                        Dim aux = New System.Data.DataColumn()
                        aux.ColumnName = col.name
                        dtb.Columns.Add(aux)
                    Next
                    i = dtg.ColumnCount
                    For Each row As DataGridViewRow In dtg.Rows
                        ' Skips the placeholder row for new entries, which holds no user data.
                        If row.IsNewRow Then Continue For
                        drow = dtb.NewRow
                        For j = 0 To i - 1
                            drow(j) = row.Cells(j).Value
                        Next
                        dtb.Rows.Add(drow)
                    Next
                End If
            Catch ex As Exception
                dtb = New DataTable
            Finally
                ' This clears only the local parameter, so the caller's grid is unaffected.
                dtg = Nothing
            End Try
            Return dtb
        End Function
End Class
