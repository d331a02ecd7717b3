' Builds a candidate sheet in a new tab for the clicked grid row, or brings forward the tab
' already open under that candidate's name. The layout and content come from configuration tables
' read through ConsultasCaptador. Characteristic rows become label/value control pairs, button
' rows become action buttons, and element rows become sub-panels in a four-column grid. The
' process id is read from the name of an ancestor container of the grid; it feeds the combo
' queries and the default selections. Controls whose Tag isn't "0" get the matching
' asignar_evento_dinamico_* handler attached.
Imports System.DirectoryServices
Imports System.Net.Mail
Imports DataGridViewAutoFilter
Imports System.IO.Compression
Imports Renci.SshNet
Imports System.Drawing.Drawing2D
Imports System.Media
Imports System.Data.Common

Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Wired to a grid cell event; header cells (RowIndex -1) do nothing. The grid must have the
    ''' columns nombre, codigo and cod_categoria. An open tab is found again by comparing its text
    ''' with nombre, so two candidates with the same name share one tab.
    ''' </summary>
    Public Sub ficha_individual2(sender As DataGridView, e As DataGridViewCellEventArgs)
        Dim spc_gestion_principal As New TabControl
        ' The tab control that is searched for an open tab is the one seleccionar_tcinicio
        ' resolves from spc_gestion_principal. It replaces the new instance created just above.
        spc_gestion_principal = seleccionar_tcinicio(Me.spc_gestion_principal)
        If e.RowIndex >= 0 Then

            Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

            Dim nombre As String = sender.Rows(e.RowIndex).Cells("nombre").Value
            Dim codigo As New Integer
            codigo = sender.Rows(e.RowIndex).Cells("codigo").Value

            Dim id_categoria As New Integer
            ' -1 means no category. It stays -1 when the cell is DBNull, and the category
            ' preselection further down is then skipped.
            id_categoria = -1
            If Not IsDBNull(sender.Rows(e.RowIndex).Cells("cod_categoria").Value) Then
                ' Backslashes and single quotes are doubled so the code fits inside the quoted SQL
                ' literal. The query returns the id of the non-deleted category with that code.
                id_categoria = CInt(consultas.consulta_string("SELECT id_categoria FROM cptcn_categorias WHERE f_eliminar IS NULL AND cod_categoria = '" &
                                                          sender.Rows(e.RowIndex).Cells("cod_categoria").Value.ToString().Replace("\", "\\").Replace("'", "''") & "'", "id_categoria"))
            End If


            ' Passed as the tab type and stored in the Tag of both inner split containers.
            Dim id_espontaneo As Integer = 4

            ' The grid's fourth ancestor carries the process id before the first "#" of its name,
            ' so "27#..." gives 27. A name without a numeric prefix makes CInt throw.
            Dim id_proceso As Integer = CInt(sender.Parent.Parent.Parent.Parent.Name.Split("#")(0))
            ' The shift is taken from characteristic 3 of the process. Int32.Parse throws if the
            ' returned text isn't an integer.
            Dim id_turno As Integer = Int32.Parse(consultas.consulta_string("SELECT id_valor FROM cptcn_datos_caracteristicas_proceso_seleccion WHERE id_caracteristica = 3 AND f_eliminar IS NULL AND id_proceso_seleccion = " & id_proceso, "id_valor"))

            Dim dt_boton As DataTable = consultas.consulta_datatable("SELECT * FROM cptcn_elementos_ficha_individual WHERE tipo_ficha_individual = 1")

            Dim filas As Integer = dt_boton.Rows.Count

            Dim nom_ficha_candidato As String = nombre
            Dim cod_candidato As String = codigo

            ' 0 means no tab with this name is open yet, so the whole sheet is built. Otherwise
            ' the else branch only focuses the open tab.
            Dim existe_pestaña As Integer = Me.existe_pestaña(nom_ficha_candidato)

            Dim spc_candidato As New SplitContainer

            If existe_pestaña = 0 Then
                spc_candidato = Me.añadir_pestaña_tabcontrol(nom_ficha_candidato, cod_candidato, id_espontaneo)
                spc_candidato.Panel1Collapsed = False
                spc_candidato.SplitterDistance = 375

                Dim spc_empleado_interno As New SplitContainer
                With spc_empleado_interno
                    .Name = spc_candidato.Name & "_empleado"
                    .Dock = DockStyle.Fill
                    .Tag = id_espontaneo
                    .Orientation = Orientation.Horizontal
                    .BorderStyle = BorderStyle.Fixed3D
                    ' The division gives a Double that is rounded on assignment, so a 600-pixel
                    ' container puts the splitter at 400.
                    .SplitterDistance = spc_candidato.Height * 2 / 3
                End With
                spc_candidato.Panel1.Controls.Add(spc_empleado_interno)

                Dim ficha_individual As DataTable = consultas.consulta_datatable("SELECT * FROM cptcn_button_ficha_individual WHERE id_elemento_ficha_individual = 9")
                Dim dt_caract As DataTable = consultas.consulta_datatable("SELECT * FROM cptcn_caracteristicas_ficha_individual WHERE id_elemento_ficha_individual = 9 ORDER BY orden ASC")
                Dim filas_candidato As Integer = 0

                For Each row As DataRow In ficha_individual.Rows
                    ' Finds the highest zero-based button row, and the increment turns it into a
                    ' row count. Buttons on rows 0 and 2 reserve 3 rows; no buttons still reserve
                    ' 1.
                    filas_candidato = IIf(row.Item("fila") > filas_candidato, row.Item("fila"), filas_candidato)
                Next
                filas_candidato += 1

                Dim tlp_candidato As New TableLayoutPanel
                With tlp_candidato
                    .Name = "tlp_" & spc_candidato.Name
                    .ColumnCount = 2
                    .RowCount = dt_caract.Rows.Count + filas_candidato
                    .AutoSizeMode = AutoSizeMode.GrowAndShrink
                    .AutoSize = Me.AutoSize
                    .Tag = cod_candidato
                    For i As Integer = 0 To .ColumnCount - 1
                        ' Builds two absolute columns, each half the panel width less 3 pixels. A
                        ' 400-pixel panel gives 197-pixel columns.
                        .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, spc_empleado_interno.Panel1.Width / .ColumnCount - 3))

                    Next
                    For i As Integer = 0 To .RowCount - 1
                        ' Rows share the panel height evenly but never drop below 25 pixels. For
                        ' example, 300 pixels over 15 rows gives 20, which is raised to 25.
                        ' Scrolling is then enabled, with right padding so the scrollbar doesn't
                        ' cover the value column.
                        Dim height As Integer = spc_empleado_interno.Panel1.Height / .RowCount
                        If height < 25 Then
                            height = 25
                            .AutoScroll = True
                            .Padding = New Padding(0, 0, SystemInformation.VerticalScrollBarWidth, 0)
                        End If
                        .RowStyles.Add(New RowStyle(SizeType.Absolute, height))


                    Next

                    .Dock = DockStyle.Fill
                End With
                spc_empleado_interno.Panel1.Controls.Add(tlp_candidato)


                ' j counts characteristic rows. After the loop it is the first row free for the
                ' action buttons.
                Dim j As Integer = 0

                For Each row As DataRow In dt_caract.Rows
                    Dim bt_tlp_base As New Button()
                    ' Column 0 gets a button labelled with the characteristic code, handled by
                    ' seleccionar_boton.
                    bt_tlp_base = crear_cuadro_herramienta(5, "bt" & row.Item("cod_caracteristica"), row.Item("cod_caracteristica"), 0, 1)
                    AddHandler bt_tlp_base.Click, AddressOf seleccionar_boton
                    tlp_candidato.Controls.Add(bt_tlp_base, 0, j)

                    Dim cajon As New Object

                    ' The value control's type comes from id_tipo_caracteristica. A null
                    ' addhandler is passed as "0", which the branches below treat as no dynamic
                    ' handler.
                    cajon = crear_cuadro_herramienta(row.Item("id_tipo_caracteristica"), "cb" & row.Item("cod_caracteristica"), row.Item("cod_caracteristica"), IIf(IsDBNull(row.Item("addhandler")), "0", row.Item("addhandler")), 1)
                    If TypeOf cajon Is ComboBox Then
                        Dim dt_comboBox As New DataTable
                        If Not IsDBNull(row.Item("tabla_caracteristica")) Then

                            Dim cmb_ As ComboBox = cajon
                            ' The stored query has replace_proceso and replace_turno swapped for
                            ' the current process and shift ids before it runs. Combos without
                            ' tabla_caracteristica are left unloaded.
                            dt_comboBox = consultas.consulta_datatable(row.Item("consulta_dt").ToString.Replace("replace_proceso", id_proceso).Replace("replace_turno", id_turno))
                            cargar_combobox(cmb_, dt_comboBox)

                            cmb_.Font = New Font(Me.Font.FontFamily, 12)


                            If cmb_.Tag <> "0" Then
                                AddHandler cmb_.SelectedIndexChanged, AddressOf asignar_evento_dinamico_combobox
                            End If

                            cajon = cmb_
                        End If
                    ElseIf TypeOf cajon Is DateTimePicker Then

                        Dim dtp_ As DateTimePicker = cajon
                        If dtp_.Tag <> "0" Then
                            AddHandler dtp_.ValueChanged, AddressOf asignar_evento_dinamico_datetimepicker
                        End If

                        cajon = dtp_

                    ElseIf TypeOf cajon Is TextBox Then
                        Dim txt_ As TextBox
                        txt_ = cajon
                        If txt_.Tag <> "0" Then
                            AddHandler txt_.TextChanged, AddressOf asignar_evento_dinamico_textbox
                        End If

                        cajon = txt_
                    ElseIf TypeOf cajon Is NumericUpDown Then
                        Dim nmr As NumericUpDown = cajon
                        ' Numeric values are limited to 0 through 100 in steps of 5 and start at
                        ' 100.
                        nmr.Maximum = 100
                        nmr.Minimum = 0
                        nmr.DecimalPlaces = 0
                        nmr.Increment = 5
                        nmr.Value = 100
                        nmr.Font = New Font(Me.Font.FontFamily, 12)
                        cajon = nmr
                    End If
                    tlp_candidato.Controls.Add(cajon, 1, j)
                    j += 1
                Next


                For Each row As DataRow In ficha_individual.Rows
                    Dim btn As New Button
                    ' Action buttons go in their configured column and are offset below the
                    ' characteristic rows, so fila 0 lands on row j. Their Tag is then overwritten
                    ' with addhandler, which is what asignar_evento_dinamico_button receives
                    ' through the sender on click.
                    btn = crear_cuadro_herramienta(5, row.Item("name_button"), row.Item("cod_button_ficha_individual"), cod_candidato, 1)
                    btn.Tag = row.Item("addhandler")
                    AddHandler btn.Click, AddressOf asignar_evento_dinamico_button
                    tlp_candidato.Controls.Add(btn, row.Item("columna"), j + row.Item("fila"))
                Next

                ' Whether this employee has listing rows decides if the sheet is filled from
                ' stored data or given defaults.
                Dim consult As String = "SELECT l.* FROM cptcn_listados as l WHERE f_eliminar IS NULL" _
                            & " AND cod_empleado = " & codigo & " ORDER BY l.id_proceso_seleccion, l.porcentaje_jornada DESC"

                Dim existe As Boolean = Me.existe_consulta(consult)

                If existe Then
                    datos_ficha_individual(tlp_candidato, codigo, -1, -1)
                Else
                    ' With no stored listings, every combo is cleared. Process combos are then set
                    ' to the current process, and category combos to the category looked up
                    ' earlier.
                    For Each obj As ComboBox In ObtenerControles(Of ComboBox)(tlp_candidato)
                        With obj
                            .ResetText()
                            If .Name.Contains("proceso_seleccion") Then
                                ' Assigning the value that is already selected changes nothing. So
                                ' with several items the index first moves to the next item,
                                ' wrapping with Mod (index 2 of 3 goes to 0). The assignment below
                                ' is then a real change and raises SelectedIndexChanged.
                                If .SelectedValue = id_proceso Then
                                    If .Items.Count = 1 Then
                                        .SelectedIndex = .SelectedIndex
                                    Else
                                        .SelectedIndex = (.SelectedIndex + 1) Mod .Items.Count
                                    End If
                                End If
                                .SelectedValue = id_proceso
                            ElseIf .Name.Contains("categoria") Then
                                If id_categoria <> -1 Then .SelectedValue = id_categoria
                            End If
                        End With
                    Next
                End If

                ' The right panel repeats the left split layout, including the same name suffix.
                Dim spc_conversacion As New SplitContainer
                With spc_conversacion
                    .Name = spc_candidato.Name & "_empleado"
                    .Dock = DockStyle.Fill
                    .Tag = id_espontaneo
                    .Orientation = Orientation.Horizontal
                    .BorderStyle = BorderStyle.Fixed3D
                    .SplitterDistance = spc_candidato.Height * 2 / 3
                End With
                spc_candidato.Panel2.Controls.Add(spc_conversacion)

                Dim tlp_caracteristicas As New TableLayoutPanel
                With tlp_caracteristicas
                    .Name = "tlp1_" & spc_conversacion.Name
                    .ColumnCount = 4
                    .RowCount = 3
                    .AutoSizeMode = AutoSizeMode.GrowAndShrink
                    .AutoSize = Me.AutoSize
                    For i As Integer = 0 To .ColumnCount - 1
                        ' Percent styles are given pixel-derived values. The layout treats them as
                        ' relative weights, so the four columns come out equal, and likewise the
                        ' three rows.
                        .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, spc_conversacion.Panel1.Width / .ColumnCount))
                    Next
                    For i As Integer = 0 To .RowCount - 1
                        .RowStyles.Add(New RowStyle(SizeType.Percent, spc_conversacion.Panel1.Height / .RowCount))
                    Next
                    .Dock = DockStyle.Fill
                End With
                spc_conversacion.Panel1.Controls.Add(tlp_caracteristicas)

                Dim fila As Integer = 0
                Dim columna As Integer = 0

                For Each row As DataRow In dt_boton.Rows
                    Dim tlp_carac As New TableLayoutPanel
                    ' The element's query has "replace" swapped for the candidate code before the
                    ' sub-panel is built.
                    tlp_carac = tlp_elemento_ficha_individual(row.Item("cod_elemento_ficha_individual"), row.Item("id_elemento_ficha_individual"), row.Item("tag_texto"), row.Item("consulta").ToString.Replace("replace", cod_candidato), row.Item("addhandler_button"), row.Item("formato_button"), row.Item("addhandler_dtg"), row.Item("formato_dtg"))
                    tlp_caracteristicas.Controls.Add(tlp_carac, columna, fila)
                    ' Elements fill the grid left to right, four per row. The sixth element (index
                    ' 5) lands in row 1, column 1.
                    If columna < 3 Then
                        columna += 1
                    Else
                        columna = 0
                        fila = fila + 1
                    End If

                Next
                Dim tlp_pintar_conversacion As New TableLayoutPanel

                ' pintar_conversacion builds the lower-right panel from the conversation
                ' container.
                tlp_pintar_conversacion = pintar_conversacion(spc_conversacion)
                spc_conversacion.Panel2.Controls.Add(tlp_pintar_conversacion)

            Else
                ' When the tab already exists, the sheet isn't rebuilt; the tab whose text equals
                ' the candidate name is selected instead.
                For Each tagpage As TabPage In spc_gestion_principal.TabPages
                    If tagpage.Text = nombre Then
                        spc_gestion_principal.SelectedTab = tagpage
                        If spc_candidato.Panel1Collapsed = True Then
                            Exit Sub
                        End If
                    End If
                Next
            End If

        End If
    End Sub


End Class
