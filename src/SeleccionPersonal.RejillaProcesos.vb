' Event handlers for the grids and forms of the personnel-selection tabs. Binding-complete
' handlers colour the rows. Clicks on a row load that person's saved characteristics into the edit
' or create panel of the active tab, and a double-click opens a selection process. A button writes
' each selected row's code column back to the table named in cptcn_elementos_generales, then
' refreshes the grid. Every handler finds its context the same way: the active tab comes from
' seleccionar_tcinicio(spc_gestion_principal), and that tab's Tag is the tab id. ConsultasCaptador
' is built from the form's id_asunto_, _auth_id and id_cliente_.
Imports System.CodeDom.Compiler
Imports System.Net.Mail
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Messaging
Imports System.Security.Authentication.ExtendedProtection
Imports DataGridViewAutoFilter
Imports MySqlConnector
Partial Public Class SeleccionPersonal
    Inherits Form

    ''' <summary>
    ''' Styles the individual-process grid after binding. Rows are banded by the last digit of their
    ''' index, so index 12 ends in "2" and turns LightGray while 13 turns WhiteSmoke. A reserva
    ''' value of "1" then overrides the band with Orange. Any exception, such as a grid without a
    ''' reserva column, is swallowed and leaves the remaining rows unstyled.
    ''' </summary>
    Public Sub dgv_DataBindingComplete_procesos_individuales(ByVal sender As DataGridView, ByVal e As DataGridViewBindingCompleteEventArgs)
        Try

            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            For Each row As DataGridViewRow In sender.Rows

                If "0,2,4,6,8".Contains(row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If

                ' Convert.ToString turns Nothing and DBNull into an empty string, so such rows
                ' keep their band colour.
                Dim valor As String = Convert.ToString(row.Cells("reserva").Value)
                If valor = "1" Then
                    row.DefaultCellStyle.BackColor = Color.Orange
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same banding as the individual-process grid, but cells are left-aligned and a listado value
    ''' of "1" paints the row DodgerBlue.
    ''' </summary>
    Public Sub dgv_DataBindingComplete_candidatos(ByVal sender As DataGridView, ByVal e As DataGridViewBindingCompleteEventArgs)
        Try

            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft



            For Each row As DataGridViewRow In sender.Rows

                If "0,2,4,6,8".Contains(row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If

                Dim valor As String = Convert.ToString(row.Cells("listado").Value)
                If valor = "1" Then
                    row.DefaultCellStyle.BackColor = Color.DodgerBlue
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Acts only on a double-click in column 0 of a data row, since the header row reports RowIndex
    ''' -1. It acts only when the active tab's Tag is 1.
    ''' </summary>
    Private Sub DoubleClick_dtg(ByVal sender As DataGridView, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)

        Dim Tabcontrol_principal As New System.Windows.Forms.TabControl
        Tabcontrol_principal = seleccionar_tcinicio(spc_gestion_principal)

        Dim consulta_seleccion As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        If Not (e.RowIndex = -1) And e.ColumnIndex = 0 Then

            sender.Rows(e.RowIndex).Selected = True

            Dim dt As New DataTable
            Dim id_pestaña As Integer = Tabcontrol_principal.TabPages(Tabcontrol_principal.SelectedIndex).Tag

            If id_pestaña = 1 Then
                ' Si la pestaña es de candidatos
                Dim id_asunto As Integer = sender.Rows(e.RowIndex).Cells("id_asunto").Value
                ' Column 0 is taken as the person id and column 1 as the name, so the candidate
                ' grid must keep that column order.
                Dim id_persona As Integer = sender.Rows(e.RowIndex).Cells(0).Value
                Dim nombre As String = sender.Rows(e.RowIndex).Cells(1).Value

                ' The combo is set to the row's process before abrir_proceso_seleccion runs, so
                ' that selection is in place when the process opens.
                ComboBox1.SelectedValue = id_asunto

                abrir_proceso_seleccion(id_pestaña, id_persona, nombre, id_asunto)
            End If

        End If

    End Sub

    ''' <summary>
    ''' On any data-row click it picks the active editing panel of the current tab and fills it with
    ''' the clicked person's stored characteristics. The person id is read from column 0. Buttons
    ''' whose characteristic has a stored value are marked PaleGreen with Tag 1, the flag that
    ''' caracteristicas_activadas later reads.
    ''' </summary>
    Public Sub Click_dtg(ByVal sender As DataGridView, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

        Dim Tabcontrol_principal As New System.Windows.Forms.TabControl
        Tabcontrol_principal = seleccionar_tcinicio(spc_gestion_principal)

        Dim consulta_seleccion As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        If Not (e.RowIndex = -1) Then
            sender.Rows(e.RowIndex).Selected = True

            '== Valores de la pestaña seleccionada ==
            Dim id_pestaña As Integer = Tabcontrol_principal.TabPages(Tabcontrol_principal.SelectedIndex).Tag
            Dim id_persona As Integer = sender.Rows(e.RowIndex).Cells(0).Value

            Dim spc_activo As New SplitContainer

            ' When several split containers match, the last one found wins.
            For Each control2 As Control In ObtenerControles(Of SplitContainer)(Tabcontrol_principal.TabPages(Tabcontrol_principal.SelectedIndex))
                If control2.Name.Contains("editar") Or control2.Name.Contains("crear_panel") Or control2.Name.Contains("_marcar_end") Then
                    spc_activo = control2
                End If
            Next

            ' If nothing matched, spc_activo is still the unnamed container created above, its
            ' Name is empty, and the handler stops. Only "editar" and "crear_panel" reset
            ' parameters first; "_marcar_end" is filled without a reset.
            If Not spc_activo.Name.Contains("editar") And Not spc_activo.Name.Contains("crear_panel") And Not spc_activo.Name.Contains("_marcar_end") Then
                Exit Sub
            Else
                If spc_activo.Name.Contains("editar") Then
                    reset_parametros("editar")
                ElseIf spc_activo.Name.Contains("crear_panel") Then
                    reset_parametros("crear_panel")
                End If
            End If

            '== Se cargan los datos de los empleados en la pestaña, en el fomularios de escritura ==
            Dim data As DataTable = consulta_seleccion.caracteristicas_individuales(id_pestaña, id_persona)

            ' Se recorre cada fila
            For Each row In data.Rows
                Dim id_valor As Integer = row("id_valor")      ' ID del valor (ComboBox)
                Dim valor As String = row("valor")        ' Valor string (input)
                Dim nombre_col As String = row("cod_caracteristica")  ' Nombre de columna en tu form

                ' Buscar controles con relación a esa columna
                For Each control As Control In ObtenerControles(Of Button)(spc_activo.Panel1)
                    ' Matching is by substring, so one characteristic code fills every control
                    ' whose name contains it.
                    If control.Name.Contains(nombre_col) Then
                        Dim Boton_ As Button = control
                        Boton_.BackColor = Color.PaleGreen
                        Boton_.Tag = 1
                    End If
                Next
                For Each control As Control In ObtenerControles(Of ComboBox)(spc_activo.Panel1)
                    If control.Name.Contains(nombre_col) Then
                        Dim combo As ComboBox = control
                        combo.SelectedValue = id_valor
                    End If
                Next

                For Each control As Control In ObtenerControles(Of TextBox)(spc_activo.Panel1)
                    If control.Name.Contains(nombre_col) Then
                        Dim texto As TextBox = control
                        texto.Text = valor
                    End If
                Next

                For Each control As Control In ObtenerControles(Of DateTimePicker)(spc_activo.Panel1)
                    If control.Name.Contains(nombre_col) Then
                        Dim fecha As DateTimePicker = control
                        ' DateTime.Parse uses the current culture and throws if the stored value
                        ' is not a date; nothing here catches it.
                        fecha.Value = DateTime.Parse(valor)
                    End If
                Next

                For Each control As Control In ObtenerControles(Of CheckBox)(spc_activo.Panel1)
                    If control.Name.Contains(nombre_col) Then
                        Dim checkbox As CheckBox = control
                        ' The string is converted to Boolean by VB rules, so "1" or "True" checks
                        ' the box and "0" clears it. This matches the "0_1" and "0_0" strings
                        ' caracteristicas_activadas produces for checkboxes.
                        checkbox.Checked = valor
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Copies each selected row's cod_ cell value back into the database for the element whose id
    ''' is stored in the results grid's Tag, then rebuilds the grid.
    ''' </summary>
    Public Sub bt_cambiar_nombre(sender As Button, e As EventArgs)

        Dim consulta_ As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim Tabcontrol_principal As New System.Windows.Forms.TabControl
        Tabcontrol_principal = seleccionar_tcinicio(spc_gestion_principal)

        Dim Datagridview_principal As New DataGridView

        ' The last DataGridView of the active tab's results panel (Panel2) is used, and its Tag
        ' holds the id_elemento_general. Mono lists Panel2 before Panel1, so searching the whole tab
        ' would end on the panel's own grid.
        For Each control3 As Control In ObtenerControles(Of DataGridView)(seleccinar_splitcontainer_activo().Panel2)
            If TypeOf control3 Is DataGridView Then
                Datagridview_principal = control3
            End If
        Next
        Dim id_elemento_general As Integer = Datagridview_principal.Tag

        Dim cod_dtg As String = ""
        Dim tabla_principal As String = ""
        Dim cod_tabla_principal As String = ""

        ' From the configuration row, campo_id gives the key column and tabla_elemento_general the
        ' table. For example, "id_puesto" becomes key "id_puesto" and value column "cod_puesto".
        ' If several rows match, the last one wins.
        Dim datos As DataTable = consulta_.consulta_datatable("SELECT * FROM cptcn_elementos_generales WHERE id_elemento_general = " & id_elemento_general)

        For Each fila In datos.Rows
            cod_dtg = fila("campo_id")
            tabla_principal = fila("tabla_elemento_general")
            cod_tabla_principal = fila("campo_id").ToString.Replace("id_", "cod_")
        Next

        ' The selection is checked only after the configuration query has run.
        If Datagridview_principal.SelectedRows.Count = 0 Then
            MsgBox("No ha seleccionado nada para modificar. proceso cancelado")
            Exit Sub
        End If

        Dim conexion As New Conexion
        If conexion.isOpen = False Then
            conexion.abrirConexion()
        End If

        ' The Finally closes the connection even when an UPDATE throws, though rows updated before
        ' the failure stay changed.
        Try
            For Each row In Datagridview_principal.SelectedRows
                Dim codigo As Integer = Datagridview_principal.Rows(row.Index).Cells(cod_dtg).Value
                ' The cell value is converted to a string, so a DBNull cell is written as an empty
                ' string.
                Dim id As String = Convert.ToString(Datagridview_principal.Rows(row.Index).Cells(cod_tabla_principal).Value)
                ' Table and column names are concatenated from the configuration row, while the
                ' value and key travel as parameters.
                Using comando As New MySqlCommand("UPDATE " & tabla_principal & " SET " & cod_tabla_principal & " = @valor WHERE " & cod_dtg & " = @codigo", conexion.conexion)
                    comando.Parameters.AddWithValue("@valor", If(id, ""))
                    comando.Parameters.AddWithValue("@codigo", codigo)
                    comando.ExecuteNonQuery()
                End Using
            Next

        Finally
            conexion.cerrarConexion()
        End Try

        ' Passes the tab Name, whose format actualizar_grid_captacion parses.
        Call actualizar_grid_captacion(id_elemento_general, Tabcontrol_principal.TabPages(Tabcontrol_principal.SelectedIndex).Text, Tabcontrol_principal.TabPages(Tabcontrol_principal.SelectedIndex).Name)

    End Sub

    ''' <summary>
    ''' Finds the first button flagged with Tag 1 whose Text contains caract, then reads the control
    ''' in column 1 of the same layout row. It encodes that control as "id_text": a combo gives
    ''' "SelectedValue_Text", a date gives "0_2024-01-31"-style text, and a checked box gives "0_1".
    ''' With no match the function ends without Return and yields Nothing.
    ''' </summary>
    Private Function caracteristicas_activadas(caract As String, panel As String) As String

        Dim Tabcontrol_principal As New System.Windows.Forms.TabControl
        Tabcontrol_principal = seleccionar_tcinicio(spc_gestion_principal)

        Dim resultado As String = ""
        Dim id_pestaña As Integer = Tabcontrol_principal.TabPages(Tabcontrol_principal.SelectedIndex).Tag

        ''==Selección de panel correspondiente
        Dim spc_activo As New SplitContainer
        spc_activo = seleccinar_splitcontainer_activo()

        Dim tlp_padre As New TableLayoutPanel
        '== se recorren los tablelayoutpanel del panel 1 del spc activo, esto para encontrar los controles 
        For Each control As Control In ObtenerControles(Of TableLayoutPanel)(spc_activo.Panel1)
            tlp_padre = control


            '== Controles asociados al panel 1 de cada spc, donde se encuentran los botones que determinan si true o false una caracteristica
            For Each control2 As Control In ObtenerControles(Of Button)(tlp_padre)
                ' IsNumeric guards the Tag before it is compared with 1, so buttons without a
                ' numeric Tag are skipped.
                If control2.Text.Contains(caract) And IsNumeric(control2.Tag) Then
                    If control2.Tag = 1 Then
                        Dim fila As Integer = tlp_padre.GetRow(control2)
                        Dim control_celda = tlp_padre.GetControlFromPosition(1, fila)

                        If TypeOf control_celda Is ComboBox Then
                            Dim combo As ComboBox = control_celda
                            resultado = combo.SelectedValue & "_" & combo.Text
                            Return resultado
                        ElseIf TypeOf control_celda Is TextBox Then
                            Dim text As TextBox = control_celda
                            ' An empty text box is reported with id -1 and a filled one with id 0,
                            ' so "-1_" means blank.
                            resultado = IIf(text.Text = "", "-1" & "_" & text.Text, "0" & "_" & text.Text)
                            Return resultado
                        ElseIf TypeOf control_celda Is DateTimePicker Then
                            Dim fecha As DateTimePicker = control_celda
                            resultado = "0" & "_" & fecha.Value.ToString("yyyy-MM-dd")
                            Return resultado
                        ElseIf TypeOf control_celda Is CheckBox Then
                            Dim check As CheckBox = control_celda
                            resultado = "0" & "_" & IIf(check.Checked, 1, 0)
                            Return resultado
                        End If
                    End If
                End If
            Next
        Next
    End Function

    ''' <summary>
    ''' Builds a DISTINCT name/code list from any table aliased as x. With tabla "t", campo_id
    ''' "id_t", campo_nombre "nombre", asunto 1 and id_asunto 5 it runs "SELECT DISTINCT x.nombre as
    ''' nombre, x.id_t AS codigo FROM t as x WHERE x.id_proceso_seleccion = 5". When asunto is 0
    ''' there is no filter.
    ''' </summary>
    Private Function datatable_caracteristicas(tabla As String, campo_id As String, campo_nombre As String, asunto As Integer, id_asunto As Integer) As DataTable

        Dim resultado As New DataTable
        Dim where As String
        Dim order_by As String

        Dim conexion As New Conexion
        If conexion.isOpen = False Then
            conexion.abrirConexion()
        End If

        If asunto = 0 Then
            where = ""
            ' The "x." prefix is skipped whenever the name contains the letter x anywhere, not
            ' only when it is already qualified.
            campo_nombre = IIf(campo_nombre.Contains("x"), campo_nombre, "x." & campo_nombre)
        Else
            where = " WHERE x.id_proceso_seleccion = " & id_asunto
            campo_nombre = IIf(campo_nombre.Contains("x"), campo_nombre, "x." & campo_nombre)
        End If

        Dim consulta_sql As String = "SELECT DISTINCT " & campo_nombre & " as nombre, x." & campo_id & " AS codigo FROM " & tabla & " as x" & where & order_by

        Dim adapter As New MySqlDataAdapter(consulta_sql, conexion.conexion)
        adapter.Fill(resultado)

        conexion.cerrarConexion()

        Return resultado
    End Function

    ''' <summary>
    ''' When the date changes, it reloads every ComboBox tagged "empl" in the active tab with the
    ''' employees active on that date. It keeps the previous selection when there was one.
    ''' </summary>
    Private Sub cargar_empleados_por_fecha(ByVal sender As DateTimePicker, ByVal e As System.EventArgs)

        Dim consulta_seleccion As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim Tabcontrol_principal As New System.Windows.Forms.TabControl
        Tabcontrol_principal = seleccionar_tcinicio(spc_gestion_principal)

        For Each pestaña As System.Windows.Forms.TabPage In Tabcontrol_principal.TabPages
            With pestaña
                ' The active tab is identified by comparing each page's TabIndex property with the
                ' control's SelectedIndex.
                If .TabIndex = Tabcontrol_principal.SelectedIndex Then
                    For Each control As System.Windows.Forms.Control In pestaña.Controls

                        If TypeOf (control) Is SplitContainer Then
                            Dim spc As SplitContainer = control

                            For Each control2 As Control In ObtenerControles(Of ComboBox)(spc.Panel1)
                                If control2.Tag = "empl" Then
                                    Dim cbx As ComboBox = control2
                                    ' A missing or non-positive selection is recorded as -1,
                                    ' meaning nothing to restore.
                                    Dim id_persona As Integer = IIf((IsNothing(cbx.SelectedValue) Or cbx.SelectedValue < 1), -1, cbx.SelectedValue)
                                    Dim consulta As New DataTable
                                    consulta = consulta_seleccion.GetEmpleadosAlta(sender.Value.ToString("yyyy-MM-dd"))
                                    cargar_combobox(cbx, consulta)
                                    ' With no previous person, the first row's second column is
                                    ' selected instead; an empty result leaves the combo
                                    ' unselected.
                                    If id_persona <> -1 Then
                                        cbx.SelectedValue = id_persona
                                    ElseIf consulta.Rows.Count > 0 Then
                                        cbx.SelectedValue = consulta.Rows(0).Item(1).ToString
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the results grid after an update. The tab Name is parsed first: element 10 expects
    ''' "prefix_N" and takes N, while other elements take the number before "#". For example, "3#x"
    ''' gives 3 and "proc_7" gives 7. A name not in that format throws.
    ''' </summary>
    Private Sub actualizar_grid_captacion(id_elemento_general As Integer, pestaña_text As String, pestaña_num As String)

        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim spc_activo As New SplitContainer
        spc_activo = seleccinar_splitcontainer_activo()
        Dim resultado As New DataTable

        Dim id_asunto As Integer
        Dim num_tabcontrol As Integer

        If Not (id_elemento_general = 10) Then
            num_tabcontrol = Integer.Parse(pestaña_num.Split("#")(0))
        Else
            id_asunto = Integer.Parse(pestaña_num.Split("_")(1))

        End If

        ' Only element 1 is reloaded, using the characteristics query for process-selection id 1
        ' into the active split container.
        If id_elemento_general = 1 Then
            resultado = consulta.consulta_datatable(consulta.wm_caracteristicas_de_proceso_seleccion(1))
            llenar_datagridview(resultado, spc_activo, pestaña_num, 1)
        End If
    End Sub

End Class
