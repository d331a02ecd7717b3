' Builds and saves the per-process panels for the secondary elements of a selection process:
' categories with requested and reserve quantities, and required documentation.
' Seleccionar_secundarios_sin_caracteristicas rebuilds Panel1 of the active split container as a
' three-column grid from the element's related table, fills it with saved values and appends the
' element's action buttons. Añadir_categorias and Añadir_documentacion read back those controls
' through the names the builder gives them, "bt_<id>_requerido", "bt_<id>_reserva" and "ck_<id>".
' Saving never edits a row in place: the active row, where f_eliminar is null, is stamped closed,
' and a new row is inserted where there is something to store.
Imports MySqlConnector

Partial Public Class SeleccionPersonal
    Inherits Form

    ''' <summary>
    ''' Handles a secondary-element button whose Tag holds id_elemento_secundario. Only codes 2
    ''' (categories) and 5 (documentation) build item rows. For code 8 or any other code, the grid
    ''' holds only the action buttons, which then start at row 0 because col and fila keep their
    ''' default of 0.
    ''' </summary>
    Public Sub Seleccionar_secundarios_sin_caracteristicas(sender As Button, e As MouseEventArgs)
        'aqui el grueso del proceso

        Dim tcinicio As New TabControl
        tcinicio = seleccionar_tcinicio(spc_gestion_principal)
        ' The sender is coloured after reset_botones_secundarios runs, so the reset cannot undo
        ' its highlight.
        reset_botones_secundarios()
        sender.BackColor = Color.PaleGreen
        ' Tag is converted implicitly to Integer, so a non-numeric Tag throws here.
        Dim cod_elemento_secundario As Integer = sender.Tag
        Dim id_proceso_seleccion As Integer
        ' The process id is the part of the selected tab page's name before the first "#". If no
        ' page is selected, the id stays 0.
        For Each tpnuevo As TabPage In tcinicio.TabPages
            With tpnuevo
                If tpnuevo Is tcinicio.SelectedTab Then
                    id_proceso_seleccion = .Name.Split("#")(0)
                End If
            End With

        Next

        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dttabla As New DataTable
        dttabla = consultas.consulta_datatable("SELECT * FROM cptcn_elementos_secundarios WHERE id_elemento_secundario = " & cod_elemento_secundario)
        Dim tabla_relacionada As String = ""

        ' The element id is expected to match one row. If several rows match, the last row's table
        ' name is used.
        For Each drtabla As DataRow In dttabla.Rows
            tabla_relacionada = drtabla("tabla_elemento_secundario")
        Next
        '############# en esta seccion se creara los contenedores
        Dim splitprincipal As New SplitContainer
        splitprincipal = seleccinar_splitcontainer_activo()
        ' The splitter is moved before the Tag check, so it moves even when the method exits. Only
        ' a container tagged 1 is rebuilt.
        splitprincipal.SplitterDistance = 375
        If Not splitprincipal.Tag = 1 Then
            Exit Sub
        End If
        splitprincipal.Panel1Collapsed = False
        Dim count_panel1_original As Integer = splitprincipal.Controls.Count
        ' Removal runs from the last index down because removing a control shifts the indexes of
        ' the controls after it.
        For i As Integer = splitprincipal.Panel1.Controls.Count - 1 To 0 Step -1
            Dim ctrl As Control = splitprincipal.Panel1.Controls(i)

            splitprincipal.Panel1.Controls.Remove(ctrl)
        Next
        Dim spccategoria As New SplitContainer

        spccategoria.Name = splitprincipal.Name & "_categorias"
        spccategoria.Dock = DockStyle.Fill
        spccategoria.Width = splitprincipal.Panel1.Width
        spccategoria.Height = splitprincipal.Panel1.Height
        spccategoria.Orientation = Orientation.Horizontal
        ' Panel1 gets almost the whole height, and Panel2 is collapsed just after, so the grid
        ' fills the area.
        spccategoria.SplitterDistance = spccategoria.Height * 0.99
        splitprincipal.Panel1.Controls.Add(spccategoria)
        spccategoria.Panel2Collapsed = True
        '############
        Dim dtbuttons_secundarios As New DataTable
        dtbuttons_secundarios = consultas.consulta_datatable("SELECT * FROM cptcn_button_secundarios WHERE id_elemento_secundario = " & cod_elemento_secundario)
        Dim dttabla_relacionada As New DataTable
        dttabla_relacionada = consultas.consulta_datatable("SELECT * FROM " & tabla_relacionada)
        Dim tlp As New TableLayoutPanel
        tlp.Location = New Point(1, 1)
        tlp.Name = "tlp_" & spccategoria.Name
        tlp.ColumnCount = 3
        ' There is one row per related item, one per full group of three action buttons, and two
        ' spare rows for the header and a partial button row. For example, 5 categories and 4
        ' buttons give 5 + 1 + 2 = 8 rows.
        tlp.RowCount = dttabla_relacionada.Rows.Count + Math.Floor(dtbuttons_secundarios.Rows.Count / 3) + 2
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        tlp.AutoSize = AutoSize
        ' Establecer el ancho de las columnas
        For i As Integer = 0 To tlp.ColumnCount - 1
            ' Columns get a fixed third of the panel width each. A 600 px panel gives three
            ' columns of 200 px.
            Dim columnWidth As Single = spccategoria.Panel1.Width / tlp.ColumnCount
            Dim estilo_columna As New ColumnStyle(SizeType.Absolute, columnWidth)
            tlp.ColumnStyles.Add(estilo_columna)
        Next

        ' Establecer la altura de las filas
        For i As Integer = 0 To tlp.RowCount - 1
            ' The result of "/" is rounded when stored in an Integer. A 403 px panel over 8 rows
            ' gives 50 px rows.
            Dim rowHeight As Integer = spccategoria.Panel1.Height / tlp.RowCount
            Dim row As New RowStyle(SizeType.Absolute, rowHeight)
            tlp.RowStyles.Add(row)
        Next
        tlp.Dock = DockStyle.Fill

        spccategoria.Panel1.Controls.Add(tlp)
        Dim dtdatosproceso_secundarios As New DataTable
        ' These are the saved values for this element and process. They drive the filling step of
        ' each case below.
        dtdatosproceso_secundarios = consultas.consulta_datatable(consultas.datos_proceso_seleccion_secundarios_sin_caracteristicas(cod_elemento_secundario, id_proceso_seleccion, 0))
        '################
        Dim col As Integer
        Dim fila As Integer
        Select Case cod_elemento_secundario
            Case 2 '######### comentarios

                'insertar cabeceras
                Dim lblcategoria As New Label()
                lblcategoria = crear_cuadro_herramienta(4, "categoria", "Categoria", 0, 1)
                tlp.Controls.Add(lblcategoria, 0, 0)
                Dim lblsolicitado As New Label()
                lblsolicitado = crear_cuadro_herramienta(4, "solicitado", "Solicitado", 0, 1)
                tlp.Controls.Add(lblsolicitado, 1, 0)
                Dim lblreserva As New Label()
                lblreserva = crear_cuadro_herramienta(4, "reserva", "Reserva", 0, 1)
                tlp.Controls.Add(lblreserva, 2, 0)

                'crear elementos
                col = 1
                fila = 0
                For Each drcat As DataRow In dttabla_relacionada.Rows

                    Dim btncategoria As New Button
                    btncategoria = crear_cuadro_herramienta(5, "bt_" & drcat("id_categoria"), drcat("cod_categoria"), 0, 1)
                    AddHandler btncategoria.MouseClick, AddressOf seleccionar_boton
                    tlp.Controls.Add(btncategoria, 0, col)
                    Dim txtrequerido As New TextBox
                    txtrequerido = crear_cuadro_herramienta(2, btncategoria.Name & "_requerido", "introduce cantidad requerida", 0, 1)
                    tlp.Controls.Add(txtrequerido, 1, col)
                    Dim txtreserva As New TextBox
                    txtreserva = crear_cuadro_herramienta(2, btncategoria.Name & "_reserva", "introduce cantidad de reservas", 0, 1)
                    tlp.Controls.Add(txtreserva, 2, col)
                    col = col + 1
                Next

                ' Every text box is cleared before filling. Categories with no saved row therefore
                ' show empty boxes, which Añadir_categorias treats as nothing to store.
                For Each ctrl As Control In ObtenerControles(Of TextBox)(splitprincipal.Panel1)
                    ctrl.ResetText()
                Next
                'llenar elementos

                For Each dr As DataRow In dtdatosproceso_secundarios.Rows
                    Dim id_relacion As String = dr("id_categoria")
                    Dim cod As String = dr("cod_categoria")
                    Dim requerido As Integer = dr("requerido")
                    Dim reservas As Integer = dr("reservas")

                    For Each ctrl As Control In ObtenerControles(Of Button)(splitprincipal.Panel1)

                        ' Button names are matched exactly. The text boxes are matched with
                        ' Contains on "_<id>_", and the leading underscore keeps id 1 from
                        ' matching the boxes of id 11.
                        If ctrl.Name = "bt_" & id_relacion Then

                            Dim btn As Button = CType(ctrl, Button)
                            btn.BackColor = Color.PaleGreen
                            ' The Tag of 1 marks a category that has saved data.
                            btn.Tag = 1
                            For Each txt As Control In ObtenerControles(Of TextBox)(splitprincipal.Panel1)
                                If txt.Name.Contains("_" & id_relacion & "_requerido") Then
                                    txt.Text = requerido
                                ElseIf txt.Name.Contains("_" & id_relacion & "_reserva") Then
                                    txt.Text = reservas
                                End If
                            Next
                        End If

                    Next
                Next

            Case 5 '############## documentacion

                'insertar cabeceras
                Dim lbldocumento As New Label()
                lbldocumento = crear_cuadro_herramienta(4, "documento", "Documento", 0, 1)
                ' The header sits in column 1 and spans two columns, leaving column 0 empty for
                ' this layout.
                tlp.Controls.Add(lbldocumento, 1, 0)
                tlp.SetColumnSpan(lbldocumento, 2)


                'crear elementos
                col = 1
                fila = 0
                For Each drdoc As DataRow In dttabla_relacionada.Rows

                    Dim ckbdocumento As New CheckBox
                    ckbdocumento = crear_cuadro_herramienta(6, "ck_" & drdoc("id_documentacion"), drdoc("cod_documentacion"), 0, 1)
                    ' Each check box takes its own row, starting at row 1, and spans columns 1 and
                    ' 2.
                    tlp.Controls.Add(ckbdocumento, 1, col)
                    tlp.SetColumnSpan(ckbdocumento, 2)
                    col = col + 1
                Next
                'llenar elementos

                For Each dr As DataRow In dtdatosproceso_secundarios.Rows
                    Dim id_relacion As String = dr("id_documentacion")
                    Dim cod As String = dr("cod_documentacion")
                    Dim requerido As Integer = dr("requerido")

                    For Each ctrl As Control In ObtenerControles(Of CheckBox)(splitprincipal.Panel1)

                        ' Only a saved requerido of 1 ticks the box. Any other value leaves it
                        ' unchecked.
                        If ctrl.Name = "ck_" & id_relacion And requerido = 1 Then

                            Dim btn As CheckBox = CType(ctrl, CheckBox)
                            btn.Checked = True
                        End If

                    Next
                Next

            Case 8 '################## centro


            Case Else
        End Select
        '#################################3


        '############# selecion de botones
        For Each drbutton As DataRow In dtbuttons_secundarios.Rows

            Dim btnsecundario As New Button
            btnsecundario = crear_cuadro_herramienta(5, drbutton("name_button"), drbutton("cod_button_secundario"), 0, 1)
            ' The row's addhandler value travels in Tag to the shared Click handler added on the
            ' next line.
            btnsecundario.Tag = drbutton("addhandler")
            AddHandler btnsecundario.Click, AddressOf asignar_evento_dinamico_button


            ' The buttons continue below the last item row. After 5 categories col is 6, so
            ' buttons one to three go to columns 0, 1 and 2 of row 6, and the fourth goes to
            ' column 0 of row 7.
            tlp.Controls.Add(btnsecundario, fila, col)
            ' fila counts 0 to 2. On the third button it resets and col moves to the next row.
            If fila < 2 Then
                fila = fila + 1

            Else
                fila = 0
                col = col + 1

            End If
        Next

        '###########################
        For i As Integer = spccategoria.Panel2.Controls.Count - 1 To 0 Step -1
            Dim ctrl As Control = spccategoria.Panel2.Controls(i)

            spccategoria.Panel2.Controls.Remove(ctrl)

        Next
        '####################

    End Sub

    ''' <summary>
    ''' Saves the Solicitado and Reserva boxes of every category. For each one, the active row for that
    ''' category and process is closed by setting f_eliminar, then a new row is inserted when either
    ''' box holds a value (an empty box is saved as 0).
    ''' </summary>
    Public Sub Añadir_categorias(sender As Button, e As EventArgs)
        ' The process id is the selected tab page name before the first "#". A name such as "42#x"
        ' gives 42.
        Dim id_proceso_seleccion As Integer = seleccionar_tabpage_activo(seleccionar_tcinicio(spc_gestion_principal)).Name.Split("#")(0)
        Dim splitprincipal As SplitContainer = seleccinar_splitcontainer_activo()
        Dim conexion As New Conexion
        Dim cajas As List(Of TextBox) = ObtenerControles(Of TextBox)(splitprincipal.Panel1)
        ' The panel builder names the boxes "bt_<id_categoria>_requerido" and "bt_<id_categoria>_reserva".
        For Each txtrequerido As TextBox In cajas.FindAll(Function(t) t.Name.EndsWith("_requerido"))
            ' Each requested box is paired with the reserve box of the same category by swapping
            ' the suffix in its name.
            Dim txtreserva As TextBox = cajas.Find(Function(t) t.Name = txtrequerido.Name.Replace("_requerido", "_reserva"))
            Dim sql As String = "UPDATE cptcn_datos_caracteristicas_categorias SET f_eliminar = Now(), e_eliminar = @e_crear WHERE id_categoria = @id_categoria AND id_proceso_seleccion = @id_proceso_seleccion AND f_eliminar IS NULL"
            ' The UPDATE always runs. Emptying both boxes therefore closes the saved row without
            ' adding a replacement.
            If txtrequerido.Text <> "" Or txtreserva.Text <> "" Then sql &= "; INSERT INTO cptcn_datos_caracteristicas_categorias (id_categoria, id_proceso_seleccion, requerido, reservas, e_crear, f_crear) VALUES (@id_categoria, @id_proceso_seleccion, @requerido, @reservas, @e_crear, Now())"
            Using comando As New MySqlCommand(sql, conexion.conexion)
                ' The category id is the second "_" segment of the name, so "bt_7_requerido" gives
                ' 7.
                comando.Parameters.AddWithValue("@id_categoria", CInt(txtrequerido.Name.Split("_")(1)))
                comando.Parameters.AddWithValue("@id_proceso_seleccion", id_proceso_seleccion)
                ' Val reads the leading number of the text. An empty box gives 0 and "12 uds"
                ' gives 12.
                comando.Parameters.AddWithValue("@requerido", CInt(Val(txtrequerido.Text)))
                comando.Parameters.AddWithValue("@reservas", CInt(Val(txtreserva.Text)))
                comando.Parameters.AddWithValue("@e_crear", _auth_id)
                ' Both statements go through one command, so each category costs a single round
                ' trip.
                comando.ExecuteNonQuery()
            End Using
        Next
        ' The connection is closed only once, after every category has been written.
        conexion.cerrarConexion()
    End Sub

    ''' <summary>
    ''' Unlike categories, a row is written for every check box, checked or not. After closing its
    ''' active row, each box stores requerido as 1 or 0.
    ''' </summary>
    Public Sub Añadir_documentacion(sender As Button, e As EventArgs)
        Dim tcinicio As New TabControl
        tcinicio = seleccionar_tcinicio(spc_gestion_principal)

        Dim id_documentacion As Integer
        Dim requerido As Integer = 0
        Dim id_proceso_seleccion As Integer
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim splitprincipal As New SplitContainer
        splitprincipal = seleccinar_splitcontainer_activo()

        ' The process id comes from the part of the selected tab page name before the first "#",
        ' the same way as in the selection method.
        For Each tpnuevo As TabPage In tcinicio.TabPages
            With tpnuevo
                If tpnuevo Is tcinicio.SelectedTab Then
                    id_proceso_seleccion = .Name.Split("#")(0)
                End If
            End With

        Next
        ' The check boxes are searched inside the SplitContainer children of Panel1, which is
        ' where the selection method builds its grid.
        For Each ctrl As Control In splitprincipal.Panel1.Controls
            If TypeOf (ctrl) Is SplitContainer Then
                Dim splitsecundario As SplitContainer = CType(ctrl, SplitContainer)
                For Each Item As Control In ObtenerControles(Of CheckBox)(splitsecundario)
                    If TypeOf (Item) Is CheckBox Then
                        Dim tb As New CheckBox
                        tb = CType(Item, CheckBox)
                        ' The document id is the part after "ck_", so "ck_12" gives 12.
                        id_documentacion = tb.Name.Split("_")(1)
                        If tb.Checked = True Then
                            requerido = 1
                        Else
                            requerido = 0
                        End If
                        ' The close and the insert are sent as two statements in a single
                        ' ejecutar_insert call, with the values joined into the text.
                        consultas.ejecutar_insert("UPDATE cptcn_datos_caracteristicas_documentacion SET f_eliminar = Now(), e_eliminar = " & _auth_id & " WHERE id_documentacion = " & id_documentacion & " AND 
id_proceso_seleccion = " & id_proceso_seleccion & " AND f_eliminar IS NULL; INSERT INTO cptcn_datos_caracteristicas_documentacion (id_documentacion, id_proceso_seleccion, requerido, e_crear, f_crear) 
VALUES (" & id_documentacion & ", " & id_proceso_seleccion & ", " & requerido & ", " & _auth_id & ", Now())")
                    End If
                Next

            End If
        Next

    End Sub
End Class
