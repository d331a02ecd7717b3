' Drives the employee-entry screen of the Alta form. Double-clicking a row of the employee grid
' copies its fields into the edit controls and loads its job codes from the database. A documents
' group box gets one button per file type; a left click opens a context menu whose items pass the
' menu item and the form to Enviar_email methods. A timer and buttons refresh the requests grid,
' and the delete button soft-deletes the selected requests. Most handlers end by calling
' color_documentos_adjuntos with the containing form, so it runs after every document action and
' employee load.
Imports MySqlConnector
Imports System.ComponentModel
Imports SeleccionPersonal.Form_Tiempos
Imports System.Data.Common

Partial Public Class Alta
    Inherits System.Windows.Forms.Form


    Private Sub dtg_empleados_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dtg_empleados.CellDoubleClick
        ' The query helper is built from the form's current matter, user and client ids, so the
        ' job lookup below is scoped to them.
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)


        Dim dgv = New DataGridView
        dgv = CType(sender, DataGridView)

        ' Each cell read turns DBNull into an empty string. IIf evaluates both arguments, so the
        ' cell is read twice, and a missing column name throws before any control is filled.
        Dim cod_empleado As String = IIf(IsDBNull(dgv.Rows(e.RowIndex).Cells("cod_empleado").Value), "", dgv.Rows(e.RowIndex).Cells("cod_empleado").Value)
        Dim nombre As String = IIf(IsDBNull(dgv.Rows(e.RowIndex).Cells("nombre").Value), "", dgv.Rows(e.RowIndex).Cells("nombre").Value)
        Dim nif As String = IIf(IsDBNull(dgv.Rows(e.RowIndex).Cells("nif").Value), "", dgv.Rows(e.RowIndex).Cells("nif").Value)
        Dim naf As String = IIf(IsDBNull(dgv.Rows(e.RowIndex).Cells("naf").Value), "", dgv.Rows(e.RowIndex).Cells("naf").Value)
        Dim f_nacimiento As String = IIf(IsDBNull(dgv.Rows(e.RowIndex).Cells("f_nacimiento").Value), "", dgv.Rows(e.RowIndex).Cells("f_nacimiento").Value)
        Dim f_alta_baja As String = IIf(IsDBNull(dgv.Rows(e.RowIndex).Cells("f_alta_baja").Value), "", dgv.Rows(e.RowIndex).Cells("f_alta_baja").Value)
        Dim GC As String = IIf(IsDBNull(dgv.Rows(e.RowIndex).Cells("GC").Value), "", dgv.Rows(e.RowIndex).Cells("GC").Value)
        Dim TC As String = IIf(IsDBNull(dgv.Rows(e.RowIndex).Cells("TC").Value), "", dgv.Rows(e.RowIndex).Cells("TC").Value)
        Dim duracion As String = IIf(IsDBNull(dgv.Rows(e.RowIndex).Cells("duracion").Value), "", dgv.Rows(e.RowIndex).Cells("duracion").Value)
        Dim meses As String = IIf(IsDBNull(dgv.Rows(e.RowIndex).Cells("meses").Value), "", dgv.Rows(e.RowIndex).Cells("meses").Value)
        Dim dias As String = IIf(IsDBNull(dgv.Rows(e.RowIndex).Cells("dias").Value), "", dgv.Rows(e.RowIndex).Cells("dias").Value)
        Dim ult_dia As String = IIf(IsDBNull(dgv.Rows(e.RowIndex).Cells("ult_dia").Value), "", dgv.Rows(e.RowIndex).Cells("ult_dia").Value)
        Dim condiciones As String = IIf(IsDBNull(dgv.Rows(e.RowIndex).Cells("condiciones").Value), "", dgv.Rows(e.RowIndex).Cells("condiciones").Value)
        Dim observaciones As String = IIf(IsDBNull(dgv.Rows(e.RowIndex).Cells("observaciones").Value), "", dgv.Rows(e.RowIndex).Cells("observaciones").Value)

        ' The row's id_dato_solicitud_altabaja is concatenated into a MySQL user variable, then
        ' the job ids are selected left-padded to three digits, so job 7 comes back as "007".
        Dim puestos As String = consultas.consulta_string("SET @id_dato_solicitud_altabaja:=" & dgv.Rows(e.RowIndex).Cells("id_dato_solicitud_altabaja").Value & ";" & vbCrLf &
                                                "SELECT LPAD(d.id_puesto, 3, '0') as id_puesto" & vbCrLf &
                                                "FROM cptcn_altasbajas_solicitud_datos as d " & vbCrLf &
                                                "LEFT JOIN fr_puestos as fr on fr.id_puesto=d.id_puesto" & vbCrLf &
                                                "WHERE d.id_dato_solicitud_altabaja = @id_dato_solicitud_altabaja", "id_puesto")

        tb_nombre_empleado.Text = nombre
        tb_nif.Text = nif
        tb_naf.Text = naf
        ' An empty date resets the picker instead of assigning it. A non-empty string is converted
        ' implicitly to a date, so text that does not parse as a date throws here.
        If f_nacimiento = "" Then
            dtp_f_nacimiento.ResetText()
        Else
            dtp_f_nacimiento.Value = f_nacimiento
        End If
        dtp_f_alta.Format = DateTimePickerFormat.Short
        dtp_f_alta.CustomFormat = False
        If f_alta_baja = "" Then
            dtp_f_alta.ResetText()
        Else
            dtp_f_alta.Value = f_alta_baja
        End If
        tb_puestos.ResetText()
        tb_puestos.Text = puestos
        tb_gc.Text = GC
        tb_tc.Text = TC
        tb_duracion.Text = duracion
        tb_condiciones.Text = condiciones
        tb_observaciones.Text = observaciones
        ' Assigning the code fires tb_codigo_empleado_TextChanged whenever the text differs, which
        ' sets masking and calls color_documentos_adjuntos.
        tb_codigo_empleado.Text = cod_empleado
        ' Empty months or days leave the numeric boxes at their previous value. Non-numeric text
        ' makes Integer.Parse throw, and a number outside the control's Minimum to Maximum range
        ' makes the Value setter throw.
        If Not meses = "" Then nud_meses.Value = Integer.Parse(meses)
        If Not dias = "" Then nud_dias.Value = Integer.Parse(dias)


        Dim enviar As New Enviar_email(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim color_documento_adjunto As Boolean

        ' FindForm on a Form returns that form itself, so Enviar_email receives this Alta window.
        Dim forma As New Form
        forma = Me.FindForm
        color_documento_adjunto = enviar.color_documentos_adjuntos(forma)
    End Sub

    ''' <summary>
    ''' Leaving the birth date moves focus straight to the duration box, overriding the normal tab
    ''' order.
    ''' </summary>
    Private Sub dtp_f_nacimiento_LostFocus(sender As Object, e As EventArgs) Handles dtp_f_nacimiento.LostFocus
        tb_duracion.Focus()
    End Sub

    ''' <summary>
    ''' Leaving the observations box jumps focus to the add-employee button.
    ''' </summary>
    Private Sub tb_observaciones_LostFocus(sender As Object, e As EventArgs) Handles tb_observaciones.LostFocus
        bt_añadir_empleado.Focus()
    End Sub

    ''' <summary>
    ''' A tooltip appears only when the hovered item's text is wider than the list's client area.
    ''' For example, an item 260 px wide in a 200 px list gets a tooltip; a 150 px item clears it.
    ''' </summary>
    Private Sub lbx_puestos_MouseMove(sender As Object, e As MouseEventArgs) Handles lbx_puestos.MouseMove
        Dim puestos As New ListBox
        puestos = CType(sender, ListBox)

        Dim p As New Point(e.X, e.Y)
        Dim i As Integer = puestos.IndexFromPoint(p)
        If i > -1 Then
            Dim s As String = puestos.Items(i).ToString()
            Dim g As Graphics = puestos.CreateGraphics()
            If g.MeasureString(s, puestos.Font).Width > puestos.ClientRectangle.Width Then
                Me.ToolTip1.SetToolTip(puestos, s)
            Else
                Me.ToolTip1.SetToolTip(puestos, "")
            End If
            ' The Graphics from CreateGraphics is disposed on each mouse move, because this
            ' handler runs very often.
            g.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The tooltip always shows the whole text box content, so long job lists can be read in full.
    ''' </summary>
    Private Sub tb_puestos_TextChanged(sender As Object, e As MouseEventArgs)
        Dim puestos As New TextBox
        puestos = CType(sender, TextBox)
        ToolTip1.SetToolTip(puestos, puestos.Text)
    End Sub

    ''' <summary>
    ''' The binding properties are cleared before the new table is attached, so a ValueMember left
    ''' over from an earlier table is never checked against the new one. The table must have
    ''' "nombre" and "codigo" columns.
    ''' </summary>
    Public Sub cargar_combobox(cb As ComboBox, dt As DataTable)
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
    ''' No ValueMember is set, so SelectedValue returns the bound row object rather than a code.
    ''' </summary>
    Public Sub cargar_combobox_solonombre(cb As ComboBox, dt As DataTable)
        cb.DataSource = Nothing
        cb.ValueMember = Nothing
        cb.DisplayMember = Nothing
        cb.SelectedValue = Nothing
        cb.Text = Nothing
        cb.DataSource = dt
        cb.DisplayMember = "nombre"


    End Sub
    Public Function groupbox_adjuntos() As GroupBox
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim asignacion As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        'Declaraciones:
        Dim tab, row As Integer
        row = 19
        tab = row + 14
        Dim query As String


        ' Only file types flagged visible_altas = 1 get a button.
        query = "SELECT * FROM tipos_ficheros WHERE visible_altas = 1 "
        Dim dt = consultas.consulta_datatable(query)

        Dim nombre_ = "gb_documentos_adjuntos"
        Dim gb_crear = New GroupBox() With {.Name = nombre_, .Text = "Documentos adjuntos", .Dock = DockStyle.Fill}
        gb_crear.Font = New Font(gb_crear.Font, FontStyle.Bold)

        Dim tlp = New TableLayoutPanel

        tlp.AutoScroll = True
        tlp.Name = "tlp_" & nombre_
        ' Each of the nine columns gets a percent of 1/9. Percent sizes are relative, so the nine
        ' columns share the width equally.
        Dim num_columnas = 9
        tlp.ColumnCount = num_columnas
        tlp.RowCount = 1
        Dim i, j As Integer
        For i = 0 To tlp.ColumnCount - 1
            tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tlp.ColumnCount))
        Next
        For j = 0 To tlp.RowCount - 1
            tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp.RowCount))
        Next
        tlp.Dock = DockStyle.Fill
        tlp.Padding = New Padding(0)
        i = 0
        j = 0

        For Each fila In dt.Rows
            Dim btn = New Button
            ' File type 97 gets a fixed caption, while every other type uses its tipo_fichero
            ' text. Buttons are placed left to right in row 0.
            btn = asignacion.crear_cuadro_herramienta(5, fila("id_tipo_fichero"), IIf(fila("id_tipo_fichero") = 97, "Permiso Trabajo Extranjeros", fila("tipo_fichero")), fila("id_tipo_fichero"), 1)
            btn.Dock = DockStyle.Fill
            ' Every document button opens the context menu built by rightbutton_menu_documentos.
            AddHandler btn.MouseClick, AddressOf rightbutton_menu_documentos
            ' A separate ToolTip is created for each button, always showing the full tipo_fichero
            ' text.
            Dim ToolTip1 As New ToolTip
            ToolTip1.SetToolTip(btn, fila("tipo_fichero"))
            tlp.Controls.Add(btn, j, i)
            j += 1
        Next

        gb_crear.Controls.Add(tlp)

        'Ponemos las fuentes a Normal
        For Each ctrl As Control In gb_crear.Controls
            ' Only the group box's direct children are set to regular weight, so the group box
            ' title stays bold.
            ctrl.Font = New Font(gb_crear.Font, FontStyle.Regular)

        Next

        Return gb_crear
    End Function
    ''' <summary>
    ''' Holds the last menu created, so the next left click disposes it before building a new one.
    ''' </summary>
    Private menu_documentos_anterior As ContextMenuStrip

    Public Sub rightbutton_menu_documentos(sender As Object, e As MouseEventArgs)
        Dim enviar As New Enviar_email(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim boton = New Button
        boton = CType(sender, Button)
        ' Only the left button builds a menu; other clicks do nothing.
        If e.Button = MouseButtons.Left Then
            If menu_documentos_anterior IsNot Nothing Then menu_documentos_anterior.Dispose()
            Dim cms = New ContextMenuStrip
            menu_documentos_anterior = cms
            Dim tsm1 = New ToolStripMenuItem()
            tsm1.Text() = "Subir Documento"
            ' Each item copies the button's Tag, so the handler that receives the menu item can
            ' tell which document button it came from.
            tsm1.Tag = boton.Tag
            AddHandler tsm1.Click, AddressOf subir_documento
            cms.Items.Add(tsm1)

            Dim tsm2 = New ToolStripMenuItem()
            tsm2.Text() = "Adjuntar Documento"
            tsm2.Tag = boton.Tag
            AddHandler tsm2.Click, AddressOf adjuntar_documento
            cms.Items.Add(tsm2)

            Dim tsm3 = New ToolStripMenuItem()
            tsm3.Text() = "Ver Documento"
            tsm3.Tag = boton.Tag
            AddHandler tsm3.Click, AddressOf ver_documento
            cms.Items.Add(tsm3)

            Dim tsm4 = New ToolStripMenuItem()
            tsm4.Text() = "Quitar adjunto"
            tsm4.Tag = boton.Tag
            AddHandler tsm4.Click, AddressOf adjuntar_documento
            cms.Items.Add(tsm4)

            ' MousePosition is in screen coordinates, which is what the Show(x, y) overload
            ' expects.
            cms.Show(MousePosition.X, MousePosition.Y)
        End If
    End Sub
    Private Sub tmr_actualizar_altas_Tick(sender As Object, e As EventArgs) Handles tmr_actualizar_altas.Tick
        Dim bs = New BindingSource
        ' Re-binding rebuilds the grid rows, which drops any earlier highlight. The row for the
        ' current request is therefore coloured again on each tick.
        bs.DataSource = actualizar_solicitud_alta(_auth_id)
        dtg_solicitudes.DataSource = bs

        For Each row In dtg_solicitudes.Rows

            ' Matches against the first space-separated token of tb_codigo; for example "A123
            ' Juan" compares "A123". The loop stops at the first match, so only one row is
            ' highlighted.
            If tb_codigo.Text.Split(" ")(0) = dtg_solicitudes.Rows(row.Index).Cells("codigo").Value Then
                dtg_solicitudes.Rows(row.Index).DefaultCellStyle.BackColor = Color.Blue
                dtg_solicitudes.Rows(row.Index).DefaultCellStyle.ForeColor = Color.White
                Exit For
            End If
        Next

        activar_boton_urgente()
    End Sub

    ''' <summary>
    ''' Refreshes only the grid, without the highlight or the urgent-button update done by the
    ''' timer.
    ''' </summary>
    Private Sub bt_actualizar_solicitud_Click(sender As Object, e As EventArgs) Handles bt_actualizar_solicitud.Click
        Dim bs = New BindingSource
        bs.DataSource = actualizar_solicitud_alta(_auth_id)
        dtg_solicitudes.DataSource = bs

    End Sub

    Private Sub bt_eliminar_solicitud_Click(sender As Object, e As EventArgs) Handles bt_eliminar_solicitud.Click
        Dim consultas = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        For Each row In dtg_solicitudes.SelectedRows
            ' Reset for each request, so -1 means that no live data row was found for it.
            Dim id_dato_solicitud_altabaja As Integer = -1
            Dim dr As MySqlDataReader
            Dim conMaster As New Conexion
            If Not conMaster.isOpen Then
                conMaster.abrirConexion()
            End If
            Try
                ' The grid cell values are converted implicitly to Integer and String.
                Dim id_solicitud_altabaja As Integer = dtg_solicitudes.Rows(row.Index).Cells("id").Value
                Dim codigo As String = dtg_solicitudes.Rows(row.Index).Cells("codigo").Value

                Dim consult_ddss As String = "SELECT DISTINCT d.id_dato_solicitud_altabaja " &
                    "FROM cptcn_altasbajas_solicitud_datos as d WHERE d.f_eliminar IS NULL AND d.id_solicitud_altabaja = " & id_solicitud_altabaja
                dr = conMaster.consulta(consult_ddss)
                If Not dr.HasRows Then
                    dr.Close()
                    conMaster.cerrarConexion()
                Else
                    ' When several rows come back, the last one read is kept. Any row at all
                    ' blocks the delete below.
                    While dr.Read
                        id_dato_solicitud_altabaja = dr("id_dato_solicitud_altabaja")
                    End While
                    dr.Close()
                    conMaster.cerrarConexion()
                End If
                If id_dato_solicitud_altabaja = -1 Then
                    ' Soft delete: the request is stamped with the current time and the user id,
                    ' not removed. Requests that still have live data rows are skipped without any
                    ' message.
                    Dim result = consultas.ejecutar_update("UPDATE cptcn_altasbajas_solicitud SET f_eliminar = Now(), e_eliminar = " & CInt(_auth_id) & " WHERE id_solicitud_altabaja = " & id_solicitud_altabaja)
                    ' Success is logged only when exactly one request row was updated.
                    If result = 1 Then
                        logUI.Ok("Se ha eliminado la solicitud " & codigo)
                    End If
                End If

            Catch ex As Exception
                ' On any error the connection is closed and the error is logged, and the loop
                ' moves on to the next selected request.
                conMaster.cerrarConexion()
                logUI.ErrorLog("Error numero: " & Err.Number & Err.Description)
            End Try


        Next
        ' The grid is refreshed once all selected requests have been handled.
        Dim bs = New BindingSource
        ' The grid is re-bound from actualizar_solicitud_alta, so deleted requests drop out only
        ' if that query filters on f_eliminar.
        bs.DataSource = actualizar_solicitud_alta(_auth_id)
        dtg_solicitudes.DataSource = bs
    End Sub

    Private Sub subir_documento(sender As ToolStripMenuItem, e As EventArgs)
        Dim enviar As New Enviar_email(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim resultado As Boolean
        Dim sm = New ToolStripMenuItem
        sm = sender
        Dim forma As New Form
        forma = Me.FindForm
        ' Passes the whole form and the clicked menu item to Enviar_email, so the Tag copied onto
        ' the item is available to the upload.
        resultado = enviar.subir_documento(forma, sm)

        Dim color_documento_adjunto As Boolean
        color_documento_adjunto = enviar.color_documentos_adjuntos(forma)


    End Sub

    Private Sub adjuntar_documento(sender As ToolStripMenuItem, e As EventArgs)
        Dim enviar As New Enviar_email(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim resultado As Boolean
        Dim sm = New ToolStripMenuItem
        sm = sender
        Dim forma As New Form
        forma = Me.FindForm
        ' Same pattern as subir_documento: the form and menu item go to enviar.adjuntar_documento,
        ' then color_documentos_adjuntos is called.
        resultado = enviar.adjuntar_documento(forma, sm)

        Dim color_documento_adjunto As Boolean
        color_documento_adjunto = enviar.color_documentos_adjuntos(forma)

    End Sub

    Private Sub ver_documento(sender As ToolStripMenuItem, e As EventArgs)
        Dim enviar As New Enviar_email(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim resultado As Boolean
        Dim sm = New ToolStripMenuItem
        sm = sender
        Dim forma As New Form
        forma = Me.FindForm
        ' The form and menu item go to enviar.ver_documento, then color_documentos_adjuntos is
        ' called.
        resultado = enviar.ver_documento(forma, sm)

        Dim color_documento_adjunto As Boolean
        color_documento_adjunto = enviar.color_documentos_adjuntos(forma)

    End Sub

    Private Sub no_adjuntar_documento(sender As ToolStripMenuItem, e As EventArgs)
        Dim enviar As New Enviar_email(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim resultado As Boolean
        Dim sm = New ToolStripMenuItem
        sm = sender
        Dim forma As New Form
        forma = Me.FindForm
        ' Also calls enviar.adjuntar_documento with the same arguments as adjuntar_documento.
        resultado = enviar.adjuntar_documento(forma, sm)

        Dim color_documento_adjunto As Boolean
        color_documento_adjunto = enviar.color_documentos_adjuntos(forma)

    End Sub

    Private Sub tb_codigo_empleado_TextChanged(sender As Object, e As EventArgs) Handles tb_codigo_empleado.TextChanged
        Dim enviar As New Enviar_email(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim color_documento_adjunto As Boolean
        Dim cod_empleado As New TextBox
        cod_empleado = CType(sender, TextBox)
        Dim forma As New Form
        forma = Me.FindForm
        color_documento_adjunto = enviar.color_documentos_adjuntos(forma)
        ' An empty code counts as 0. For example, "100001" is masked with '*' and "100000" is
        ' shown. Non-numeric text makes Integer.Parse throw.
        If Integer.Parse(IIf(cod_empleado.Text = "", 0, cod_empleado.Text)) > 100000 Then
            cod_empleado.PasswordChar = "*"
        Else
            ' An empty string converts to the null character, which turns masking off.
            cod_empleado.PasswordChar = ""
        End If
    End Sub

    Private Sub dtp_f_alta_ValueChanged(sender As Object, e As EventArgs) Handles dtp_f_alta.ValueChanged
        Dim dtp = New DateTimePicker
        dtp = CType(sender, DateTimePicker)
        ' Every value change puts the picker back to the short date format.
        dtp.Format = DateTimePickerFormat.Short
        dtp_f_alta.CustomFormat = False
    End Sub
End Class
