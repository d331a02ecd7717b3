Imports DataGridViewAutoFilter
Imports MySqlConnector


Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks that the active tab's process exists and asks for a name. It then stores a new
    ''' subchapter and redraws the subchapter grid as four columns of buttons.
    ''' </summary>
    Sub Añadir_subcapitulo(ByVal sender As Button, ByVal e As MouseEventArgs)

        Dim cc As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim obj_encabezado As New Button

        For Each ctrl As Control In ObtenerControles(Of Button)(spc_encabezado_principal)

            If ctrl.Name = "Añadir_subcapitulo" Then
                obj_encabezado = DirectCast(ctrl, Button)
            End If

        Next

        Dim tc_global As New TabControl
        tc_global = seleccionar_tcinicio(spc_gestion_principal)
        Dim tp_principal As New TabPage
        tp_principal = seleccionar_tabpage_activo(tc_global)
        ' The process id is the tab page name before the first "#". That text must convert to
        ' Integer.
        Dim id_proceso As Integer = tp_principal.Name.Split("#")(0)

        Dim test_proceso As String = cc.consulta_string("SELECT id_proceso_seleccion FROM cptcn_proceso_seleccion WHERE id_proceso_seleccion = " & id_proceso, "id_proceso_seleccion")
        Dim bool_proceso As Boolean = False

        ' A numeric result means a cptcn_proceso_seleccion row with that id was found. Otherwise
        ' the method does nothing.
        If IsNumeric(test_proceso) Then

            bool_proceso = True

        End If

        If bool_proceso Then

            Dim _subcapitulo_name As String = ""
            _subcapitulo_name = InputBox("Introduce un nombre válido", "SUBCAPITULO", "Introduce nombre subcapitulo")

            ' Cancelling the dialog returns "", and leaving the default prompt text counts as no
            ' name. Both stop the method.
            If _subcapitulo_name = "" Or _subcapitulo_name = "Introduce nombre subcapitulo" Then

                MsgBox("El nombre introducido o el asunto no es válido, proceso cancelado", MsgBoxStyle.OkOnly, "SUBCAPITULO")
                Exit Sub

            End If

            ' Backslashes and single quotes are doubled so the name stays inside the quoted MySQL
            ' literal.
            Dim sc_id As Integer = cc.ejecutar_insert("INSERT INTO cptcn_subcapitulos (cod_subcapitulo, id_proceso_seleccion, e_crear, f_crear) VALUES 
('" & _subcapitulo_name.Replace("\", "\\").Replace("'", "''") & "', " & id_proceso & ", " & _auth_id & ", Now())")
            ' The value returned by the insert is used as the new row's id, so the subchapter
            ' starts as its own grouping.
            Dim enl_update As Integer = cc.ejecutar_update("UPDATE cptcn_subcapitulos SET id_agrupacion = " & sc_id & " WHERE id_subcapitulo = " & sc_id)
            Dim subcapitulo As New GroupBox
            ' The structure panel is put back first so that the group box below can be found in
            ' the tab page.
            restaurar_estructura()

            ' If no group box is named "subcapitulo", the new unattached GroupBox receives the
            ' grid.
            For Each ctrl As Control In ObtenerControles(Of GroupBox)(tp_principal)

                If ctrl.Name = "subcapitulo" Then
                    subcapitulo = DirectCast(ctrl, GroupBox)
                    Exit For

                End If

            Next

            Dim subcapitulos As New DataTable

            ' The list includes the subchapter just inserted, because the query runs after the
            ' insert.
            subcapitulos = cc.consulta_datatable("SELECT id_subcapitulo, cod_subcapitulo FROM cptcn_subcapitulos WHERE f_eliminar IS NULL AND id_proceso_seleccion = " & id_proceso)

            ' Only the first TableLayoutPanel found is removed, and Exit For stops after it.
            For Each ctrl As Control In ObtenerControles(Of TableLayoutPanel)(subcapitulo)

                subcapitulo.Controls.Remove(ctrl)
                Exit For

            Next

            Dim tlp_subcapitulo As New TableLayoutPanel

            tlp_subcapitulo.AutoScroll = True
            tlp_subcapitulo.Name = "SUBCAPITULOS"
            tlp_subcapitulo.ColumnCount = 4
            ' This is the ceiling of count / 4. Counts of 9, 8 and 0 give 3, 2 and 0 rows.
            tlp_subcapitulo.RowCount = If(subcapitulos.Rows.Count Mod 4 <> 0, (subcapitulos.Rows.Count \ 4) + 1, subcapitulos.Rows.Count \ 4)

            For i As Integer = 0 To tlp_subcapitulo.ColumnCount - 1

                ' Each column gets the same percent weight (4), so the four columns split the
                ' width equally.
                tlp_subcapitulo.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, tlp_subcapitulo.ColumnCount))

            Next

            For i As Integer = 0 To tlp_subcapitulo.RowCount - 1

                tlp_subcapitulo.RowStyles.Add(New RowStyle(SizeType.Absolute, 25.0F))

            Next

            tlp_subcapitulo.Dock = DockStyle.Fill
            tlp_subcapitulo.AutoScroll = True

            Dim indice_row As Integer = 0
            Dim indice_column As Integer = 0

            For Each row In subcapitulos.Rows

                Dim tbtn_subcapitulo As New Button

                tbtn_subcapitulo = crear_cuadro_herramienta(5, row("id_subcapitulo"), row("cod_subcapitulo"), 2, 1)
                tbtn_subcapitulo.Dock = DockStyle.Fill
                AddHandler tbtn_subcapitulo.MouseDown, AddressOf seleccionar_boton_estructura

                Dim herramienta As New ToolTip

                herramienta.SetToolTip(tbtn_subcapitulo, row("cod_subcapitulo"))

                tlp_subcapitulo.Controls.Add(tbtn_subcapitulo, indice_column, indice_row)

                ' Buttons fill row by row. The sixth button (index 5) lands in row 1, column 1.
                If indice_column >= 3 Then

                    indice_column = 0
                    indice_row += 1

                Else

                    indice_column += 1

                End If

            Next

            subcapitulo.Controls.Add(tlp_subcapitulo)

            ' Every child of the group box is reset to the regular style of the group's font.
            For Each ctrl As Control In subcapitulo.Controls

                ctrl.Font = New Drawing.Font(subcapitulo.Font, FontStyle.Regular)

            Next

            MsgBox("Se ha añadido un nuevo subcapitulo", MsgBoxStyle.OkOnly)

        End If

    End Sub

    ''' <summary>
    ''' Follows the same flow as Añadir_subcapitulo without inserting anything. It redraws the
    ''' "categoria" group with one button per category.
    ''' </summary>
    Sub Actualizar_categorias(ByVal sender As Button, ByVal e As MouseEventArgs)

        Dim cc As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tc_global As New TabControl
        tc_global = seleccionar_tcinicio(spc_gestion_principal)
        Dim tp_principal As New TabPage
        tp_principal = seleccionar_tabpage_activo(tc_global)
        Dim id_proceso As Integer = tp_principal.Name.Split("#")(0)

        Dim test_proceso As String = cc.consulta_string("SELECT id_proceso_seleccion FROM cptcn_proceso_seleccion WHERE id_proceso_seleccion = " & id_proceso, "id_proceso_seleccion")
        Dim bool_proceso As Boolean = False

        If IsNumeric(test_proceso) Then

            bool_proceso = True

        End If

        If bool_proceso Then

            Dim categoria_group As New GroupBox
            restaurar_estructura()

            For Each ctrl As Control In ObtenerControles(Of GroupBox)(tp_principal)

                If ctrl.Name = "categoria" Then
                    categoria_group = DirectCast(ctrl, GroupBox)
                    Exit For

                End If

            Next

            Dim categorias As New DataTable

            ' Categories are not filtered by process. Every row without f_eliminar is shown.
            categorias = cc.consulta_datatable("SELECT id_categoria, descripcion FROM cptcn_categorias WHERE f_eliminar IS NULL")

            For Each ctrl As Control In ObtenerControles(Of TableLayoutPanel)(categoria_group)

                categoria_group.Controls.Remove(ctrl)
                Exit For

            Next

            Dim tlp_categoria As New TableLayoutPanel

            tlp_categoria.AutoScroll = True
            tlp_categoria.Name = "CATEGORIA"
            tlp_categoria.ColumnCount = 4
            ' The rows are the ceiling of count / 4. For example, 5 categories give 2 rows.
            tlp_categoria.RowCount = If(categorias.Rows.Count Mod 4 <> 0, (categorias.Rows.Count \ 4) + 1, categorias.Rows.Count \ 4)

            For i As Integer = 0 To tlp_categoria.ColumnCount - 1

                tlp_categoria.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, tlp_categoria.ColumnCount))

            Next

            For i As Integer = 0 To tlp_categoria.RowCount - 1

                tlp_categoria.RowStyles.Add(New RowStyle(SizeType.Absolute, 25.0F))

            Next

            tlp_categoria.Dock = DockStyle.Fill
            tlp_categoria.AutoScroll = True

            Dim indice_row As Integer = 0
            Dim indice_column As Integer = 0

            For Each row In categorias.Rows

                Dim tbtn_categoria As New Button

                tbtn_categoria = crear_cuadro_herramienta(5, row("id_categoria"), row("descripcion"), 3, 1)
                tbtn_categoria.Dock = DockStyle.Fill
                AddHandler tbtn_categoria.MouseDown, AddressOf seleccionar_boton_estructura

                Dim herramienta As New ToolTip

                herramienta.SetToolTip(tbtn_categoria, row("descripcion"))

                tlp_categoria.Controls.Add(tbtn_categoria, indice_column, indice_row)

                ' Placement is row by row, four buttons per row.
                If indice_column >= 3 Then

                    indice_column = 0
                    indice_row += 1

                Else

                    indice_column += 1

                End If

            Next

            categoria_group.Controls.Add(tlp_categoria)

            For Each ctrl As Control In categoria_group.Controls

                ctrl.Font = New Drawing.Font(categoria_group.Font, FontStyle.Regular)

            Next

            MsgBox("Se han actualizado las categorias", MsgBoxStyle.OkOnly)

        End If

    End Sub

    ''' <summary>
    ''' When Categorías, Documentación or Subperiodos replaced the left panel of a process tab, the
    ''' structure panel that configurar_proyecto kept in Panel1.Tag is put back in its place.
    ''' </summary>
    Private Sub restaurar_estructura()
        Dim spc_proceso As SplitContainer = seleccinar_splitcontainer_activo()
        ' Nothing happens unless the Tag holds a TableLayoutPanel that is not already shown. Clear
        ' detaches the current controls without disposing them.
        If TypeOf spc_proceso.Panel1.Tag Is TableLayoutPanel AndAlso Not spc_proceso.Panel1.Controls.Contains(spc_proceso.Panel1.Tag) Then
            spc_proceso.Panel1.Controls.Clear()
            spc_proceso.Panel1.Controls.Add(spc_proceso.Panel1.Tag)
        End If
    End Sub

End Class
