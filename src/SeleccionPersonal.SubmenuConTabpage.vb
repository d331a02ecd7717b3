Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

    Sub crear_panel_submenu_con_tabpage(sender As Button, e As EventArgs) 'esta función recuper boton y crear un tabpage
        Dim tc_asunto = New TabControl

        tc_asunto = seleccionar_tcinicio(spc_gestion_principal)
        Dim n_asunto As Integer = sender.Tag
        'carga variables para detrminar botones, pestañas y grilla
        Dim cnx As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dt_clases = cnx.consulta_datatable($"SELECT * FROM cptcn_elementos_generales WHERE id_elemento_general = {n_asunto}")
        Dim dt_caracteristica = cnx.GetCaracteristicas(n_asunto, "1,2,3,4,5,6") 'accede a procedimiento que devuelve los datos de los botones
        Dim dt_botones = cnx.consulta_datatable($"SELECT * FROM cptcn_button WHERE id_elemento_general = {n_asunto}")
        'dt_botones puede existir o no, en base a esa consulta se crear la cantidad de filas que tendrá tlp_cateogria

        Dim n_filas_botones As Integer = 0

        For Each r As DataRow In dt_botones.Rows
            ' After the loop this holds the highest "fila" value among the configured buttons;
            ' with no buttons it stays 0.
            n_filas_botones = IIf(r("fila") > n_filas_botones, r("fila"), n_filas_botones)
        Next
        ' Rows are zero-based, so one more is needed. Fila values 0 and 2 give 3 button rows, and
        ' no buttons still gives 1 row.
        n_filas_botones += 1

        'manipulación de splitcontainer para dar mejor visibilidad del itemmenú 
        'validar cantidad de categorias para ampliar width del splitcontainer
        Dim sc_clases As New SplitContainer
        sc_clases = seleccinar_splitcontainer_activo()
        sc_clases.SplitterDistance = 375

        'obtener clases 
        'validar clases
        Dim ClaseSeleccionada As Integer = n_asunto
        Dim idcliente As String = ComboBox1.Text
        Dim nomclase As Integer = ComboBox1.SelectedValue
        Dim nom_clase As String = cnx.Gettag_texto(ClaseSeleccionada)

        Dim nom_2 As String = $"{idcliente}#{nom_clase}"
        Dim nom_tab As String = $"{nomclase}# {ClaseSeleccionada}"

        ' A result of 0 is treated as no tab yet for this client and subject key.
        Dim n_tabpage As Integer = existe_pestaña(nom_2)
        Dim sc As New SplitContainer
        Dim formato_dtg_metodo, formato_dtg_clase As Integer

        Dim dt_elementos_entidad As DataTable 'instancia datatable que guardará clases de proyetos

        If n_tabpage = 0 Then 'crea y carga el tabpage

            If 1 = 1 Then 'carga dt_elementos_entidad del proyecto para mostrarlos en dg
                dt_elementos_entidad = New DataTable 'inicia y limpia datatable
                For Each r As DataRow In dt_clases.Rows

                    ' The method named in addhandler_metodo is called on cnx with the selected
                    ' client, and the string it returns is run as the query. With several rows the
                    ' last one wins. With none, the table stays empty and both formats stay 0.
                    dt_elementos_entidad = cnx.consulta_datatable(CallByName(cnx, r("addhandler_metodo"), CallType.Method, ComboBox1.SelectedValue)) 'llena datatable principal para vista principal
                    formato_dtg_metodo = CInt(r.Item("formato_dtg_metodo"))
                    formato_dtg_clase = CInt(r.Item("formato_dtg_clase"))
                Next
            End If
            sc = añadir_pestaña_tabcontrol(nom_2, nom_tab, n_asunto) '1° crea el tabpage respectivo
            llenar_datagridview(dt_elementos_entidad, sc, nom_tab, formato_dtg_metodo) '2° llena el dg dentro del tabpage

        Else 'selecciona el tabpage
            For Each page As TabPage In tc_asunto.TabPages
                If page.Text = $"{idcliente}#{nom_clase}" Then : Dim n As String = page.TabIndex : tc_asunto.SelectedIndex = n
                    If sc.Panel1Collapsed Then
                        Exit Sub

                    End If
                End If
            Next
        End If


        For Each tp As TabPage In tc_asunto.TabPages 'busca la página activa

            With tp
                If .TabIndex = tc_asunto.SelectedIndex Then
                    For Each c As Control In .Controls

                        ' The method ends without rebuilding anything when the active page belongs
                        ' to another subject.
                        If Not (.Tag = n_asunto) Then
                            Exit Sub
                        End If

                        ' Determinar el método adecuado para cada tipo de objeto en .Controls
                        If TypeOf c Is SplitContainer Then
                            ' From here on, sc is the container found on the active page, and the
                            ' panel is rebuilt inside it.
                            sc = DirectCast(c, SplitContainer) : sc.SplitterDistance = 375
                        End If
                    Next
                End If
            End With
        Next

        sc.Panel1Collapsed = False

        'ahora si, crea y llena el tlp_
        Dim sc_mostrar As SplitContainer

        Dim n_panels = sc.Controls.Count

        ' Controls are removed from the last to the first so the remaining indices stay valid
        ' while the collection shrinks.
        For n = sc.Panel1.Controls.Count - 1 To 0 Step -1 'Borrar controles en panel1
            Dim objeto = sc.Panel1.Controls(n) : sc.Panel1.Controls.Remove(objeto) : objeto.Dispose()
        Next

        sc_mostrar = New SplitContainer
        sc_mostrar.Name = sc.Name & "crear_panel" : sc_mostrar.Dock = DockStyle.Fill
        sc_mostrar.Width = sc.Panel1.Width : sc_mostrar.Height = sc.Panel1.Height
        sc_mostrar.Orientation = Orientation.Horizontal
        ' The top panel gets three quarters of 99% of the container height. A height of 800 gives
        ' 594.
        sc_mostrar.SplitterDistance = sc.Height * 0.99 / 4 * 3
        sc.Panel1.Controls.Add(sc_mostrar) 'CREAR LOS PANELES

        'crear el tlp_ para colocar lor botones.
        Dim tlp_crear = New TableLayoutPanel
        tlp_crear.Location = New Point(1, 1)
        tlp_crear.Name = "tlp_" & sc.Name
        ' Characteristics take the first rows and buttons the rows after them. For example, 4
        ' characteristics and a highest fila of 1 give 6 rows.
        tlp_crear.ColumnCount = 2 : tlp_crear.RowCount = dt_caracteristica.Rows.Count + n_filas_botones
        tlp_crear.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink 'TANTO COMO EL CONTENIDO LO REQUIERA
        tlp_crear.AutoSize = AutoSize : tlp_crear.Tag = n_asunto

        For i As Integer = 0 To tlp_crear.ColumnCount - 1
            tlp_crear.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, sc_mostrar.Panel1.Width / tlp_crear.ColumnCount))
        Next

        For i As Integer = 0 To tlp_crear.RowCount - 1
            ' Rows share the panel height equally but never drop below 25 px. At that floor the
            ' panel scrolls and is padded on the right by the scrollbar width. For example, 300 px
            ' over 15 rows gives 20, which is raised to 25.
            Dim Alto_fila As Integer = sc_mostrar.Panel1.Height / tlp_crear.RowCount : If Alto_fila < 25 Then : Alto_fila = 25 : tlp_crear.AutoScroll = True : tlp_crear.Padding = New Padding(0, 0, SystemInformation.VerticalScrollBarWidth, 0)
            End If
            tlp_crear.RowStyles.Add(New RowStyle(SizeType.Absolute, Alto_fila))

        Next



        tlp_crear.Dock = DockStyle.Fill
        sc_mostrar.Panel1.Controls.Add(tlp_crear)

        Dim n_inicio As Integer = 0

        For Each r As DataRow In dt_caracteristica.Rows 'load buttons

            Dim bt_tlp As New Button

            bt_tlp = crear_cuadro_herramienta(5, "bt" & r("cod_caracteristica"), r("cod_caracteristica"), 0, IIf("1,5,6".Contains(r("id_tipo_caracteristica")), 1, 0)) 'tipo 5 caracteristica
            AddHandler bt_tlp.MouseClick, AddressOf seleccionar_boton
            tlp_crear.Controls.Add(bt_tlp, 0, n_inicio)

            'carga las celdas con textbox
            'cargar combobox desde procedimiento almacenado
            Dim obj = New Object
            ' A null addhandler is passed as "0".
            obj = crear_cuadro_herramienta(r("id_cuadro_herramienta"), "cb" & r("cod_caracteristica"), r("cod_caracteristica"), IIf(IsDBNull(r("addhandler")), "0", r("addhandler")), IIf("1,5,6".Contains(r("id_tipo_caracteristica")), 1, 0))
            If TypeOf obj Is ComboBox Then
                Dim dt_caracteristica_filtro As New DataTable
                If Not (IsDBNull(r("tabla_caracteristica"))) Then
                    Dim cb = DirectCast(obj, ComboBox)
                    ' Only the part of the container name before the first "#" is passed as the
                    ' filter value.
                    dt_caracteristica_filtro = datatable_caracteristicas(r.Item("tabla_caracteristica"), r.Item("campoid"), r.Item("campo_nombre"), r.Item("filtro_asunto"), sc.Name.Split("#")(0))
                    ' The change handler is attached only when the combo's Tag is not "0".
                    cargar_combobox(cb, dt_caracteristica_filtro) : If cb.Tag <> "0" Then : AddHandler cb.SelectedIndexChanged, AddressOf asignar_evento_dinamico_combobox : End If : obj = cb
                End If

            ElseIf TypeOf obj Is DateTimePicker Then

                Dim dtp = DirectCast(obj, DateTimePicker)
                AddHandler dtp.ValueChanged, AddressOf cargar_empleados_por_fecha : obj = dtp

            End If

            tlp_crear.Controls.Add(obj, 1, n_inicio)
            n_inicio += 1

        Next

        reset_parametros("editar")
        'load boton ir al historial y nuevo registro
        For Each r As DataRow In dt_botones.Rows

            Dim bt_tlp As New Button

            bt_tlp = crear_cuadro_herramienta(5, r("name_button"), r("cod_button"), n_asunto, 1)
            bt_tlp.Tag = r("addhandler")
            bt_tlp.Font = New Font("arial", 9, FontStyle.Bold)
            AddHandler bt_tlp.Click, AddressOf asignar_evento_dinamico_button
            ' The button row is offset by n_inicio, which after the characteristic loop equals the
            ' characteristic count. With 4 characteristics, fila 1 lands in row 5.
            tlp_crear.Controls.Add(bt_tlp, r("columna"), n_inicio + r("fila"))

        Next

        'crear entidades para los datos del locutor que se va a crear
        Dim dt_elementos_proyecto = New DataTable

        For Each r As DataRow In dt_clases.Rows 'llenar a entidades
            ' The query comes from the method named in addhandler_clase, and again the last row of
            ' dt_clases decides the data.
            dt_elementos_proyecto = cnx.consulta_datatable(CallByName(cnx, r("addhandler_clase"), CallType.Method, ComboBox1.SelectedValue)) 'llena datatable principal para vista principal
        Next

        'añadir panel2 para mostrar grilla

        For i As Integer = sc_mostrar.Panel2.Controls.Count - 1 To 0 Step -1 'Borrar controles en panel2
            Dim objeto = sc_mostrar.Panel2.Controls(i) : sc_mostrar.Panel2.Controls.Remove(objeto)
        Next

        'llena, formatea y carga el datagid
        Dim bs_dataGridView As New BindingSource : bs_dataGridView.DataSource = dt_elementos_proyecto

        Dim dtg As New DataGridView : dtg.Name = "dtg" & sc_mostrar.Name : dtg.Tag = sc_mostrar.Tag

        formato_dtg(formato_dtg_clase, dtg)

        ' Agregando datos al dtg
        For Each c As DataColumn In dt_elementos_proyecto.Columns

            Dim columnaTexto As New DataGridViewAutoFilter.DataGridViewAutoFilterTextBoxColumn()
            columnaTexto.DataPropertyName = c.ColumnName
            columnaTexto.Name = c.ColumnName
            columnaTexto.HeaderText = c.ColumnName
            ' Any column whose name is a substring of "Nombre" is hidden, not only "Nombre"
            ' itself.
            If "Nombre".Contains(c.ColumnName) Then
                columnaTexto.Visible = False
            End If
            dtg.Columns.AddRange(columnaTexto)

        Next
        dtg.DataSource = bs_dataGridView
        sc_mostrar.Panel2.Controls.Add(dtg)
        dtg.Dock = DockStyle.Fill

        dtg.BorderStyle = BorderStyle.Fixed3D
        'formatear dtg (opcional)
        dtg.AllowUserToResizeColumns = True '(1)creado para redimensinar automático según contenido
        dtg.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells '(2)creado para redimensinar automático según contenido (EXPERIMENTAL)
        ' This hides the empty new-row line, so the grid shows only the loaded records.
        dtg.AllowUserToAddRows = False


    End Sub


End Class
