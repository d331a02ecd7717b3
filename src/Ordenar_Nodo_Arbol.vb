''' <summary>
''' Shows the rows of dt in a grid where the user types a new position into nuevo_orden for each
''' node. On clicking bt_ordenar, it checks that the new numbers are complete, distinct and match
''' the current numbers. It then writes each row's new position to cptcn_nodo_estructura through
''' ConsultasCaptador. The caller must set dt, the ids and _auth_id before the form loads.
''' </summary>
Public Class Ordenar_Nodo_Arbol
    Public dt As DataTable
    Public trw As TreeView
    Public _auth_id As String
    Public _permisos As ArrayList
    Public id_asunto_, id_cliente_ As Integer
    Private Sub Ordenar_Nodo_Arbol_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' dt must already hold the columns id_estructura, orden_actual, nombre and nuevo_orden,
        ' and only nuevo_orden is left editable.
        dtg_orden.DataSource = dt
        dtg_orden.Columns("id_estructura").ReadOnly = True
        dtg_orden.Columns("orden_actual").ReadOnly = True
        dtg_orden.Columns("nombre").ReadOnly = True
        dtg_orden.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        dtg_orden.Columns("orden_actual").Width = 50  ' Puedes ajustar este valor según tus preferencias
        dtg_orden.Columns("id_estructura").Width = 75  ' Puedes ajustar este valor según tus preferencias
        ' This second assignment to orden_actual replaces the 50 set above, so the column ends at
        ' 70.
        dtg_orden.Columns("orden_actual").Width = 70  ' Puedes ajustar este valor según tus preferencias
        dtg_orden.Columns("nuevo_orden").Width = 75  ' Puedes ajustar este valor según tus preferencias
        ' Without the blank new row, every row read in bt_ordenar_Click is a data row and not an
        ' empty placeholder.
        dtg_orden.AllowUserToAddRows = False
    End Sub

    Private Sub dtg_orden_KeyPress(sender As Object, e As KeyPressEventArgs) Handles dtg_orden.KeyPress
        If IsNumeric(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    'Evento que restringe introducir letras en la celda de la grilla
    Private Sub dtg_orden_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles dtg_orden.EditingControlShowing
        ' The grid reuses its editing control, so the handler is removed before it is added to
        ' keep Valid attached only once.
        RemoveHandler e.Control.KeyPress, New KeyPressEventHandler(AddressOf Valid)
        AddHandler e.Control.KeyPress, New KeyPressEventHandler(AddressOf Valid)
    End Sub

    'Metodo que restrigue introducir letras en la celda de la grilla
    Private Sub Valid(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        With e
            ' Only digits and backspace get through, so a minus sign or decimal point cannot be
            ' typed.
            If Char.IsDigit(CChar(.KeyChar)) OrElse .KeyChar = ControlChars.Back Then
                .Handled = False
            Else
                .Handled = True
            End If
        End With
    End Sub

    Private Sub bt_ordenar_Click(sender As Object, e As EventArgs) Handles bt_ordenar.Click
        Dim dtg_unica As New DataGridView
        Dim hs As New Hashtable
        Dim hs_compara As New Hashtable
        Dim ultimo_valor_orden_actual = 0
        Dim orden_actual_arr As New ArrayList
        Dim nuevo_orden_arr As New ArrayList
        ' This first pass rejects an empty or repeated nuevo_orden and collects the distinct
        ' orden_actual values, and the last row's orden_actual becomes the upper bound for the
        ' check below.
        For Each rows_obj In dtg_orden.Rows
            Dim orden_actual As Integer = dtg_orden.Rows(rows_obj.Index).Cells("orden_actual").Value
            If IsDBNull(dtg_orden.Rows(rows_obj.Index).Cells("nuevo_orden").Value) Then
                MsgBox("Falta algún registro. Proceso cancelado")
                Exit Sub
            End If
            Dim nuevo_orden As Integer = dtg_orden.Rows(rows_obj.Index).Cells("nuevo_orden").Value
            If orden_actual_arr.Contains(orden_actual) = False Then
                orden_actual_arr.Add(orden_actual)
                hs.Add(orden_actual, orden_actual)
            End If
            If nuevo_orden_arr.Contains(nuevo_orden) = False Then
                nuevo_orden_arr.Add(nuevo_orden)
                hs_compara.Add(nuevo_orden, nuevo_orden)
            Else
                MsgBox("Ha introducido 2 veces el mismo registro. Proceso cancelado")
                Exit Sub
            End If
            ultimo_valor_orden_actual = orden_actual
        Next
        ' Every current number must appear among the new ones, so the new numbers cover the old
        ' set.
        For Each num_grilla As Integer In orden_actual_arr
            If nuevo_orden_arr.Contains(num_grilla) = False Then
                MsgBox("Falta algún registro. Proceso cancelado")
                Exit Sub
            End If
        Next
        For i = 1 To ultimo_valor_orden_actual
            ' The check fails when a number in the range is in only one set. For example, current
            ' 1,1,3 and new 1,3,2 fail at i=2.
            If hs(i) <> hs_compara(i) Then
                MsgBox("La ordenacion no se ha realizado correctamente. Proceso cancelado")
                Exit Sub
            End If
        Next
        Dim bt As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        For Each rows In dtg_orden.Rows
            Dim nuevo_orden As Integer = dtg_orden.Rows(rows.Index).Cells("nuevo_orden").Value
            Dim id_estructura As Integer = dtg_orden.Rows(rows.Index).Cells("id_estructura").Value
            ' Each row is sent as its own UPDATE, and rows with f_eliminar set are not changed.
            bt.ejecutar_update("UPDATE cptcn_nodo_estructura SET orden = " & nuevo_orden & " WHERE f_eliminar IS NULL AND id_estructura = " & id_estructura)
        Next
        MsgBox("Se ha reordenado el nodo indicado")
        Me.Close()
    End Sub

    Private Sub bt_ordenar_f_baja_Click(sender As Object, e As EventArgs) Handles bt_ordenar_f_baja.Click

    End Sub
End Class
