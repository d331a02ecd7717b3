' Runs the employee-leave screen: double-clicking an employee row fills the detail controls, and a
' group box built at runtime holds one button per attachable file type. Each button's left-click
' menu hands uploading, attaching or viewing to Enviar_email, passing the clicked menu item, whose
' Tag is copied from the button. The request grid is reloaded by a tick counter, by a refresh
' button and after soft-deleting requests that have no live data rows. Carbon-copy addresses live
' in list_cc, are stored per request in a table, and are redrawn as labels by pintar_concopia
' after every change to the list.
Imports System.Data
Imports MySqlConnector
Imports DataGridViewAutoFilter


Partial Public Class Baja
    Inherits System.Windows.Forms.Form

#Region "Formulario"
    ''' <summary>
    ''' Copies the double-clicked row into the detail controls, turning each DBNull cell into "",
    ''' resolves the job category from the puesto id, then recolors the attachments area for the
    ''' shown employee.
    ''' </summary>
    Private Sub dtg_empleados_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dtg_empleados.CellDoubleClick
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dtg_tabla_paso As New DataGridView
        dtg_tabla_paso = CType(sender, DataGridView)

        Dim codigo_empleado As String = IIf(IsDBNull(dtg_tabla_paso.Rows(e.RowIndex).Cells("cod_empleado").Value), "", dtg_tabla_paso.Rows(e.RowIndex).Cells("cod_empleado").Value)
        Dim nombre_empleado As String = IIf(IsDBNull(dtg_tabla_paso.Rows(e.RowIndex).Cells("nombre").Value), "", dtg_tabla_paso.Rows(e.RowIndex).Cells("nombre").Value)
        Dim nif_empleado As String = IIf(IsDBNull(dtg_tabla_paso.Rows(e.RowIndex).Cells("nif").Value), "", dtg_tabla_paso.Rows(e.RowIndex).Cells("nif").Value)
        Dim naf_empleado As String = IIf(IsDBNull(dtg_tabla_paso.Rows(e.RowIndex).Cells("naf").Value), "", dtg_tabla_paso.Rows(e.RowIndex).Cells("naf").Value)
        Dim f_nacimiento As String = IIf(IsDBNull(dtg_tabla_paso.Rows(e.RowIndex).Cells("f_nacimiento").Value), "", dtg_tabla_paso.Rows(e.RowIndex).Cells("f_nacimiento").Value)
        Dim f_baja As String = IIf(IsDBNull(dtg_tabla_paso.Rows(e.RowIndex).Cells("f_alta_baja").Value), "", dtg_tabla_paso.Rows(e.RowIndex).Cells("f_alta_baja").Value)
        Dim tipo_contrato As String = IIf(IsDBNull(dtg_tabla_paso.Rows(e.RowIndex).Cells("tipo_contrato").Value), "", dtg_tabla_paso.Rows(e.RowIndex).Cells("tipo_contrato").Value)
        Dim f_fin_contrato As String = IIf(IsDBNull(dtg_tabla_paso.Rows(e.RowIndex).Cells("f_fin_contrato").Value), "", dtg_tabla_paso.Rows(e.RowIndex).Cells("f_fin_contrato").Value)
        Dim puesto_empleado As String = IIf(IsDBNull(dtg_tabla_paso.Rows(e.RowIndex).Cells("id_puesto").Value), "", dtg_tabla_paso.Rows(e.RowIndex).Cells("id_puesto").Value)
        Dim causa_baja As String = IIf(IsDBNull(dtg_tabla_paso.Rows(e.RowIndex).Cells("causa_de_baja").Value), "", dtg_tabla_paso.Rows(e.RowIndex).Cells("causa_de_baja").Value)
        Dim observaciones As String = IIf(IsDBNull(dtg_tabla_paso.Rows(e.RowIndex).Cells("observaciones").Value), "", dtg_tabla_paso.Rows(e.RowIndex).Cells("observaciones").Value)
        ' Category text is the job name followed by its id in brackets, so name X with id 12 gives
        ' "X (12)".
        Dim categoria_ As String = consulta.consulta_string("SELECT CONCAT(fr.puesto, ' (', fr.id_puesto, ')') as puesto FROM fr_puestos as fr WHERE fr.id_puesto = " & puesto_empleado, "puesto")

        tb_codigo_empleado.Text = codigo_empleado
        tb_nombre_empleado.Text = nombre_empleado
        tb_nif.Text = nif_empleado
        tb_naf.Text = naf_empleado
        ' An empty string cannot be converted to a Date, so a missing date clears the picker's
        ' text instead of assigning a value.
        If f_nacimiento = "" Then
            dtp_f_nacimiento.ResetText()
        Else
            dtp_f_nacimiento.Value = f_nacimiento
        End If
        ' The short format is set before the value so the leave date appears as a date only.
        dtp_f_baja.Format = DateTimePickerFormat.Short
        dtp_f_baja.CustomFormat = False
        If f_baja = "" Then
            dtp_f_baja.ResetText()
        Else
            dtp_f_baja.Value = f_baja
        End If
        tb_categoria.Text = categoria_
        tb_tc.Text = tipo_contrato
        tb_f_fin_contrato.Text = f_fin_contrato
        ' The cause text is turned into an id, and the combo selects the item whose ValueMember
        ' matches it. This needs the combo to be bound with a value column, as cargar_combobox
        ' does.
        cb_causas_baja.SelectedValue = CInt(consulta.id_dato(causa_baja))
        tb_observaciones.Text = observaciones
        Dim email As New Enviar_email(Me.id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim esta_formulario_ As New Form
        esta_formulario_ = Me.FindForm
        ' Also runs through tb_codigo_empleado_TextChanged when the code above changes the
        ' employee code, so the area is recolored for the new employee.
        Dim color_area As Boolean = email.color_documentos_adjuntos(esta_formulario_)

    End Sub

    ''' <summary>
    ''' Clears the old binding and member names before binding, so names from a previous table are
    ''' not checked against the new one. The table must have "nombre" and "codigo" columns.
    ''' </summary>
    Public Sub cargar_combobox(ByVal cb As ComboBox, ByVal dt As DataTable)
        cb.DataSource = Nothing
        cb.ValueMember = Nothing
        cb.DisplayMember = Nothing
        cb.SelectedValue = Nothing
        cb.Text = Nothing
        cb.DataSource = dt
        cb.DisplayMember = "nombre"
        cb.ValueMember = "codigo"
    End Sub

    ''' <summary>
    ''' With no ValueMember, SelectedValue returns the whole bound row (a DataRowView) rather than a
    ''' single column.
    ''' </summary>
    Public Sub cargar_combobox_solonombre(ByVal cb As ComboBox, ByVal dt As DataTable)
        cb.DataSource = Nothing
        cb.ValueMember = Nothing
        cb.DisplayMember = Nothing
        cb.SelectedValue = Nothing
        cb.Text = Nothing
        cb.DataSource = dt
        cb.DisplayMember = "nombre"
    End Sub


#End Region




    ' ---------------------------------------------------------------------------------------------------------------------------
    '     CARGA LOS DOCUMENTOS ADJUNTOS DE LAS SOLICITUDES
    ' ---------------------------------------------------------------------------------------------------------------------------

    Public Function groupbox_adjuntos() As GroupBox
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim form_procesos_comunes As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        Dim id_grupo_ficheros As Integer = 19
        Dim id_submodulo As Integer = 33
        ' One button is created for each file type that is visible for leaves in this submodule.
        Dim str_consulta As String = "SELECT * FROM tipos_ficheros WHERE visible_bajas = 1 AND id_submodulo = " & id_submodulo
        Dim dt_tipos_ficheros As DataTable
        dt_tipos_ficheros = consulta.consulta_datatable(str_consulta)

        Dim nombre_groupbox As String = "gb_documentos_adjuntos"
        Dim gb_adjuntos As New GroupBox With {
            .Name = nombre_groupbox,
            .Text = "Documentos adjuntos",
            .Dock = DockStyle.Fill
        }
        gb_adjuntos.Font = New Font(gb_adjuntos.Font, FontStyle.Bold)

        ' A single row of nine columns. Buttons fill it left to right, because pos_y is used as
        ' the column index and pos_x stays 0.
        Dim num_rows As Integer = 1
        Dim num_celdas_x_fila As Integer = 9
        Dim tlp As New TableLayoutPanel()
        tlp.AutoScroll = True
        tlp.Name = "tlp_" & nombre_groupbox

        tlp.ColumnCount = num_celdas_x_fila
        tlp.RowCount = num_rows

        For i = 0 To tlp.ColumnCount - 1
            ' Percent sizes are weights relative to each other, so nine equal weights give nine
            ' equal widths.
            tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, CSng(1 / tlp.ColumnCount)))
        Next

        For i = 0 To tlp.RowCount - 1
            tlp.RowStyles.Add(New RowStyle(SizeType.Percent, CSng(1 / tlp.RowCount)))
        Next

        tlp.Dock = DockStyle.Fill

        Dim pos_x As Integer = 0
        Dim pos_y As Integer = 0

        For Each tipo_fichero In dt_tipos_ficheros.Rows
            Dim boton As New Button
            ' The control is built by crear_cuadro_herramienta as kind 5 and cast to Button. Its
            ' Tag later travels into the menu items, so it identifies the file type for
            ' Enviar_email.
            boton = CType(form_procesos_comunes.crear_cuadro_herramienta(5, tipo_fichero("id_tipo_fichero"), tipo_fichero("tipo_fichero"), tipo_fichero("id_tipo_fichero"), 1), Button)
            boton.Dock = DockStyle.Fill

            ' Every mouse click reaches the handler, but only left clicks open the menu.
            AddHandler boton.MouseClick, AddressOf rightbutton_menu_documentos
            Dim toolTip1 As New ToolTip
            toolTip1.SetToolTip(boton, tipo_fichero("tipo_fichero"))

            ' TableLayoutPanel.Controls.Add takes the column first and the row second.
            tlp.Controls.Add(boton, pos_y, pos_x)
            pos_y = pos_y + 1
        Next

        gb_adjuntos.Controls.Add(tlp)

        ' Only the direct child, the layout panel, gets the regular font, so the group box caption
        ' stays bold.
        For Each objetos As Control In gb_adjuntos.Controls
            objetos.Font = New Font(gb_adjuntos.Font, FontStyle.Regular)
        Next

        Return gb_adjuntos
    End Function

    ''' <summary>
    ''' Holds the last menu shown, so it can be disposed before a new one replaces it and menus do
    ''' not pile up.
    ''' </summary>
    Private menu_documentos_anterior As ContextMenuStrip

    ''' <summary>
    ''' Builds a fresh three-option menu for the clicked file-type button and shows it at the screen
    ''' cursor position.
    ''' </summary>
    Public Sub rightbutton_menu_documentos(sender As Object, e As MouseEventArgs)
        Dim email As New Enviar_email(Me.id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim bt_boton As New Button
        bt_boton = CType(sender, Button)

        ' Capturar el Botón presionado
        If e.Button = MouseButtons.Left Then
            ' Crear un ContextMenuStrip
            If menu_documentos_anterior IsNot Nothing Then menu_documentos_anterior.Dispose()
            Dim contextMenu As New ContextMenuStrip()
            menu_documentos_anterior = contextMenu

            ' Agregar elementos al menú contextual
            Dim opcion1 As New ToolStripMenuItem()
            opcion1.Text = "Subir Documento"
            ' Each option carries the button's Tag, because the document handlers receive only the
            ' menu item as sender.
            opcion1.Tag = bt_boton.Tag
            AddHandler opcion1.Click, AddressOf subir_documento
            contextMenu.Items.Add(opcion1)

            Dim opcion2 As New ToolStripMenuItem()
            opcion2.Text = "Adjuntar Documento"
            opcion2.Tag = bt_boton.Tag
            AddHandler opcion2.Click, AddressOf adjuntar_documento
            contextMenu.Items.Add(opcion2)

            Dim opcion3 As New ToolStripMenuItem()
            opcion3.Text = "Ver Documento"
            opcion3.Tag = bt_boton.Tag
            AddHandler opcion3.Click, AddressOf ver_documento
            contextMenu.Items.Add(opcion3)

            contextMenu.Show(Control.MousePosition.X, Control.MousePosition.Y)
        End If
    End Sub

    ''' <summary>
    ''' Counts ticks and, on the 600th, reloads the requests and highlights every row whose code
    ''' matches the current request, then restarts the count.
    ''' </summary>
    Private Sub tmr_actualizar_bajas_Tick(sender As Object, e As EventArgs) Handles tmr_actualizar_bajas.Tick
        actualizar_bajas = actualizar_bajas + 1
        If actualizar_bajas >= 600 Then
            Dim bs_bajas As New BindingSource
            bs_bajas.DataSource = actualizar_solicitud_baja(_auth_id)
            dtg_solicitudes.DataSource = bs_bajas

            For Each fila In dtg_solicitudes.Rows
                ' The current request's code is the first space-separated token of tb_codigo, so
                ' "B12 Ana" matches rows with code "B12". The manual refresh button does not
                ' reapply this highlight.
                If tb_codigo.Text.Split(" ")(0) = dtg_solicitudes.Rows(fila.Index).Cells("codigo").Value Then
                    dtg_solicitudes.Rows(fila.Index).DefaultCellStyle.BackColor = Color.Blue
                    dtg_solicitudes.Rows(fila.Index).DefaultCellStyle.ForeColor = Color.White
                End If
            Next
            actualizar_bajas = 0
        End If
    End Sub

    ''' <summary>
    ''' Resetting the counter makes the next automatic reload come a full 600 ticks after this
    ''' manual one.
    ''' </summary>
    Private Sub bt_actualizar_solicitud_Click(sender As Object, e As EventArgs) Handles bt_actualizar_solicitud.Click
        Dim bs_bajas As New BindingSource
        bs_bajas.DataSource = actualizar_solicitud_baja(_auth_id)
        dtg_solicitudes.DataSource = bs_bajas
        actualizar_bajas = 0
    End Sub

    ''' <summary>
    ''' Soft-deletes each selected request that has no undeleted data rows, skips those that do, and
    ''' reloads the grid once at the end if at least one was deleted.
    ''' </summary>
    Private Sub bt_eliminar_solicitud_Click(sender As Object, e As EventArgs) Handles bt_eliminar_solicitud.Click
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim solicitudes_altabaja_con_datos As Integer = -1
        Dim recargar_solicitudes As Boolean = False

        For Each fila_solicitud In dtg_solicitudes.SelectedRows
            ' Reset for each row, so one request that has data does not block the next.
            solicitudes_altabaja_con_datos = -1
            'Comprobación de si tiene datos
            Dim rdr As MySqlDataReader
            ' Each selected row opens its own connection, which is closed on both result paths and
            ' in the error handler.
            Dim conector As New Conexion
            If conector.isOpen = False Then
                conector.abrirConexion()
            End If
            Try
                Dim id_solicitud As Integer
                Dim cod_solicitud As String

                id_solicitud = dtg_solicitudes.Rows(fila_solicitud.Index).Cells("id").Value
                cod_solicitud = dtg_solicitudes.Rows(fila_solicitud.Index).Cells("codigo").Value
                Dim str_consulta_solicitud As String = "SELECT DISTINCT d.id_dato_solicitud_altabaja FROM cptcn_altasbajas_solicitud_datos as d WHERE d.f_eliminar IS NULL AND d.id_solicitud_altabaja = " & id_solicitud
                rdr = conector.consulta(str_consulta_solicitud)
                If rdr.HasRows = False Then
                    rdr.Close()
                    conector.cerrarConexion()
                Else
                    ' Only whether any row exists matters. The loop keeps the last id read, which
                    ' is never -1.
                    While rdr.Read
                        solicitudes_altabaja_con_datos = rdr("id_dato_solicitud_altabaja")
                    End While
                    rdr.Close()
                    conector.cerrarConexion()
                End If

                'Si la solicitud de baja no tiene datos se elimina
                If solicitudes_altabaja_con_datos = -1 Then
                    ' This is a soft delete: it stamps the deletion time and user instead of
                    ' removing the row. The list is marked for reloading only when exactly one row
                    ' was updated.
                    Dim actualizado As Integer = consulta.ejecutar_update("UPDATE cptcn_altasbajas_solicitud SET f_eliminar = Now(), e_eliminar = " & _auth_id & " WHERE id_solicitud_altabaja = " & id_solicitud)
                    If actualizado = 1 Then
                        logUI.Ok("Se ha eliminado la solicitud " & cod_solicitud)
                        recargar_solicitudes = True
                    End If
                End If
            Catch ex As Exception
                ' An error is logged and the loop moves on to the next selected row.
                conector.cerrarConexion()
                logUI.ErrorLog("Error numero: " & Err.Number & Err.Description)
            End Try
        Next

        If recargar_solicitudes Then
            Dim bs_bajas As New BindingSource
            bs_bajas.DataSource = actualizar_solicitud_baja(_auth_id)
            dtg_solicitudes.DataSource = bs_bajas
        End If
    End Sub

    ' ---------------------------------------------------------------------------------------------------------------------------
    '     FUNCIONES PARA LA ADMINISTRACIÓN DE SUBIDA Y VISIONADO DE DOCUMENTOS ADJUNTOS A LAS SOLICITUDES
    ' ---------------------------------------------------------------------------------------------------------------------------

    Private Sub subir_documento(sender As ToolStripMenuItem, e As EventArgs)
        ' Delegates to Enviar_email with the owning form and the chosen menu item, whose Tag names
        ' the file type. The two handlers below follow the same pattern.
        Dim email As New Enviar_email(Me.id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim opcion_seleccionada_ As New ToolStripMenuItem
        opcion_seleccionada_ = sender
        Dim esta_formulario_ As New Form
        esta_formulario_ = Me.FindForm
        Dim subir_doc As Boolean = email.subir_documento(esta_formulario_, opcion_seleccionada_)
    End Sub

    Private Sub adjuntar_documento(sender As ToolStripMenuItem, e As EventArgs)
        Dim email As New Enviar_email(Me.id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim opcion_seleccionada_ As New ToolStripMenuItem
        opcion_seleccionada_ = sender
        Dim esta_formulario_ As New Form
        esta_formulario_ = Me.FindForm
        Dim adjuntar_doc As Boolean = email.adjuntar_documento(esta_formulario_, opcion_seleccionada_)
    End Sub

    Private Sub ver_documento(sender As ToolStripMenuItem, e As EventArgs)
        Dim email As New Enviar_email(Me.id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim opcion_seleccionada_ As New ToolStripMenuItem
        opcion_seleccionada_ = sender
        Dim esta_formulario_ As New Form
        esta_formulario_ = Me.FindForm
        Dim ver_doc As Boolean = email.ver_documento(esta_formulario_, opcion_seleccionada_)
    End Sub

    ''' <summary>
    ''' Any change of employee code, typed or filled by the double-click, recolors the attachments
    ''' area.
    ''' </summary>
    Private Sub tb_codigo_empleado_TextChanged(sender As Object, e As EventArgs) Handles tb_codigo_empleado.TextChanged
        Dim email As New Enviar_email(Me.id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim esta_formulario_ As New Form
        esta_formulario_ = Me.FindForm
        Dim color_area As Boolean = email.color_documentos_adjuntos(esta_formulario_)
    End Sub

    '-------------------------------------------------------------------------------------------------------------------------
    '       MENSAJE PREGUNTA SI QUIERES MANDAR ENCUESTA DE SEGURIDAD
    '------------------------------------------------------------------------------------------------------------------------

    Private Sub dtp_f_baja_ValueChanged(sender As Object, e As EventArgs) Handles dtp_f_baja.ValueChanged
        ' Forces the short date format whenever the leave date changes, in case a reset left the
        ' picker in another format.
        Dim esta As New DateTimePicker
        esta = CType(sender, DateTimePicker)
        esta.Format = DateTimePickerFormat.Short
        dtp_f_baja.CustomFormat = False
    End Sub

    ''' <summary>
    ''' Sends the safety survey email through Enviar_email.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs)
        Dim email As New Enviar_email(Me.id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        email.email_encuesta_seguridad()
    End Sub

    '-------------------------------------------------------------------------------------------------------------
    '      FUNCIONES PARA ADMINISTRAR CARTA DE BAJA VOLUNTARIA
    '-------------------------------------------------------------------------------------------------------------
    Private Sub bt_anadir_concopia_Click(sender As Object, e As EventArgs) Handles bt_anadir_concopia.Click
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim texto_introducido As String = tb_concopia.Text
        ' The Tag of tb_codigo holds the current request id, with -1 meaning none. A non-numeric
        ' Tag makes Integer.Parse throw.
        Dim id_solicitud As Integer = Integer.Parse(tb_codigo.Tag)
        Dim pintado As Integer

        If id_solicitud = -1 Then
            Exit Sub
        End If

        If Not texto_introducido.Contains("@") Or Not texto_introducido.Contains(".") Then
            logUI.Aviso("El texto introducido no tiene el formato correcto. Proceso cancelado")
            Exit Sub
        ElseIf texto_introducido.Split("@")(0).Length = 0 Or texto_introducido.Split("@")(1).Length = 0 Then
            logUI.Aviso("El texto introducido no tiene el formato correcto. Proceso cancelado")
            Exit Sub
        End If

        ' The add is allowed while the count is 3 or less, so at most four addresses are kept. A
        ' fifth gets the same message as a duplicate.
        If list_cc.Contains(texto_introducido) = False And list_cc.Count <= 3 Then
            list_cc.Add(texto_introducido)

            'Insertar en BBDD
            Dim insertado As Integer
            ' A one-row table whose column names match the target table, in the form insert_tabla
            ' takes.
            Dim dt As New DataTable
            dt.Columns.Add("cod_email_concopia")
            dt.Columns.Add("id_solicitud_altabaja")
            dt.Columns.Add("f_crear")
            dt.Columns.Add("e_crear")

            dt.Rows.Add(New Object() {texto_introducido, id_solicitud, Now, _auth_id})
            insertado = consulta.insert_tabla(dt, "cptcn_altasbajas_email_concopia")
        Else
            logUI.Aviso("El destinatario ya está introducido")
        End If

        ' Redraws on every outcome, so the labels always reflect list_cc.
        pintado = pintar_concopia()
    End Sub

    ''' <summary>
    ''' Runs when a carbon-copy label is double-clicked. It removes the matching address from
    ''' list_cc and stamps the deletion time and user on its stored row.
    ''' </summary>
    Private Sub bt_quitar_concopia(sender As Object, e As EventArgs)
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim id_solicitud As Integer = Integer.Parse(tb_codigo.Tag)
        Dim label_ As New Label
        label_ = CType(sender, Label)

        Dim pintado As Integer

        ' Walks backwards so removing an item does not shift the indices still to be visited.
        For i = list_cc.Count - 1 To 0 Step -1
            Dim email As String = list_cc.Item(i)
            If email = label_.Text Then
                list_cc.Remove(email)

                'Actualizar en BBDD
                Dim actualizado As Integer
                ' Doubles backslashes and single quotes for the SQL literal, so O'Neil becomes
                ' O''Neil.
                Dim email_sql As String = email.Replace("\", "\\").Replace("'", "''")
                Dim id_bbdd As Integer = Integer.Parse(consulta.consulta_string("SELECT id_email_concopia FROM cptcn_altasbajas_email_concopia WHERE cod_email_concopia = '" & email_sql & "' AND id_solicitud_altabaja = " & id_solicitud, "id_email_concopia"))
                actualizado = consulta.ejecutar_update("UPDATE cptcn_altasbajas_email_concopia SET f_eliminar = Now(), e_eliminar = " & _auth_id & " WHERE id_email_concopia = " & id_bbdd)
            End If
        Next

        pintado = pintar_concopia()
    End Sub

    ''' <summary>
    ''' Rebuilds the carbon-copy labels: it drops and disposes every label except the header
    ''' lb_concopia, then adds one label per address in list_cc. It always returns -1.
    ''' </summary>
    Public Function pintar_concopia() As Integer
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim form_procesos_comunes As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim correctamente As Integer = -1
        For Each control_ In consulta.ObtenerControles(Of Label)(tlp_concopia)
            If control_.Name <> "lb_concopia" Then
                Dim label_ = DirectCast(control_, Label)
                Me.tlp_concopia.Controls.Remove(label_)
                label_.Dispose()
            End If
        Next
        Dim pos_x As Integer = 1
        Dim pos_y As Integer = 1
        For Each email As String In list_cc
            Dim lb_email As New Label
            ' Kind 4 produces the label, with the address as its text and "column_row" (for
            ' example "1_1") as its name.
            lb_email = form_procesos_comunes.crear_cuadro_herramienta(4, email, email, pos_x & "_" & pos_y, 1)
            lb_email.BorderStyle = BorderStyle.Fixed3D
            AddHandler lb_email.DoubleClick, AddressOf bt_quitar_concopia
            tlp_concopia.Controls.Add(lb_email, pos_x, pos_y)
            ' Two columns starting at column 1, row 1, so the labels go to (1,1), (2,1), (1,2),
            ' (2,2) and so on.
            If pos_x = 2 Then
                pos_x = 1
                pos_y = pos_y + 1
            Else
                pos_x = pos_x + 1
            End If
        Next
        Return correctamente
    End Function

End Class
