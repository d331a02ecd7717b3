' Two behaviours of the accommodation form live here: showing or hiding the return-trip fields of
' a trip group box, and building the reservations list panel in the form's main table.
' activar_vuelta_ works only inside the group box that owns the clicked check box, finding its
' controls by name and mirroring the outbound route into the return fields. bt_lista_de_reservas_
' builds a group box holding a 10 by 10 table, loads at most 500 reservations through
' ConsultasCaptador into a grid, and hands grid formatting and double-click recovery to a
' Formatos_dtg instance. Its buttons, search box and date picker are wired to the form's handlers,
' and tooltips are set from each control's Tag only after everything is on the form.
Imports System.Data
Imports MySqlConnector
Imports DataGridViewAutoFilter
Partial Public Class Nuevo_Alojamiento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Check box handler: finds the sibling controls of the sender's group box by name and shows or
    ''' hides the return-trip fields to match the box's state.
    ''' </summary>
    Private Sub activar_vuelta_(ByVal sender As Object, ByVal e As EventArgs)
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim cb_vuelta As New CheckBox
        cb_vuelta = sender
        Dim gb_vuelta As New GroupBox
        ' The search is limited to this group box, so several trip boxes whose controls share the
        ' same names can coexist, and each check box affects only its own.
        gb_vuelta = c.gb_padre(cb_vuelta)

        Dim dtp_vuelta As New DateTimePicker
        ' Exit For keeps the first DateTimePicker named dtp_vuelta. If none is found, the variable
        ' keeps its detached new instance, so the visibility change below touches a control that
        ' is not on the form instead of failing.
        For Each _dtp As Control In c.ObtenerControles(Of DateTimePicker)(gb_vuelta)
            If _dtp.Name = "dtp_vuelta" Then
                dtp_vuelta = _dtp
                Exit For
            End If
        Next
        Dim lb_vuelta As New Label
        For Each _lb As Control In c.ObtenerControles(Of Label)(gb_vuelta)
            If _lb.Name = "lb_vuelta" Then
                lb_vuelta = _lb
                Exit For
            End If
        Next

        ' With As New, each of the two variables gets its own fresh TextBox, which stays in place
        ' when no control of that name exists.
        Dim tb_origen_ida, tb_destino_ida As New TextBox
        ' There is no Exit For here, so if a name appears twice, the last match wins.
        For Each _tb As Control In c.ObtenerControles(Of TextBox)(gb_vuelta)
            If _tb.Name = "tb_destino_ida" Then
                tb_destino_ida = _tb
            ElseIf _tb.Name = "tb_origen_ida" Then
                tb_origen_ida = _tb
            End If
        Next
        Dim tb_origen_vuelta, tb_destino_vuelta As New TextBox
        For Each _tb As Control In c.ObtenerControles(Of TextBox)(gb_vuelta)
            If _tb.Name = "tb_destino_vuelta" Then
                tb_destino_vuelta = _tb
            ElseIf _tb.Name = "tb_origen_vuelta" Then
                tb_origen_vuelta = _tb
            End If
        Next


        If cb_vuelta.Checked Then
            dtp_vuelta.Visible = True
            lb_vuelta.Visible = True
            tb_origen_vuelta.Visible = True
            tb_destino_vuelta.Visible = True
            ' The return route is the outbound route reversed. For example, outbound Madrid to
            ' Sevilla gives return Sevilla to Madrid. The copy happens on every check, overwriting
            ' any edits, while unchecking only hides the fields and keeps their text.
            tb_origen_vuelta.Text = tb_destino_ida.Text
            tb_destino_vuelta.Text = tb_origen_ida.Text
        Else
            dtp_vuelta.Visible = False
            lb_vuelta.Visible = False
            tb_origen_vuelta.Visible = False
            tb_destino_vuelta.Visible = False
        End If

    End Sub


    ''' <summary>
    ''' Builds the reservations list group box and places it at column 0, row 6 of
    ''' tlp_nuevo_alojamiento, spanning 6 rows and 10 columns.
    ''' </summary>
    Private Sub bt_lista_de_reservas_(ByVal sender As Object, ByVal e As EventArgs)
        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim f As New Formatos_dtg(_permisos, _auth_id)

        Dim borrar As Boolean = False
        ' Called before the new group box is created, with the same column and row it is later
        ' placed at.
        borrar = borrar_gb_posicion(0, 6) 'necesario


        Dim gb_listado_reservas As New GroupBox
        gb_listado_reservas = crear_gb("gb_listado_reservas", "Lista de Reservas", "1")

        Dim tlp_reservas As New TableLayoutPanel
        With tlp_reservas
            .Location = New System.Drawing.Point(1, 1)
            .Name = "tlp_reservas"
            .ColumnCount = 10
            .RowCount = 10
            .AutoSize = True
            .AutoSizeMode = AutoSizeMode.GrowAndShrink
        End With
        ' Percent styles act as relative weights, so ten rows of 1/10 each share the height
        ' equally.
        For i As Integer = 0 To tlp_reservas.RowCount - 1
            tlp_reservas.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp_reservas.RowCount))
        Next
        ' Column weights are 0.14 for columns 0 to 4, 0.17 for column 5 and 0.03 for columns 6 to
        ' 9, about 0.99 in total. The search box therefore gets roughly 17/99 of the width and
        ' each icon button roughly 3/99.
        For i As Integer = 0 To tlp_reservas.ColumnCount - 1
            If i > 5 Then
                tlp_reservas.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.03))
            ElseIf i = 5 Then
                tlp_reservas.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.17))
            Else
                tlp_reservas.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.14))
            End If

        Next
        tlp_reservas.Dock = DockStyle.Fill

        'creamos el datatable del área 
        Dim dt_listado_reservas As New DataTable
        ' The limit clause is passed as text, so this first load and the refresh button's tooltip
        ' both refer to the latest 500 rows.
        dt_listado_reservas = c.GetEmpleados_Reservas_alojamiento("", "", " LIMIT 500")
        'creamos el datagrid view  
        Dim dgv_reservas As New DataGridView
        dgv_reservas = dgv_relacion_reservas(dt_listado_reservas, "dtg_relacion_reservas")
        ' Both lambdas capture the same Formatos_dtg instance, so binding formatting and
        ' double-click recovery for this grid share its permissions and user id.
        AddHandler dgv_reservas.DataBindingComplete, Sub(sender1 As Object, e1 As DataGridViewBindingCompleteEventArgs)
                                                         f.dgv_DataBindingComplete_listado_reservas(sender1, e1)
                                                     End Sub
        AddHandler dgv_reservas.CellDoubleClick, Sub(sender1 As Object, e1 As DataGridViewCellEventArgs)
                                                     f.recuperar_reserva(sender1, e1)
                                                 End Sub

        Dim bt_cerrar_cursos As New Button
        ' As the assignments show, nuevo_objeto's first argument selects the control kind: 5 for
        ' buttons, 2 for a text box, 3 for a date picker and 1 for a combo box.
        bt_cerrar_cursos = c.nuevo_objeto(5, "bt_cerrar", "", "Cerrar listado")
        Dim buscar As String = "x_cerrar"
        ' The variable buscar is reused as the resource key for each button image.
        ' ResourceManager.GetObject returns Nothing for an unknown key, which leaves the button
        ' without an image.
        bt_cerrar_cursos.BackgroundImage = My.Resources.ResourceManager.GetObject(buscar)
        bt_cerrar_cursos.BackgroundImageLayout = ImageLayout.Zoom
        bt_cerrar_cursos.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_cerrar_cursos.Click, AddressOf bt_cerrar_hoteles_

        Dim tb_buscar As New TextBox
        tb_buscar = c.nuevo_objeto(2, "tb_buscar", "", "Introduce el texto a buscar en cualquier campo texto de la tabla")
        tb_buscar.Padding = New Padding(0)
        tb_buscar.Multiline = True
        ' The filter runs on every TextChanged event, so each keystroke re-filters the grid.
        AddHandler tb_buscar.TextChanged, AddressOf tb_buscar_reservas_por_texto


        Dim bt_limpiar_buscador As New Button
        bt_limpiar_buscador = c.nuevo_objeto(5, "bt_limpiar_buscador", "", "Borra el cuadro de texto de buscar cursos")
        bt_limpiar_buscador.Padding = New Padding(0)
        buscar = "limpiar"
        bt_limpiar_buscador.BackgroundImage = My.Resources.ResourceManager.GetObject(buscar)
        bt_limpiar_buscador.BackgroundImageLayout = ImageLayout.Zoom
        bt_limpiar_buscador.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_limpiar_buscador.Click, AddressOf limpiar_datos_buscador

        Dim bt_actualizar As New Button
        bt_actualizar = c.nuevo_objeto(5, "bt_actualizar_datos", "", "Actualiza el listado de reservas, solo las 500 últimas")
        bt_actualizar.Padding = New Padding(0)
        buscar = "actualizar1"
        bt_actualizar.BackgroundImage = My.Resources.ResourceManager.GetObject(buscar)
        bt_actualizar.BackgroundImageLayout = ImageLayout.Zoom
        bt_actualizar.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_actualizar.Click, AddressOf restaurar_listado_reservas_limit_500


        Dim bt_eliminar As New Button
        bt_eliminar = c.nuevo_objeto(5, "bt_eliminar_reserva", "", 4)
        bt_eliminar.Padding = New Padding(0)
        buscar = "menos1"
        bt_eliminar.BackgroundImage = My.Resources.ResourceManager.GetObject(buscar)
        bt_eliminar.BackgroundImageLayout = ImageLayout.Zoom
        bt_eliminar.TextImageRelation = TextImageRelation.ImageAboveText
        ' Delete, modify, cancel and change-delegation all share eventos_listado_reservas, so that
        ' handler has to tell them apart from the sender.
        AddHandler bt_eliminar.Click, AddressOf eventos_listado_reservas

        '//tabla listado de reservas.
        Dim tlp_Botones_lista_reservas As New TableLayoutPanel
        tlp_Botones_lista_reservas.Name = "tlp_Botones_lista_reservas"
        tlp_Botones_lista_reservas.ColumnCount = 12
        tlp_Botones_lista_reservas.RowCount = 1
        tlp_Botones_lista_reservas.AutoSize = True
        tlp_Botones_lista_reservas.AutoSizeMode = AutoSizeMode.GrowAndShrink
        For i As Integer = 0 To tlp_Botones_lista_reservas.ColumnCount - 1
            tlp_Botones_lista_reservas.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp_Botones_lista_reservas.ColumnCount))
        Next
        For i As Integer = 0 To tlp_Botones_lista_reservas.RowCount - 1
            tlp_Botones_lista_reservas.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp_Botones_lista_reservas.RowCount))
        Next
        tlp_Botones_lista_reservas.Dock = DockStyle.Fill

        Dim bt_Modificar_reserva As New Button
        bt_Modificar_reserva = c.nuevo_objeto(5, "bt_Modificar", "Mod Check In, Check out", 2)
        AddHandler bt_Modificar_reserva.Click, AddressOf eventos_listado_reservas
        tlp_Botones_lista_reservas.Controls.Add(bt_Modificar_reserva, 0, 0)

        Dim bt_Anulada_reserva As New Button
        bt_Anulada_reserva = c.nuevo_objeto(5, "bt_Anular_alojamiento", "Anular", 1)
        AddHandler bt_Anulada_reserva.Click, AddressOf eventos_listado_reservas
        tlp_Botones_lista_reservas.Controls.Add(bt_Anulada_reserva, 1, 0)

        Dim bt_sms_anulado As New Button
        bt_sms_anulado = c.nuevo_objeto(5, "bt_sms_anulado", "SMS Anulado", 6)
        tlp_Botones_lista_reservas.Controls.Add(bt_sms_anulado, 2, 0)

        Dim bt_lista_completa As New Button
        bt_lista_completa = c.nuevo_objeto(5, "bt_listado_completo", "Restaurar Listado", "Actualiza el listado de reservas, el listado completo")
        AddHandler bt_lista_completa.Click, AddressOf restaurar_listado_reservas
        tlp_Botones_lista_reservas.Controls.Add(bt_lista_completa, 4, 0)

        Dim bt_autofiltro As New Button
        bt_autofiltro = c.nuevo_objeto(5, "bt_reservas_con_filtro_0", "Autofiltros", "Inserta los filtros automaticos en el listado")
        AddHandler bt_autofiltro.Click, AddressOf convertir_en_autofiltro
        tlp_Botones_lista_reservas.Controls.Add(bt_autofiltro, 5, 0)

        Dim dtp_filtro_mensual As New DateTimePicker
        ' The filter is applied on Leave, so picking a month takes effect only when focus moves
        ' off the picker.
        dtp_filtro_mensual = c.nuevo_objeto(3, "dtp_filtro_mensual", "", 5)
        AddHandler dtp_filtro_mensual.Leave, AddressOf filtro_mensual_listado_reservas
        ' Controls.Add with a column puts the picker in cell 3, between the SMS and restore
        ' buttons, whatever the order in which controls are added.
        tlp_Botones_lista_reservas.Controls.Add(dtp_filtro_mensual, 3, 0)

        Dim cb_camiar_delegacion As New ComboBox
        cb_camiar_delegacion = c.nuevo_objeto(1, "cb_camiar_delegacion", "", 7)
        Dim dt_delegaciones As New DataTable
        ' Delegations come from companies 1 and 3, excluding the 'Eliminada' type. The codigo
        ' field supplies each item's value and the uppercased nombre its display text.
        dt_delegaciones = c.consulta_datatable("SELECT DISTINCT id_delegacion as codigo, ucase(delegacion) as nombre FROM delegaciones WHERE id_empresa IN(1,3) AND cod_tipo NOT IN('Eliminada');")
        tlp_Botones_lista_reservas.Controls.Add(cb_camiar_delegacion, 6, 0)

        Dim bt_cambiar_delegacion As New Button
        bt_cambiar_delegacion = c.nuevo_objeto(5, "bt_cambiar_delegacion", "Cambiar Dlg", 5)
        AddHandler bt_cambiar_delegacion.Click, AddressOf eventos_listado_reservas
        tlp_Botones_lista_reservas.Controls.Add(bt_cambiar_delegacion, 7, 0)


        ' Row 0 is split between the button strip, which spans columns 0 to 4, the search box in
        ' column 5 and the four icon buttons in columns 6 to 9.
        tlp_reservas.Controls.Add(tlp_Botones_lista_reservas, 0, 0)
        tlp_reservas.SetColumnSpan(tlp_Botones_lista_reservas, 5)

        tlp_reservas.Controls.Add(tb_buscar, 5, 0)
        tlp_reservas.Controls.Add(bt_limpiar_buscador, 6, 0)
        tlp_reservas.Controls.Add(bt_eliminar, 7, 0)
        tlp_reservas.Controls.Add(bt_actualizar, 8, 0)
        tlp_reservas.Controls.Add(bt_cerrar_cursos, 9, 0)

        ' The grid fills rows 1 to 9 across all ten columns, under the toolbar row.
        tlp_reservas.Controls.Add(dgv_reservas, 0, 1)
        tlp_reservas.SetColumnSpan(dgv_reservas, 10)
        tlp_reservas.SetRowSpan(dgv_reservas, 9)
        gb_listado_reservas.Controls.Add(tlp_reservas)
        ' This loop reaches only the group box's direct child, the outer table. Nested controls
        ' inherit its Arial 8 font through WinForms' ambient Font unless they set their own.
        For Each oControl As Control In gb_listado_reservas.Controls
            oControl.Font = New Font("arial", 8, FontStyle.Regular)
        Next
        tlp_nuevo_alojamiento.Controls.Add(gb_listado_reservas, 0, 6)
        tlp_nuevo_alojamiento.SetRowSpan(gb_listado_reservas, 6)
        tlp_nuevo_alojamiento.SetColumnSpan(gb_listado_reservas, 10)
        ' The delegations are bound once the list is on the form: under Mono a combo bound before,
        ' next to the already bound grid, is left with no items.
        c.cargar_combobox(cb_camiar_delegacion, dt_delegaciones, "nombre", "codigo")
        ' Tooltips are assigned last, from each control's Tag, after every button and text box has
        ' been added to the group box.
        Dim tp_2 As New ToolTip
        For Each _bt As Control In c.ObtenerControles(Of Button)(gb_listado_reservas)
            Dim bt_2 As New Button
            bt_2 = _bt
            tp_2.SetToolTip(bt_2, bt_2.Tag)
        Next
        For Each _tb As Control In c.ObtenerControles(Of TextBox)(gb_listado_reservas)
            Dim tb_2 As New TextBox
            tb_2 = _tb
            tp_2.SetToolTip(tb_2, tb_2.Tag)
        Next

    End Sub

End Class
