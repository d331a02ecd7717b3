Partial Public Class ConsultasCaptador

    'Formato por defecto de la rejilla de resultados del filtro de candidatos
    Public Enum filtro_invisible_defecto As Integer
        Ocultar_con_filtro_inicial = 7
    End Enum

    ''' <summary>
    ''' Colorea las columnas de documentos ('subido', 'adjunto', 'error') como los botones de
    ''' Enviar_email.color_documentos_adjuntos y tacha las líneas anuladas.
    ''' </summary>
    Public Sub formato_dtg_empleados_alta(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        For Each row As DataGridViewRow In sender.Rows
            For Each celda As DataGridViewCell In row.Cells
                Select Case celda.Value.ToString
                    Case "subido"
                        celda.Style.BackColor = Color.PaleTurquoise
                    Case "adjunto"
                        celda.Style.BackColor = Color.PaleGoldenrod
                    Case "error"
                        celda.Style.BackColor = Color.LightPink
                End Select
            Next
        Next
        If sender.Columns.Contains("Anulado") Then dgv_DataBindingComplete_empleado_anulado(sender, e)
    End Sub

    Public Sub dtg_empleados_ajustar_contenido(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        redimensionar_grid(sender)
    End Sub

    'Ajusta columnas y filas al contenido
    Public Shared Sub redimensionar_grid(dgv As DataGridView)
        dgv.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
        dgv.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)
    End Sub
End Class
