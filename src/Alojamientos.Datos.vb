' Fills the labels on the lodging form with employee and hotel details, builds the controls and
' combo boxes the form uses, and packs the booking inputs into a one-row table. Each read goes
' through consulta_datatable, which opens a fresh connection, fills a DataTable and closes it
' again. The two selection handlers share the compartido and multiple flags with the rest of the
' class, and button Tags double as 1/0 selection markers. crear_dt_alojamientos reads the controls
' that datos_* and cargar_combobox fill, so those must run first for the combos to hold values.
Imports System.Drawing.Imaging
Imports MySqlConnector
Imports System.Drawing
Imports System.Drawing.Printing
Partial Public Class Alojamientos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows an employee's delegation, category, phone and e-mail; any NULL column is shown as "_",
    ''' and with several rows the last row's values remain on the labels.
    ''' </summary>
    Public Sub datos_empleado(ByVal cod_empleado As Integer)
        Dim consulta As String
        Dim drDatos As DataTable
        ' The inner CTE jr picks one delegation per employee: categories_jr, then the home
        ' delegation matched by name, then the open management delegation, then the delegation of
        ' the latest contract's contribution account. Puesto follows categories_jr, the open post
        ' history, the latest company-100 contract's trade plus category, then empleados.oficio.
        ' CONCAT yields NULL if either part is NULL, which falls through to oficio. The rm
        ' subquery adds p.dias days to the latest RM date, so a ten-day period gives a due date
        ' ten days after it. Phone takes the first non-NULL of five numbers.
        consulta = "WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
		cc as (SELECT hc.cod_empleado, ccc.id_delegacion FROM historico_contratos as hc LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion 
					LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 
					WHERE hc2.cod_empleado = hc.cod_empleado)),
		hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 
INNER JOIN (SELECT max(f_alta) as ult_alta, cod_empleado FROM historico_contratos GROUP BY cod_empleado) as a on a.cod_empleado=hc.cod_empleado and a.ult_alta=hc.f_alta)
SELECT DISTINCT e.cod_empleado, 
IFNULL(d_jr.delegacion, IFNULL(d_dom.delegacion, IFNULL(d_g.delegacion, d_cc.delegacion))) as delegacion, 
IFNULL(pm_jr.puesto, IFNULL(pm_fr.puesto, IFNULL(CONCAT(hc.oficio_gestoria,' ', hc.categoria_gestoria), e.oficio))) as puesto	
FROM  empleados as e 
LEFT JOIN cptcn_categorias_jr AS jr on jr.cod_empleado=e.cod_empleado AND jr.f_eliminar IS NULL 
LEFT JOIN empleados_dlg_gestion AS g ON g.id_empleado=e.cod_empleado AND g.f_fin IS NULL 
LEFT JOIN cc ON cc.cod_empleado=e.cod_empleado 
LEFT JOIN d as d_jr on d_jr.id_delegacion=jr.id_delegacion 
LEFT JOIN d as d_dom on d_dom.delegacion=e.delegacion_domicilio 
LEFT JOIN d as d_g on d_g.id_delegacion=g.id_delegacion 
LEFT JOIN d as d_cc on d_cc.id_delegacion=cc.id_delegacion 
LEFT JOIN fr_hist_puestos_empleado as fr on fr.id_empleado=e.cod_empleado AND fr.f_fin IS NULL
LEFT JOIN hc on hc.cod_empleado = e.cod_empleado and hc.f_alta = (select max(h.f_alta) FROM historico_contratos as h where h.cod_empleado=e.cod_empleado)
LEFT JOIN excel_puestos_solvirel as pm_jr ON pm_jr.id_puesto=jr.id_puesto
LEFT JOIN excel_puestos_solvirel as pm_fr ON pm_fr.id_puesto=fr.id_puesto
GROUP BY e.cod_empleado 
ORDER BY e.cod_empleado) 
SELECT DISTINCT c.cod_empleado, UCASE(jr.puesto) as categoria, c.dni_sf, rm.f_vencimiento AS RM_vencimiento, IFNULL(c.email_personal,c.email) 
as e_mail, IFNULL(c.tlf_personal_1, IFNULL(c.tlf_personal_2, IFNULL(c.tlf_personal_3, IFNULL(c.tlf_largo, c.tlf_emergencia)))) as telefono, c.f_nacimiento, UCASE(jr.delegacion) as delegacion FROM empleados AS c LEFT JOIN (SELECT rm.id_empleado, max(rm.f_realizacion), p.dias, ADDDATE(max(rm.f_realizacion), p.dias) 
AS f_vencimiento FROM empleados_uploads_RM AS rm LEFT JOIN periodos_revision_RM AS p ON p.id_periodo_revision_RM = rm.id_periodo_rev WHERE rm.id_empleado = " & cod_empleado & " ) AS rm ON 
rm.id_empleado = c.cod_empleado LEFT JOIN jr on jr.cod_empleado=c.cod_empleado WHERE c.cod_empleado = " & cod_empleado
        ' The employee code is part of the SQL text, so one call yields at most this employee's
        ' rows.
        drDatos = consulta_datatable(consulta)
        For Each item In drDatos.Rows
            lbr_delegacion.Text = If(IsDBNull(item("delegacion")), "_", item("delegacion"))
            lbr_categoria.Text = If(IsDBNull(item("categoria")), "_", item("categoria"))
            lbr_movil.Text = If(IsDBNull(item("telefono")), "_", item("telefono"))
            lbr_email.Text = If(IsDBNull(item("e_mail")), "_", item("e_mail"))
        Next
    End Sub

    ''' <summary>
    ''' Loads one hotel that has not been removed (f_eliminar IS NULL) and copies its fields to the
    ''' labels, with "_" for NULL columns; an unknown id leaves the labels unchanged.
    ''' </summary>
    Public Sub datos_hotel(id_hotel As Integer)
        Dim consulta As String
        Dim drDatos As DataTable
        consulta = "SELECT id_hotel, cod_hotel, direccion, poblacion, codigo_postal, provincia, comunidad_autonoma, pais, 
destino, e_mail, telefono, contacto, observaciones, coordenadas FROM cptcn_hoteles WHERE f_eliminar IS NULL AND id_hotel = " & id_hotel & " ORDER BY cod_hotel ASC"
        drDatos = consulta_datatable(consulta)
        For Each item In drDatos.Rows
            lbr_direccion_hotel.Text = If(IsDBNull(item("direccion")), "_", item("direccion"))
            lbr_coordenadas.Text = If(IsDBNull(item("coordenadas")), "_", item("coordenadas"))
            lbr_destino.Text = If(IsDBNull(item("destino")), "_", item("destino"))
            lbr_poblacion.Text = If(IsDBNull(item("poblacion")), "_", item("poblacion"))
            lbr_email_hotel.Text = If(IsDBNull(item("e_mail")), "_", item("e_mail"))
            lbr_contacto.Text = If(IsDBNull(item("contacto")), "_", item("contacto"))
            lbr_observaciones.Text = If(IsDBNull(item("observaciones")), "_", item("observaciones"))
            lbr_codigo_postal.Text = If(IsDBNull(item("codigo_postal")), "_", item("codigo_postal"))
            lbr_telefono.Text = If(IsDBNull(item("telefono")), "_", item("telefono"))
        Next
    End Sub

    ''' <summary>
    ''' Builds a control for toolbox code 1 to 7 (combo, text box, date picker, label, button, check
    ''' box, tool strip), docked to fill its cell with a 1-pixel margin. Any other code returns a
    ''' plain Object, so callers must cast the result and check its type.
    ''' </summary>
    Private Function nuevo_objeto(id_cuadro_herramienta As Integer, nombre As String, texto As String, tag As String)
        Dim objeto_salida As New Object
        If id_cuadro_herramienta = 1 Then 'Combobox
            Dim combo As New ComboBox
            combo.Name = nombre
            combo.Dock = DockStyle.Fill
            combo.Margin = New Padding(1)
            combo.DropDownStyle = ComboBoxStyle.DropDown
            combo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            combo.AutoCompleteSource = AutoCompleteSource.ListItems
            combo.SelectedText = 0
            ' Tag carries the caller's value so event handlers can tell generated controls apart.
            combo.Tag = tag
            objeto_salida = combo
        ElseIf id_cuadro_herramienta = 2 Then 'Textbox
            Dim textb As New TextBox
            textb.Name = nombre
            textb.Text = texto
            textb.TextAlign = HorizontalAlignment.Center
            textb.Dock = DockStyle.Fill
            textb.Margin = New Padding(1)
            textb.Multiline = False
            textb.Tag = tag
            objeto_salida = textb
        ElseIf id_cuadro_herramienta = 3 Then 'Datetimepicker
            Dim datetimep As New DateTimePicker
            datetimep.Name = nombre
            datetimep.Format = DateTimePickerFormat.Short
            datetimep.Dock = DockStyle.Fill
            datetimep.Tag = tag
            objeto_salida = datetimep
        ElseIf id_cuadro_herramienta = 4 Then 'Label
            Dim lab As New Label
            lab.Name = nombre
            lab.Text = texto
            lab.Dock = DockStyle.Fill
            lab.Margin = New Padding(1)
            lab.TextAlign = ContentAlignment.MiddleCenter
            lab.Tag = tag
            objeto_salida = lab
        ElseIf id_cuadro_herramienta = 5 Then 'Boton
            Dim bt As New Button
            bt.Name = nombre
            bt.Text = texto
            bt.Tag = tag
            bt.Dock = DockStyle.Fill
            bt.Margin = New Padding(1)
            bt.FlatStyle = FlatStyle.Flat
            ' The green hover colour matches the PaleGreen that the selection handlers use to mark
            ' a chosen button.
            bt.FlatAppearance.MouseOverBackColor = Color.PaleGreen
            bt.FlatAppearance.BorderSize = 1
            bt.FlatAppearance.BorderColor = Color.DarkGray
            bt.BackColor = Color.Transparent
            bt.TextAlign = ContentAlignment.MiddleCenter
            objeto_salida = bt
        ElseIf id_cuadro_herramienta = 6 Then 'Checkbox
            Dim check As New CheckBox
            check.Name = nombre
            check.Text = texto
            check.Dock = DockStyle.Fill
            check.Margin = New Padding(1)
            check.TextAlign = ContentAlignment.MiddleCenter
            check.Tag = tag
            check.Checked = 0
            objeto_salida = check
        ElseIf id_cuadro_herramienta = 7 Then 'Toolstrip
            Dim tol As New ToolStrip
            tol.Name = nombre
            tol.Dock = DockStyle.Fill
            tol.Margin = New Padding(1)
            tol.Tag = tag
            objeto_salida = tol
        End If
        Return objeto_salida
    End Function

    ''' <summary>
    ''' Clears the selection before binding, then binds dt, showing column nombre and returning
    ''' column codigo as SelectedValue.
    ''' </summary>
    Public Function cargar_combobox(cb As ComboBox, dt As DataTable, nombre As String, codigo As String) 'Rutina estándar para cargar un combobox (Versión tabla customizada)
        cb.SelectedIndex = -1
        cb.DataSource = dt 'dt tiene que ser un data_table con la columna de nombres y la columna de códigos
        cb.DisplayMember = nombre
        cb.ValueMember = codigo
    End Function

    ''' <summary>
    ''' Runs the query and binds it the same way; the SELECT must alias its columns exactly "nombre"
    ''' and "codigo" or binding fails.
    ''' </summary>
    Public Function cargar_combobox(cb As ComboBox, consulta As String) 'Rutina estándar para cargar un combobox
        Dim dt As New DataTable
        dt = consulta_datatable(consulta)
        cb.SelectedIndex = -1
        cb.DataSource = dt
        cb.DisplayMember = "nombre"
        cb.ValueMember = "codigo"
    End Function

    ''' <summary>
    ''' Each call creates its own Conexion, so nothing is shared between queries. Finally closes the
    ''' connection even when Fill throws, and the exception still reaches the caller.
    ''' </summary>
    Public Function consulta_datatable(sql As String) As DataTable 'Para lanzar consultas de tipo SELECT y devuelve un Datatable
        Dim dt As New DataTable
        Dim conexion_bd As New Conexion
        If conexion_bd.isOpen = False Then
            conexion_bd.abrirConexion()
        End If
        Dim da = New MySqlDataAdapter(sql, conexion_bd.conexion)
        dt.Clear()
        Try
            da.Fill(dt)
        Finally
            conexion_bd.cerrarConexion()
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Walks the control tree depth first and returns every descendant of type T, each parent
    ''' before its own children; the container itself is not included.
    ''' </summary>
    Public Function ObtenerControles(Of T As Control)(contenedor As Control) As List(Of T)
        Dim controles As New List(Of T)
        For Each ctrl As Control In contenedor.Controls
            If TypeOf ctrl Is T Then
                controles.Add(CType(ctrl, T))
            End If
            controles.AddRange(ObtenerControles(Of T)(ctrl))
        Next
        Return controles
    End Function

    ''' <summary>
    ''' Toggles a button on left click; the back colour is the state, and Tag mirrors it as 1 for
    ''' selected and 0 for not.
    ''' </summary>
    Private Sub seleccionar_boton(sender As Button, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            If sender.BackColor = Color.PaleGreen Then
                sender.BackColor = SystemColors.Control
                sender.Tag = 0
            Else
                sender.BackColor = Color.PaleGreen
                sender.Tag = 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes the buttons under the sender's parent behave like option buttons: on left click only
    ''' the sender turns PaleGreen with Tag 1, and every other button, nested ones included, goes
    ''' back to the default colour with Tag 0.
    ''' </summary>
    Private Sub seleccionar_alojamiento_multiple(sender As Button, e As MouseEventArgs)
        Dim boton_s As New Button
        If e.Button = MouseButtons.Left Then
            For Each ctrl As Control In ObtenerControles(Of Button)(sender.Parent)
                boton_s = ctrl
                If sender.Name = boton_s.Name Then
                    boton_s.BackColor = Color.PaleGreen
                    boton_s.Tag = 1
                Else
                    boton_s.BackColor = SystemColors.Control
                    boton_s.Tag = 0
                End If
            Next
        End If
        ' Sets the flags from the button name for any mouse button; names other than these three
        ' leave compartido and multiple unchanged.
        Select Case sender.Name
            Case "bt_multiple"
                compartido = 0
                multiple = 1
            Case "bt_compartido"
                compartido = 1
                multiple = 0
            Case "bt_individual"
                compartido = 0
                multiple = 0
        End Select
    End Sub

    ''' <summary>
    ''' Returns a one-row DataTable whose columns exist only for filled-in inputs, so readers must
    ''' check Columns.Contains before reading optional fields. Zero and "" both mean "not given".
    ''' </summary>
    Public Function crear_dt_alojamientos() As DataTable
        ' IIf evaluates both branches; the empty case gives 0, and other text is converted to
        ' Integer, which throws if it is not numeric.
        Dim cod_empleado As Integer = IIf(tbCod_empleado.Text = "", 0, tbCod_empleado.Text)
        Dim id_hotel As Integer = IIf(tbId_hotel.Text = "", 0, tbId_hotel.Text)
        Dim id_asunto As Integer = cb_asunto_reserva.SelectedValue
        Dim id_tipo_habitacion As Integer = IIf(cb_tipo_habitacion.Text = "", 0, cb_tipo_habitacion.SelectedValue)
        Dim id_regimen_alojamiento As Integer = IIf(cb_regimen.Text = "", 0, cb_regimen.SelectedValue)
        Dim id_canal_reserva As Integer = IIf(cb_canal_reserva.Text = "", 0, cb_canal_reserva.SelectedValue)
        Dim checkin As String = dtp_checkin.Value.ToString("yyyy-MM-dd")
        Dim checkout As String = dtp_checkout.Value.ToString("yyyy-MM-dd")
        Dim solicitante As Integer = IIf(cb_solicitante.Text = "", 0, cb_solicitante.SelectedValue)
        ' The request date is kept only when a requester is chosen; otherwise the column is left
        ' out.
        Dim f_solicitud As String = IIf(cb_solicitante.Text = "", "", dtp_f_solicitud.Value.ToString("yyyy-MM-dd"))
        Dim observaciones As String = IIf(tbObservaciones_hotel.Text = "", "", tbObservaciones_hotel.Text)
        Dim texto_hotel As String = IIf(tbTexto_hotel.Text = "", "", tbTexto_hotel.Text)
        ' Stored as the strings "1" or "0", so the comparisons with 0 below convert "0" to a
        ' number and treat it as no discount.
        Dim descuento_empleados As String = IIf(rb_dto_empleado_si.Checked, "1", "0")
        ' Amount and refund method are kept only with the discount; a comma decimal becomes a dot,
        ' so "12,50" is stored as "12.50".
        Dim importe As String = IIf(descuento_empleados = 0, "", tb_descuento.Text.Replace(",", "."))
        Dim modo_devolucion As String = IIf(descuento_empleados = 0, "", tb_modo_devolucion.Text)
        Dim destino As String = IIf(tb_destino_obra.Text = "", "", tb_destino_obra.Text)
        ' compartida is fixed at "0" here; the compartido flag set by the selection handler is not
        ' read.
        Dim compartida As String = "0"
        Dim dt_fila As New DataTable
        Dim drDatos = dt_fila.NewRow
        If cod_empleado <> 0 Then
            dt_fila.Columns.Add("cod_empleado")
            drDatos("cod_empleado") = cod_empleado
        End If
        If id_hotel <> 0 Then
            dt_fila.Columns.Add("id_hotel")
            drDatos("id_hotel") = id_hotel
        End If
        If id_asunto <> 0 Then
            dt_fila.Columns.Add("id_asunto")
            drDatos("id_asunto") = id_asunto
        End If
        If id_tipo_habitacion <> 0 Then
            dt_fila.Columns.Add("id_tipo_habitacion")
            drDatos("id_tipo_habitacion") = id_tipo_habitacion
        End If
        If id_regimen_alojamiento <> 0 Then
            dt_fila.Columns.Add("id_regimen_alojamiento")
            drDatos("id_regimen_alojamiento") = id_regimen_alojamiento
        End If
        If id_canal_reserva <> 0 Then
            dt_fila.Columns.Add("id_canal_reserva")
            drDatos("id_canal_reserva") = id_canal_reserva
        End If
        ' The check-in and check-out strings come from a date format and are never empty, so both
        ' columns are always present.
        If checkin <> "" Then
            dt_fila.Columns.Add("checkin")
            drDatos("checkin") = checkin
        End If
        If checkout <> "" Then
            dt_fila.Columns.Add("checkout")
            drDatos("checkout") = checkout
        End If
        If solicitante <> 0 Then
            dt_fila.Columns.Add("solicitante")
            drDatos("solicitante") = solicitante
        End If
        If f_solicitud <> "" Then
            dt_fila.Columns.Add("f_solicitud")
            drDatos("f_solicitud") = f_solicitud
        End If
        If observaciones <> "" Then
            dt_fila.Columns.Add("observaciones")
            drDatos("observaciones") = observaciones
        End If
        If texto_hotel <> "" Then
            dt_fila.Columns.Add("texto_hotel")
            drDatos("texto_hotel") = texto_hotel
        End If
        If importe <> "" Then
            dt_fila.Columns.Add("importe")
            drDatos("importe") = importe
        End If
        If modo_devolucion <> "" Then
            dt_fila.Columns.Add("modo_devolucion")
            drDatos("modo_devolucion") = modo_devolucion
        End If
        If destino <> "" Then
            dt_fila.Columns.Add("destino")
            drDatos("destino") = destino
        End If
        ' These four columns are added in every case: the discount flag, compartida, the creating
        ' user from _auth_id and the creation time.
        dt_fila.Columns.Add("descuento_empleado")
        drDatos("descuento_empleado") = descuento_empleados
        dt_fila.Columns.Add("compartida")
        drDatos("compartida") = compartida
        dt_fila.Columns.Add("e_crear")
        drDatos("e_crear") = _auth_id
        dt_fila.Columns.Add("f_crear")
        drDatos("f_crear") = Now
        ' The row is added only after all columns exist, so the table holds exactly this one row.
        dt_fila.Rows.Add(drDatos)
        Return dt_fila
    End Function
End Class
