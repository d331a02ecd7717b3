Imports MySqlConnector

Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

    'Segundos sin mover el ratón por los menús tras los que se cierra el programa
    Private Const segundos_inactividad As Integer = 3600

    'El temporizador de Load cuenta la inactividad cada segundo; al llegar al límite se cierra la sesión
    Private Sub tmr_cerrarprograma_Tick(sender As Object, e As EventArgs) Handles tmr_cerrarprograma.Tick
        inactividad += 1
        If inactividad >= segundos_inactividad Then
            tmr_cerrarprograma.Stop()
            Me.Close()
        End If
    End Sub

    Private Sub TCmenus_MouseMove(sender As Object, e As MouseEventArgs) Handles TCmenus.MouseMove
        inactividad = 0
    End Sub

    ''' <summary>
    ''' Rehace el árbol de estructura de la pestaña activa: el nodo raíz del proceso (id_padre nulo,
    ''' Tag "0") y, colgando de él, sus nodos hijos por orden.
    ''' </summary>
    Public Sub CrearNodoPadre()
        Dim tp As TabPage = seleccionar_tabpage_activo(seleccionar_tcinicio(spc_gestion_principal))
        Dim trw As TreeView = Nothing
        For Each t As TreeView In ObtenerControles(Of TreeView)(tp)
            trw = t
        Next
        If trw Is Nothing Then Exit Sub

        Dim dt_raiz As New DataTable
        Dim cnx As New Conexion
        Dim da As New MySqlDataAdapter("SELECT e.id_estructura, n.nombre FROM cptcn_nodo_estructura AS e LEFT JOIN cptcn_nodos AS n ON n.id_nodo = e.id_nodo 
WHERE e.id_padre IS NULL AND e.f_eliminar IS NULL AND e.id_proceso_seleccion = @id_proceso_seleccion", cnx.conexion)
        da.SelectCommand.Parameters.AddWithValue("@id_proceso_seleccion", trw.Name)
        Try
            da.Fill(dt_raiz)
        Finally
            cnx.cerrarConexion()
        End Try

        trw.Nodes.Clear()
        For Each dr As DataRow In dt_raiz.Rows
            Dim raiz As New TreeNode(dr("nombre").ToString)
            raiz.Name = dr("id_estructura").ToString
            raiz.Tag = "0"
            trw.Nodes.Add(raiz)
        Next
        If trw.Nodes.Count = 0 Then Exit Sub
        'llenartreeview cuelga los hijos de la raíz en el orden de cptcn_nodo_estructura.orden
        llenartreeview(trw, trw.Name)
        trw.Nodes(trw.Nodes.Count - 1).Expand()
    End Sub

    'Conversación del histórico (formato 6): pasa a ser la conversación activa de la ficha
    Public Sub dobleclick_historico_conversaciones(sender As DataGridView, e As DataGridViewCellEventArgs)
        If e.RowIndex < 0 Then Exit Sub
        Dim fila = sender.Rows(e.RowIndex)
        Dim tp As TabPage = seleccionar_tabpage_activo(seleccionar_tcinicio(spc_gestion_principal))
        For Each bt As Button In ObtenerControles(Of Button)(tp)
            If bt.Text.Contains("#") Or bt.Tag = "crear_conversacion" Then
                bt.Text = fila.Cells(0).Value & "# Conversación " & fila.Cells(1).FormattedValue
                bt.Font = New Font(Font.FontFamily, 12, FontStyle.Bold)
            End If
        Next
    End Sub
End Class
