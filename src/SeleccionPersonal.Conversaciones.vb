' Builds and drives the conversation panel of the personnel-selection form and stores what the
' user records in it. pintar_conversacion lays out a grid of buttons, a multiline text box and
' date pickers from the configuration rows for element 10. crear_conversacion inserts a
' conversation row and writes its id into the clicked button's text as "id# Conversación date".
' guardar_caracteristica_conversacion and guardar_texto_conversacion recover that id from a button
' whose text contains "#", so a conversation must exist before anything is saved; they then
' soft-delete the live value and insert the new one. botones_activos_consulta_candidatos toggles
' filter buttons and redraws the matching candidates in a paged grid.
Imports DataGridViewAutoFilter
Imports MySqlConnector
Imports Renci.SshNet
Imports SeleccionPersonal.ConsultasCaptador

Imports System.Reflection.Emit


Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grid has 4 columns and 5 rows. Each row height is the height of Panel1 divided by 5, so
    ''' a 500 px panel gives 100 px rows. Percent widths are relative: 0.7 + 3 × 0.1 = 1.0, so
    ''' column 0 gets 70% and each other column gets 10%.
    ''' </summary>
    Public Function pintar_conversacion(ByVal spc As SplitContainer) As TableLayoutPanel
        Dim cp As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim tlp_conversacion As New TableLayoutPanel

        tlp_conversacion.Location = New Point(1, 1)
        tlp_conversacion.Name = "tlp_conversacion"

        tlp_conversacion.ColumnCount = 4
        tlp_conversacion.RowCount = 5

        tlp_conversacion.AutoSizeMode = AutoSizeMode.GrowAndShrink
        tlp_conversacion.AutoSize = AutoSize


        For j As Integer = 0 To tlp_conversacion.ColumnCount - 1
            If j = 0 Then
                tlp_conversacion.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.7F))
            Else
                tlp_conversacion.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.1F))
            End If
        Next

        For j As Integer = 0 To tlp_conversacion.RowCount - 1
            tlp_conversacion.RowStyles.Add(New RowStyle(SizeType.Absolute, (spc.Panel1.Height / tlp_conversacion.RowCount)))
        Next


        tlp_conversacion.Dock = DockStyle.Fill

        ' Each button's cell comes from its columna and fila values, and the same holds for the
        ' characteristics below.
        Dim dt_button As DataTable = cp.consulta_datatable("SELECT * FROM cptcn_button_ficha_individual WHERE id_elemento_ficha_individual = 10")
        Dim dt_proceso_conversacion As DataTable = cp.consulta_datatable("SELECT * FROM cptcn_caracteristicas_ficha_individual WHERE id_elemento_ficha_individual = 10 ORDER BY orden ASC")


        For Each dr_cag In dt_button.Rows

            Dim b_button_proceso_conversacion As New Button
            ' cod_button_ficha_individual becomes both the name and the text of the button. Every
            ' such button sends its click to asignar_evento_dinamico_button.
            b_button_proceso_conversacion = crear_cuadro_herramienta(5, dr_cag("cod_button_ficha_individual"), dr_cag("cod_button_ficha_individual"), dr_cag("addhandler"), 1)
            AddHandler b_button_proceso_conversacion.Click, AddressOf asignar_evento_dinamico_button

            tlp_conversacion.Controls.Add(b_button_proceso_conversacion, dr_cag("columna"), dr_cag("fila"))
        Next

        Dim tb_proceso_conversacion As New TextBox
        ' The text box fills column 0 from row 1 down to row 4. Its Leave event persists the text,
        ' so nothing is saved while the user is still typing.
        tb_proceso_conversacion = crear_cuadro_herramienta(2, "tb_conversacion", "", 0, 1)
        AddHandler tb_proceso_conversacion.Leave, AddressOf guardar_texto_conversacion
        tb_proceso_conversacion.Multiline = True
        tb_proceso_conversacion.Font = New Font(Font.FontFamily, 10, FontStyle.Bold)

        tlp_conversacion.Controls.Add(tb_proceso_conversacion, 0, 1)

        tlp_conversacion.SetRowSpan(tb_proceso_conversacion, 4)


        'Crear el resto de controles
        For Each dr In dt_proceso_conversacion.Rows

            ' Type 2 builds a group of buttons from a lookup table. Type 3 builds a button plus a
            ' date picker in the next column. Type 4 builds a single button. Any other type
            ' creates nothing.
            Select Case CInt(dr("id_tipo_caracteristica"))

                Case 2
                    ' The lookup table name is read from the tabla_caracteristica column of the
                    ' configuration row.
                    Dim dt_estado As DataTable = cp.consulta_datatable("SELECT * FROM " & dr("tabla_caracteristica"))
                    Dim gb_proceso_conversacion As New GroupBox
                    gb_proceso_conversacion.Name = dr("cod_caracteristica")
                    gb_proceso_conversacion.Text = dr("cod_caracteristica")
                    gb_proceso_conversacion.Dock = DockStyle.Fill

                    tlp_conversacion.Controls.Add(gb_proceso_conversacion, dr("columna"), dr("fila"))
                    tlp_conversacion.SetColumnSpan(gb_proceso_conversacion, 3)

                    'Para guardar la estructura
                    Dim tlp_contactado As New TableLayoutPanel

                    tlp_contactado.Location = New Point(1, 1)
                    ' The inner panel is named "tlp_" plus the characteristic code.
                    ' guardar_caracteristica_conversacion strips "tlp_" from a button's parent
                    ' name to find which characteristic was clicked, so this name must stay in
                    ' step with that method.
                    tlp_contactado.Name = "tlp_" & dr("cod_caracteristica")

                    ' There is one column per lookup row. An empty lookup gives zero columns and
                    ' no buttons.
                    tlp_contactado.ColumnCount = dt_estado.Rows.Count
                    tlp_contactado.RowCount = 1

                    tlp_contactado.AutoSizeMode = AutoSizeMode.GrowAndShrink
                    tlp_contactado.AutoSize = AutoSize


                    For j As Integer = 0 To tlp_contactado.ColumnCount - 1
                        ' Every column gets the same weight, so the columns share the width
                        ' equally: three lookup rows give a third each.
                        tlp_contactado.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, (tlp_conversacion.Width / tlp_contactado.ColumnCount)))
                    Next

                    For j As Integer = 0 To tlp_conversacion.RowCount - 1
                        tlp_conversacion.RowStyles.Add(New RowStyle(SizeType.Percent, 1))
                    Next

                    tlp_contactado.Dock = DockStyle.Fill
                    gb_proceso_conversacion.Controls.Add(tlp_contactado)

                    Dim i As Integer = 0
                    For Each ds In dt_estado.Rows

                        Dim b_button_estado As New Button
                        ' The columns named by campoid and campo_nombre supply each button's name
                        ' and text. guardar_caracteristica_conversacion parses that numeric name
                        ' as id_valor.
                        b_button_estado = crear_cuadro_herramienta(5, ds(dr("campoid")), ds(dr("campo_nombre")), dr("addhandler"), 1)

                        AddHandler b_button_estado.Click, AddressOf asignar_evento_dinamico_button

                        tlp_contactado.Controls.Add(b_button_estado, i, 0)
                        i += 1

                    Next

                Case 3

                    Dim b_button_proceso As New Button
                    ' For types 3 and 4 the button's name comes from addhandler and its text is
                    ' the characteristic code. asignar_evento_dinamico_button_name handles its
                    ' clicks.
                    b_button_proceso = crear_cuadro_herramienta(5, dr("addhandler"), dr("cod_caracteristica"), 0, 1)
                    AddHandler b_button_proceso.Click, AddressOf asignar_evento_dinamico_button_name
                    tlp_conversacion.Controls.Add(b_button_proceso, dr("columna"), dr("fila"))

                    'preguntar si quiere volver a llamar
                    Dim dtp_llamar As New DateTimePicker
                    ' The date picker takes the characteristic code as its name.
                    ' guardar_caracteristica_conversacion finds it by the names "disponibilidad"
                    ' or "volver_a_llamar" among the DateTimePickers under the button's
                    ' grandparent.
                    dtp_llamar = crear_cuadro_herramienta(3, dr("cod_caracteristica"), "", 0, 1)
                    tlp_conversacion.Controls.Add(dtp_llamar, dr("columna") + 1, dr("fila"))

                Case 4

                    Dim b_button_proceso_conversacion As New Button
                    b_button_proceso_conversacion = crear_cuadro_herramienta(5, dr("addhandler"), dr("cod_caracteristica"), 0, 1)
                    AddHandler b_button_proceso_conversacion.Click, AddressOf asignar_evento_dinamico_button_name
                    tlp_conversacion.Controls.Add(b_button_proceso_conversacion, dr("columna"), dr("fila"))

            End Select

        Next

        Return tlp_conversacion


    End Function

    ''' <summary>
    ''' The active tab page's Name is converted to the employee code, so a non-numeric name throws.
    ''' The process id is the part after "#" in the first TableLayoutPanel name containing
    ''' "proceso_seleccion". If no panel matches, it stays 0.
    ''' </summary>
    Public Sub crear_conversacion(ByVal sender As Button, ByVal e As EventArgs)
        If MsgBox("Quieres crear una nueva conversación", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        Dim cp As New ConsultasCaptador(Me.id_asunto_, _auth_id, id_cliente_)

        ' The same millisecond timestamp goes into both f_crear and the button label, so the label
        ' matches the stored row.
        Dim fecha As String = Now.ToString("yyyy-MM-dd HH:mm:ss.fff")

        'Recibiendo el id_proceso selección
        Dim tc As New TabControl
        tc = seleccionar_tcinicio(spc_gestion_principal)

        Dim tp As New TabPage
        tp = seleccionar_tabpage_activo(tc)

        Dim id_empleado As Integer = tp.Name

        Dim tlp As New TableLayoutPanel

        Dim id_proceso_seleccion_ As Integer
        ' This local hides the form field of the same name. cp was built with the field through
        ' Me, while the insert uses the asunto looked up for the selection process.
        Dim id_asunto_ As Integer

        For Each ctrl As Control In Me.ObtenerControles(Of TableLayoutPanel)(tp)
            If ctrl.Name.Contains("proceso_seleccion") Then
                tlp = ctrl
                id_proceso_seleccion_ = tlp.Name.Split("#")(1)
                Exit For
            End If
        Next

        id_asunto_ = cp.consulta_string("SELECT id_asunto FROM cptcn_proceso_seleccion WHERE f_eliminar IS NULL AND id_proceso_seleccion = " & id_proceso_seleccion_, "id_asunto")

        Dim id_conversacion As Integer = cp.ejecutar_insert("INSERT INTO cptcn_conversacion (cod_empleado, id_proceso_seleccion, id_asunto, f_crear, e_crear) VALUES (" & id_empleado & ", " & id_proceso_seleccion_ & ", " & id_asunto_ & ", '" & fecha & "', " & _auth_id & ")")

        ' The new id comes before "#". The save handlers split on "#" and take part 0, so the id
        ' must stay first.
        sender.Text = id_conversacion & "# Conversación " & fecha
        sender.Font = New Font(Font.FontFamily, 12, FontStyle.Bold)

        actualizar_elemento_ficha_individual(8)


    End Sub

    Public Sub guardar_caracteristica_conversacion(ByVal sender As Button, ByVal e As EventArgs)

        Dim cp As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        'Obteniendo el id_proceso_conversacion
        Dim id_conversacion As Integer = -1

        Dim tc As New TabControl
        tc = seleccionar_tcinicio(spc_gestion_principal)

        Dim tp As New TabPage
        tp = seleccionar_tabpage_activo(tc)

        ' The loop never exits early, so when several buttons contain "#", the last one enumerated
        ' supplies the id. A text whose part 0 is not numeric throws on conversion.
        For Each ctrl As Control In Me.ObtenerControles(Of Button)(tp)
            If ctrl.Text.Contains("#") Then
                id_conversacion = ctrl.Text.Split("#")(0)
            End If
        Next

        If id_conversacion = -1 Then
            MsgBox("No hay conversacion seleccionada. Proceso cancelado")
            Exit Sub
        End If

        Dim id_caracteristica As Integer
        ' A button placed directly in the conversation or selection panel carries the
        ' characteristic code as its text. A button inside a type-2 group gets its code from the
        ' parent name, where "tlp_X" gives "X".
        If sender.Parent.Name.Contains("proceso_seleccion_conversacion") OrElse sender.Parent.Name = "tlp_conversacion" Then
            id_caracteristica = cp.consulta_string("SELECT id_caracteristica FROM cptcn_caracteristicas_ficha_individual WHERE cod_caracteristica = '" & escapar_texto_sql(sender.Text) & "'", "id_caracteristica")
        Else
            id_caracteristica = cp.consulta_string("SELECT id_caracteristica FROM cptcn_caracteristicas_ficha_individual WHERE cod_caracteristica = '" & escapar_texto_sql(sender.Parent.Name.Replace("tlp_", "")) & "'", "id_caracteristica")
        End If

        'Si la característica es volver_a_llamar
        Dim id_valor As Integer
        ' Buttons named with a numeric lookup id store that id as id_valor. All other buttons
        ' store the characteristic id instead.
        If Not Integer.TryParse(sender.Name, id_valor) Then id_valor = id_caracteristica
        Dim valor As String = sender.Text

        ' The stored value defaults to the button text. For disponibilidad and volver_a_llamar it
        ' becomes the matching picker's date as dd-MM-yyyy. If no picker matches, the text is
        ' kept.
        Select Case sender.Text
            Case "no_contesta", "devuelve_llamada"
                valor = sender.Text
            Case "disponibilidad"
                For Each ctrl_field As Control In Me.ObtenerControles(Of DateTimePicker)(sender.Parent.Parent)
                    Dim dtp_disponibilidad As New DateTimePicker
                    If ctrl_field.Name = "disponibilidad" Then
                        dtp_disponibilidad = ctrl_field
                        valor = dtp_disponibilidad.Value.ToString("dd-MM-yyyy")
                    End If
                Next
            Case "volver_a_llamar"
                For Each ctrl_field As Control In Me.ObtenerControles(Of DateTimePicker)(sender.Parent.Parent)
                    Dim dtp_llamar As New DateTimePicker
                    If ctrl_field.Name = "volver_a_llamar" Then
                        dtp_llamar = ctrl_field
                        valor = dtp_llamar.Value.ToString("dd-MM-yyyy")
                    End If
                Next
        End Select

        Dim c_caracteristica_conversacion As String = ""
        ' Any live row is stamped as deleted before the insert. This leaves one undeleted value
        ' per conversation and characteristic while older values remain as history.
        c_caracteristica_conversacion = cp.consulta_string("SELECT id_caracteristica FROM cptcn_datos_caracteristicas_conversacion WHERE f_eliminar IS NULL AND id_conversacion = " & id_conversacion & " AND id_caracteristica = " & id_caracteristica, "id_caracteristica")

        If c_caracteristica_conversacion <> "" Then
            cp.ejecutar_update("UPDATE cptcn_datos_caracteristicas_conversacion SET f_eliminar = Now(), e_eliminar = " & _auth_id & " WHERE f_eliminar IS NULL AND id_conversacion = " & id_conversacion & " AND id_caracteristica = " & id_caracteristica & ";")
        End If

        cp.ejecutar_insert("INSERT INTO cptcn_datos_caracteristicas_conversacion (id_conversacion, id_caracteristica, id_valor, valor, f_crear, e_crear) 
VALUES (" & id_conversacion & ", " & id_caracteristica & ", " & id_valor & ", '" & escapar_texto_sql(valor) & "', Now(), " & _auth_id & ")")

        ' Characteristic 13 also writes a permanent-leave record. Its cause is looked up using the
        ' button text as cod_causa_bajadefinitiva.
        If id_caracteristica = 13 Then

            'recuperando el id causa para dar de baja_definitiva
            Dim id_empleado_ As Integer = tp.Name
            Dim id_causa_bajadefinitiva As Integer = cp.consulta_string("SELECT id_causa_bajadefinitiva FROM cptcn_causas_bajadefinitiva WHERE f_eliminar IS NULL AND cod_causa_bajadefinitiva = '" & escapar_texto_sql(sender.Text) & "';", "id_causa_bajadefinitiva")

            cp.ejecutar_insert("INSERT INTO cptcn_bajasdefinitivas (cod_empleado, id_causa, f_crear, e_crear) VALUES (" & id_empleado_ & ", " & id_causa_bajadefinitiva & ", Now(), " & _auth_id & ")")

        End If

        actualizar_elemento_ficha_individual(8)

    End Sub

    Public Sub guardar_texto_conversacion(ByVal sender As TextBox, ByVal e As EventArgs)

        Dim cp As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        'Obteniendo el id_proceso_conversacion
        Dim id_conversacion As Integer = -1

        Dim tlp_parent As New TableLayoutPanel
        ' The search runs over the buttons under the text box's grandparent and stops at the first
        ' text containing "#".
        For Each ctrl As Control In Me.ObtenerControles(Of Button)(sender.Parent.Parent)
            If ctrl.Text.Contains("#") Then
                id_conversacion = ctrl.Text.Split("#")(0)
                Exit For
            End If
        Next

        ' Without a positive conversation id nothing is stored, but the element is still refreshed
        ' below.
        If id_conversacion > 0 Then

            'Guardar al detalle caracteristicas
            Dim id_caracteristica As Integer = 8
            ' The free text is always saved as characteristic 8 with id_valor 1, using the same
            ' soft-delete-then-insert pattern as the button values.
            Dim id_valor As Integer = 1
            Dim valor As String = sender.Text

            Dim c_caracteristica_conversacion As String = ""

            c_caracteristica_conversacion = cp.consulta_string("SELECT id_caracteristica FROM cptcn_datos_caracteristicas_conversacion WHERE f_eliminar IS NULL AND id_conversacion = " & id_conversacion & " AND id_caracteristica = " & id_caracteristica, "id_caracteristica")

            If c_caracteristica_conversacion <> "" Then
                cp.ejecutar_update("UPDATE cptcn_datos_caracteristicas_conversacion SET f_eliminar = Now(), e_eliminar = " & _auth_id & " WHERE f_eliminar IS NULL AND id_conversacion = " & id_conversacion & " AND id_caracteristica = " & id_caracteristica & ";")
            End If

            cp.ejecutar_insert("INSERT INTO cptcn_datos_caracteristicas_conversacion (id_conversacion, id_caracteristica, id_valor, valor, f_crear, e_crear) 
VALUES (" & id_conversacion & ", " & id_caracteristica & ", " & id_valor & ", '" & escapar_texto_sql(valor) & "', Now(), " & _auth_id & ")")

        End If

        actualizar_elemento_ficha_individual(8)

    End Sub

    ''' <summary>
    ''' Backslashes are doubled, then single quotes. For example, O'Brien becomes O''Brien and a\b
    ''' becomes a\\b. Nothing is returned unchanged.
    ''' </summary>
    Private Function escapar_texto_sql(ByVal texto As String) As String
        If texto Is Nothing Then Return texto
        Return texto.Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>
    ''' The Tag value of 1 or 0 marks whether a button is selected, and the filter collection below
    ''' reads it. Filters of tipo_filtro_candidato 3 are excluded by the join.
    ''' </summary>
    Public Function botones_activos_consulta_candidatos(ByVal sender As Button, ByVal e As EventArgs)

        'Pintar los botones seleccionados
        If sender.BackColor = Color.PaleGreen Then
            sender.BackColor = SystemColors.Control
            sender.Tag = 0
        Else
            sender.BackColor = Color.PaleGreen
            sender.Tag = 1
        End If

        Dim spay As New SplitContainer
        Dim texto As New ArrayList
        Dim filtros As New ArrayList

        spay = seleccinar_splitcontainer_activo()

        'Recuperar todos los filtros
        Dim cp As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim dt_filtros As DataTable = cp.consulta_datatable("SELECT fb.* FROM cptcn_filtros_candidatos_botones AS fb INNER JOIN cptcn_filtros_candidatos AS f ON f.id_filtro_candidato=fb.id_filtro_candidato 
and f.tipo_filtro_candidato <> 3 WHERE fb.f_eliminar IS NULL ORDER BY fb.id_filtro_candidato")

        For Each dr In dt_filtros.Rows

            For Each ctrl As Control In Me.ObtenerControles(Of Button)(spay)
                If ctrl.Text = dr("texto") And ctrl.Tag = 1 Then 'El tag del botón nos informa si está marcado
                    'Recuperamos los filtros activos
                    Dim nombre As String = dr("texto")
                    ' texto gets one entry per matching row and button, so repeats are possible.
                    ' filtros keeps each filter id only once.
                    texto.Add(nombre)
                    If Not filtros.Contains(dr("id_filtro_candidato")) Then
                        filtros.Add(dr("id_filtro_candidato"))
                    End If
                End If
            Next
        Next

        'Creando la consulta, para recuperar los datos con el resultado del botón.
        Dim consulta = cp.consulta_filtro_candidatos(filtros, texto)

        'Primero eliminar el grupo de controles que sean diferente al splitcontener_menu.
        For j As Integer = spay.Panel2.Controls.Count - 1 To 0 Step -1

            Dim ctrl_child As Control = spay.Panel2.Controls(j)

            spay.Panel2.Controls.Remove(ctrl_child)
            ctrl_child.Dispose()

        Next

        'llamada a la función grafica
        If cp.consulta_datatable(consulta).Rows.Count = 0 Then
            MsgBox("No hay resultados para mostrar")
            Exit Function
        End If

        'Pintando el resultado de la consulta anterior
        Dim g = New dgv_paginado(cp.consulta_datatable(consulta), 3, 1)
        ' The grid is 2 px smaller than Panel2 and offset by 1 px, which leaves a one-pixel margin
        ' on each side.
        g.Width = spay.Panel2.Width - 2
        g.Height = spay.Panel2.Height - 2
        g.Location = New Point(1, 1)

        ' Only DataGridViews that sit directly inside a TableLayoutPanel child of the paged
        ' control get the default hidden-filter formatting.
        For Each ctrl As Control In g.Controls
            If TypeOf ctrl Is TableLayoutPanel Then
                Dim tlp As TableLayoutPanel = ctrl
                For Each ctrl_tlp As Control In tlp.Controls
                    If TypeOf ctrl_tlp Is DataGridView Then
                        Dim dtg As DataGridView = ctrl_tlp
                        formato_dtg(filtro_invisible_defecto.Ocultar_con_filtro_inicial, dtg)
                    End If
                Next
            End If
        Next

        spay.Panel2.Controls.Add(g)

    End Function

End Class
