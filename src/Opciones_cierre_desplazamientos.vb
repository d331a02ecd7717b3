''' <summary>
''' A dialog whose panel is rebuilt on load according to opcion, and which writes the entered values
''' to cptcn_hotel_reservas for every row selected in the caller's grid. The caller fills the public
''' fields before showing it: opcion, the auth id, the asunto and cliente ids, dgv and dtp. Option 1
''' builds origin and destination combos plus a return-trip checkbox, and any change to them
''' recalculates the amount label from cptcn_desplazamientos. Option 2 shows two wage boxes, and
''' option 3 shows one observations box. The controls are kept in no field, so every handler finds
''' them again by Name through ObtenerControles. On Aceptar each selected row gets a one-row
''' DataTable saved through update_insert_select_tabla, then the form closes and the caller's
''' monthly list is reloaded.
''' </summary>
Public Class Opciones_cierre_desplazamientos

    ''' <summary>
    ''' Selects both the layout built at load and the columns written on Aceptar: 1 route and
    ''' compensation, 2 wages, 3 closing observations; any other value leaves the panel empty and
    ''' shows no Aceptar button.
    ''' </summary>
    Public opcion As Integer
    Public _auth_id As String
    Public _permisos As ArrayList
    Public _permisos_cptcn As ArrayList
    Public id_asunto_ As Integer
    Public id_cliente_ As Integer

    ''' <summary>
    ''' The caller's grid; each selected row must have a "Numero" cell, whose value is used as the
    ''' id_hotel_reserva key of the row to update.
    ''' </summary>
    Public dgv As New DataGridView
    ''' <summary>
    ''' The caller's date picker; after saving, its FindForm is cast to Cierre_mensual, so it must
    ''' sit on a form of that type or the cast throws.
    ''' </summary>
    Public dtp As New DateTimePicker

    Private Sub Opciones_cierre_desplazamientos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim s As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim lb_titulo As New Label
        Dim lb_1 As New Label
        Dim lb_2 As New Label
        Dim lb_importe As New Label
        Dim txt_observaciones As New TextBox
        Dim txt_sal_local As New TextBox
        Dim txt_sal_desplazado As New TextBox
        Dim cb_origen As New ComboBox
        Dim cb_destino As New ComboBox
        Dim ck_ida_vuelta As New CheckBox
        Dim bt_aceptar As New Button


        ' Walks from the last index down so that each removal does not shift the controls still to
        ' visit; disposing releases each one, so every load starts from an empty panel.
        For i As Integer = tlp_opciones_cierre_desplazamiento.Controls.Count - 1 To 0 Step -1
            Dim c As Control = tlp_opciones_cierre_desplazamiento.Controls(i)
            tlp_opciones_cierre_desplazamiento.Controls.Remove(c)
            c.Dispose()
        Next

        Dim dt_ As New DataTable
        Dim dt__ As New DataTable

        If opcion = 1 Then 'OPCION PARA CREAR NUEVO DESPLAZAMIENTO
            ' Layout for option 1: title across all four columns in row 0, captions in column 0,
            ' inputs in column 2 spanning two columns, and the amount label in row 4 beside
            ' Aceptar; the amount label keeps the text "Importe" until a combo or the checkbox
            ' changes.
            lb_titulo = nuevo_objeto(4, "lb_titulo", "Indica Origen y Destino", 1)
            tlp_opciones_cierre_desplazamiento.Controls.Add(lb_titulo, 0, 0)
            tlp_opciones_cierre_desplazamiento.SetColumnSpan(lb_titulo, 4)
            lb_1 = nuevo_objeto(4, "lb_1", "Origen", 2)
            tlp_opciones_cierre_desplazamiento.Controls.Add(lb_1, 0, 1)
            tlp_opciones_cierre_desplazamiento.SetColumnSpan(lb_1, 2)
            lb_2 = nuevo_objeto(4, "lb_2", "Destino", 3)
            tlp_opciones_cierre_desplazamiento.Controls.Add(lb_2, 0, 2)
            tlp_opciones_cierre_desplazamiento.SetColumnSpan(lb_2, 2)
            lb_importe = nuevo_objeto(4, "lb_importe", "Importe", 4)
            tlp_opciones_cierre_desplazamiento.Controls.Add(lb_importe, 0, 4)
            ' nuevo_objeto returns Object, so each assignment is a late-bound conversion and the
            ' first argument must match the declared variable's type.
            cb_origen = nuevo_objeto(1, "cb_origen", "", 5)
            tlp_opciones_cierre_desplazamiento.Controls.Add(cb_origen, 2, 1)
            tlp_opciones_cierre_desplazamiento.SetColumnSpan(cb_origen, 2)
            cb_destino = nuevo_objeto(1, "cb_destino", "", 6)
            tlp_opciones_cierre_desplazamiento.Controls.Add(cb_destino, 2, 2)
            tlp_opciones_cierre_desplazamiento.SetColumnSpan(cb_destino, 2)
            ck_ida_vuelta = nuevo_objeto(6, "ck_ida_vuelta", "ida y vuelta", 7)
            tlp_opciones_cierre_desplazamiento.Controls.Add(ck_ida_vuelta, 2, 3)
            tlp_opciones_cierre_desplazamiento.SetColumnSpan(ck_ida_vuelta, 2)
            bt_aceptar = nuevo_objeto(5, "bt_aceptar", "Aceptar", 8)
            tlp_opciones_cierre_desplazamiento.Controls.Add(bt_aceptar, 2, 4)

            ' Each combo gets its own DataTable even though the query is the same; two combos
            ' bound to one table would share a currency manager, and choosing an origin would move
            ' the destination with it.
            dt_ = s.consulta_datatable("SELECT id_delegacion as codigo, delegacion as nombre FROM delegaciones WHERE id_empresa = 1 AND is_permitido_crear_asuntos = 1")
            dt__ = s.consulta_datatable("SELECT id_delegacion as codigo, delegacion as nombre FROM delegaciones WHERE id_empresa = 1 AND is_permitido_crear_asuntos = 1")

            cargar_combobox(cb_origen, dt_)
            cargar_combobox(cb_destino, dt__)

            ' The handlers are attached only after both combos are bound, so the selection changes
            ' raised by binding do not run the amount query.
            AddHandler cb_origen.SelectedIndexChanged, AddressOf cb_change
            AddHandler cb_destino.SelectedIndexChanged, AddressOf cb_change
            AddHandler ck_ida_vuelta.CheckedChanged, AddressOf ck_change
            AddHandler bt_aceptar.Click, AddressOf bt_Aceptar_Click
        ElseIf opcion = 2 Then 'OPCION PARA MODIFICAR LOS SALARIOS DEL TRABAJADO
            lb_titulo = nuevo_objeto(4, "lb_titulo", "Indica los salarios del trabajador", 1)
            lb_titulo.Location = New Point(22, 12)
            tlp_opciones_cierre_desplazamiento.Controls.Add(lb_titulo, 0, 0)
            tlp_opciones_cierre_desplazamiento.SetColumnSpan(lb_titulo, 4)
            lb_1 = nuevo_objeto(4, "lb_1", "Salario Local", 2)
            lb_1.Location = New Point(22, 44)
            tlp_opciones_cierre_desplazamiento.Controls.Add(lb_1, 0, 1)
            lb_2 = nuevo_objeto(4, "lb_2", "Salario Desplazado", 3)
            lb_2.Location = New Point(22, 76)
            tlp_opciones_cierre_desplazamiento.Controls.Add(lb_2, 0, 2)
            txt_sal_local = nuevo_objeto(2, "txt_sal_local", "", 5)
            txt_sal_local.Location = New Point(154, 41)
            tlp_opciones_cierre_desplazamiento.Controls.Add(txt_sal_local, 2, 1)
            txt_sal_desplazado = nuevo_objeto(2, "txt_sal_desplazado", "", 6)
            txt_sal_desplazado.Location = New Point(154, 73)
            tlp_opciones_cierre_desplazamiento.Controls.Add(txt_sal_desplazado, 2, 2)
            bt_aceptar = nuevo_objeto(5, "bt_aceptar", "Aceptar", 7)
            tlp_opciones_cierre_desplazamiento.Controls.Add(bt_aceptar, 2, 4)
            AddHandler bt_aceptar.Click, AddressOf bt_Aceptar_Click
        ElseIf opcion = 3 Then 'OPCION PARA MODIFICAR LAS OBSERVACIONES DEL CIERRE DE DESPLAZAMIENTOS
            lb_titulo = nuevo_objeto(4, "lb_titulo", "Observaciones", 1)
            lb_titulo.Location = New Point(22, 12)
            tlp_opciones_cierre_desplazamiento.Controls.Add(lb_titulo, 0, 0)
            tlp_opciones_cierre_desplazamiento.SetColumnSpan(lb_titulo, 4)
            ' The observations box takes all four columns of rows 1 to 3; Multiline = 1 converts
            ' to True.
            txt_observaciones = nuevo_objeto(2, "txt_observaciones", "", 1)
            txt_observaciones.Location = New Point(25, 12)
            txt_observaciones.Multiline = 1
            tlp_opciones_cierre_desplazamiento.Controls.Add(txt_observaciones, 0, 1)
            tlp_opciones_cierre_desplazamiento.SetColumnSpan(txt_observaciones, 4)
            tlp_opciones_cierre_desplazamiento.SetRowSpan(txt_observaciones, 3)
            bt_aceptar = nuevo_objeto(5, "bt_aceptar", "Aceptar", 7)
            tlp_opciones_cierre_desplazamiento.Controls.Add(bt_aceptar, 2, 4)
            AddHandler bt_aceptar.Click, AddressOf bt_Aceptar_Click
        End If
    End Sub
    ''''obtener todos los controles dentro de un tableLayoutpane
    Function ObtenerControles(Of T As Control)(ByVal contenedor As Control) As List(Of T)
        ' Depth-first walk: each control of type T is added before anything found inside it, and
        ' the walk descends into every child, T or not, so controls nested in inner containers are
        ' found too.
        Dim controles As New List(Of T)

        For Each ctrl As Control In contenedor.Controls
            If TypeOf ctrl Is T Then
                controles.Add(DirectCast(ctrl, T))
            End If
            'Aquí hacemos que la función sea recursiva 
            controles.AddRange(ObtenerControles(Of T)(ctrl))
        Next

        Return controles
    End Function
    ''' <summary>
    ''' Resets the binding before rebinding, then sets DataSource before DisplayMember and
    ''' ValueMember; the table must have "nombre" and "codigo" columns, which the delegaciones query
    ''' provides through aliases.
    ''' </summary>
    Function cargar_combobox(cb As ComboBox, dt As DataTable)
        cb.DataSource = Nothing
        cb.ValueMember = Nothing
        cb.DisplayMember = Nothing
        cb.SelectedValue = Nothing
        cb.Text = Nothing

        cb.DataSource = dt
        cb.DisplayMember = "nombre"
        cb.ValueMember = "codigo"
    End Function
    ''' <summary>
    ''' Factory keyed by id_cuadro_herramienta: 1 combo, 2 text box, 3 date picker, 4 label, 5
    ''' button, 6 checkbox, 7 toolstrip; any other id returns Nothing. Every control is docked to
    ''' fill its layout cell, and the tag is stored so callers can tell controls apart.
    ''' </summary>
    Private Function nuevo_objeto(id_cuadro_herramienta As Integer, nombre As String, texto As String, tag As String)
        If id_cuadro_herramienta = 1 Then
            Dim dia As New ComboBox
            dia.Name = nombre
            dia.Dock = DockStyle.Fill
            dia.Margin = New Padding(1)
            dia.DropDownStyle = ComboBoxStyle.DropDown
            dia.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            dia.AutoCompleteSource = AutoCompleteSource.ListItems
            dia.SelectedText = 0
            dia.Tag = tag
            Return dia
        ElseIf id_cuadro_herramienta = 2 Then
            Dim txt As New TextBox
            txt.Name = nombre
            txt.Text = texto
            txt.TextAlign = HorizontalAlignment.Center
            txt.Dock = DockStyle.Fill
            txt.Margin = New Padding(1)
            txt.Multiline = False 'si se quiere que el texto se adapte a varios renglones
            txt.Tag = tag
            Return txt
        ElseIf id_cuadro_herramienta = 3 Then
            Dim dtp As New DateTimePicker
            dtp.Name = nombre
            dtp.Format = DateTimePickerFormat.Short
            dtp.Dock = DockStyle.Fill
            dtp.Tag = tag
            Return dtp
        ElseIf id_cuadro_herramienta = 4 Then
            Dim lb As New Label
            lb.Name = nombre
            lb.Text = texto
            lb.Dock = DockStyle.Fill
            lb.Margin = New Padding(1)
            lb.TextAlign = ContentAlignment.MiddleCenter
            lb.Tag = tag
            Return lb
        ElseIf id_cuadro_herramienta = 5 Then
            Dim bt As New Button()
            bt.Name = nombre
            bt.Text = texto
            bt.Tag = tag
            bt.Dock = DockStyle.Fill
            bt.Margin = New Padding(1)
            bt.FlatStyle = FlatStyle.Flat
            bt.FlatAppearance.MouseOverBackColor = Color.PaleGreen
            bt.FlatAppearance.BorderSize = 1
            bt.FlatAppearance.BorderColor = Color.DarkGray
            bt.BackColor = Color.Transparent
            bt.TextAlign = ContentAlignment.MiddleCenter
            Return bt
        ElseIf id_cuadro_herramienta = 6 Then
            Dim ck As New CheckBox
            ck.Name = nombre
            ck.Text = texto
            ck.Dock = DockStyle.Fill
            ck.Margin = New Padding(1)
            ck.TextAlign = ContentAlignment.MiddleCenter
            ck.Tag = tag
            ck.Checked = False
            Return ck
        ElseIf id_cuadro_herramienta = 7 Then
            Dim ts As New ToolStrip
            ts.Name = nombre
            ts.Dock = DockStyle.Fill
            ts.Margin = New Padding(1)
            ts.Tag = tag
            Return ts
        Else
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Ignores its sender: any change in either combo recomputes the amount from both current
    ''' selections and writes it into the label named lb_importe.
    ''' </summary>
    Sub cb_change(ByVal sender As ComboBox, ByVal e As EventArgs)
        For Each ctrl As Control In ObtenerControles(Of Label)(tlp_opciones_cierre_desplazamiento)

            Dim lb_importe As New Label

            If ctrl.Name = "lb_importe" Then
                lb_importe = ctrl
                lb_importe.Text = calcular_compensacion_desplazamiento()
            End If
        Next

    End Sub
    ''' <summary>
    ''' Same recalculation as cb_change, fired when the return-trip checkbox is toggled, since that
    ''' switches the column that is read.
    ''' </summary>
    Sub ck_change(ByVal sender As CheckBox, ByVal e As EventArgs)
        For Each ctrl As Control In ObtenerControles(Of Label)(tlp_opciones_cierre_desplazamiento)

            Dim lb_importe As New Label

            If ctrl.Name = "lb_importe" Then
                lb_importe = ctrl
                lb_importe.Text = calcular_compensacion_desplazamiento()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds the lookup from the current controls. Example: origin 3, destination 5 and the
    ''' checkbox ticked give SELECT estimado_ida_vuelta FROM cptcn_desplazamientos WHERE origen = 3
    ''' AND destino = 5 AND f_eliminar IS NULL, and the string that consulta_string returns for that
    ''' column becomes the label text.
    ''' </summary>
    Function calcular_compensacion_desplazamiento() As String
        Dim s As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim cb_origen As New ComboBox
        Dim cb_destino As New ComboBox
        ' One-way estimate by default; it changes to the return-trip column only when
        ' ck_ida_vuelta is checked.
        Dim columna As String = "estimado_trayecto"

        For Each ctrl As Control In ObtenerControles(Of ComboBox)(tlp_opciones_cierre_desplazamiento)
            If ctrl.Name = "cb_origen" Then
                cb_origen = ctrl
            ElseIf ctrl.Name = "cb_destino" Then
                cb_destino = ctrl
            End If
        Next
        For Each ctrl As Control In ObtenerControles(Of CheckBox)(tlp_opciones_cierre_desplazamiento)
            Dim ck As New CheckBox
            If ctrl.Name = "ck_ida_vuelta" Then
                ck = ctrl
                If ck.Checked Then
                    columna = "estimado_ida_vuelta"
                End If
            End If
        Next
        Dim dt As String = s.consulta_string("SELECT " & columna & " FROM cptcn_desplazamientos WHERE origen = " & cb_origen.SelectedValue & " AND destino = " & cb_destino.SelectedValue & " AND f_eliminar IS NULL", columna)

        Return dt
    End Function
    ''' <summary>
    ''' Saves the dialog's values to each selected reservation. The controls are read again inside
    ''' the loop, but nothing changes between rows, so every selected row gets the same values, its
    ''' own e_crear and f_crear stamp, and its own confirmation message.
    ''' </summary>
    Private Sub bt_Aceptar_Click(sender As Object, e As EventArgs)
        Dim bt As New Button()
        bt = sender
        Dim ss As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        ' With nothing selected the form closes without writing anything, and the caller's list is
        ' not reloaded.
        If dgv.SelectedRows.Count = 0 Then
            MsgBox("Seleccione los empleados a modificar")
            Me.Close()
            Exit Sub
        End If

        Dim id_cancelado As Integer
        Dim id_tabla_cancelado As Integer
        Dim id_origen As Integer
        Dim id_destino As Integer
        'ARRAY PARA COMPENSACION
        Dim al_desplazamiento As String
        'ARRAY PARA SALARIO LOCAL
        Dim sal_local As Double
        'ARRAY PARA SALARIO DESPLAZAMIENTO
        Dim sal_desplazado As Double
        'ARRAY OBSERVACIONES
        Dim al_observaciones As String
        'ARRAY PARA EL IMPORTE
        Dim al_importe As Double

        ' Option 1 always writes "1" to compensacion_por_desplazamiento.
        al_desplazamiento = "1"

        For Each cancelado In dgv.SelectedRows
            ' A new table per row is needed because each branch adds its columns again, and adding
            ' a column name that a table already has throws.
            Dim dt As New DataTable
            ' The Numero cell is converted to Integer and becomes the key value passed to
            ' update_insert_select_tabla.
            id_cancelado = dgv.Rows(cancelado.Index).Cells("Numero").Value
            id_tabla_cancelado = id_cancelado
            If opcion = 1 Then 'ARRAY PARA CREAR NUEVO DESPLAZAMIENTO

                For Each ctrl As Control In ObtenerControles(Of ComboBox)(tlp_opciones_cierre_desplazamiento)
                    Dim cancelado_combobox As ComboBox
                    cancelado_combobox = ctrl
                    If cancelado_combobox.Name = "cb_origen" Then
                        ' SelectedValue holds the "codigo" column of the chosen delegacion,
                        ' converted to Integer.
                        id_origen = cancelado_combobox.SelectedValue
                    ElseIf cancelado_combobox.Name = "cb_destino" Then
                        id_destino = cancelado_combobox.SelectedValue
                    End If
                Next
                For Each ctrl As Control In ObtenerControles(Of Label)(tlp_opciones_cierre_desplazamiento)

                    Dim lb_importe As Label
                    lb_importe = ctrl

                    If lb_importe.Name = "lb_importe" Then
                        ' The label holds the amount in the current culture's format; while it
                        ' still reads "Importe" (no list changed) or is empty (no route), 0.
                        Double.TryParse(lb_importe.Text, al_importe)
                    End If
                Next
                'CREAMOS ARRAY PARA EL UPDATE EN cptcn_hotel_reservas
                dt.Columns.Add("compensacion_por_desplazamiento")
                dt.Columns.Add("origen_despl")
                dt.Columns.Add("destino_despl")
                dt.Columns.Add("importe_compensacion")
                dt.Columns.Add("e_crear")
                dt.Columns.Add("f_crear")
                ' Values follow the column order above; the columns are added without a type, so
                ' they default to String and the amount is stored as text in the current culture's
                ' format.
                dt.Rows.Add(al_desplazamiento, id_origen, id_destino, al_importe, _auth_id, Now())

            ElseIf opcion = 2 Then 'MODIFICAR SUELDO EN cptcn_hotel_re
                ' Reads both wage boxes by name from the live panel; each box is parsed
                ' separately.
                For Each ctrl As Control In ObtenerControles(Of TextBox)(tlp_opciones_cierre_desplazamiento)
                    Dim txt As TextBox
                    txt = ctrl

                    If txt.Name = "txt_sal_local" Then
                        ' Both wage boxes are read in the current culture's format; an empty or
                        ' non-numeric box gives 0.
                        Double.TryParse(txt.Text, sal_local)
                    ElseIf txt.Name = "txt_sal_desplazado" Then
                        Double.TryParse(txt.Text, sal_desplazado)
                    End If

                Next
                dt.Columns.Add("salario_local")
                dt.Columns.Add("salario_desplazado")
                dt.Columns.Add("e_crear")
                dt.Columns.Add("f_crear")
                ' Only the two wage columns and the creator stamp are written in option 2, so the
                ' route and amount stay as they were.
                dt.Rows.Add(sal_local, sal_desplazado, _auth_id, Now())
            ElseIf opcion = 3 Then 'MODIFICAR LAS OBSERVACIONES EN cptcn_hotel_re
                For Each ctrl As Control In ObtenerControles(Of TextBox)(tlp_opciones_cierre_desplazamiento)
                    Dim txt As TextBox
                    txt = ctrl

                    If txt.Name = "txt_observaciones" Then
                        ' If no box named txt_observaciones is found, the variable stays Nothing
                        ' and that is what is written.
                        al_observaciones = txt.Text
                    End If

                Next
                dt.Columns.Add("observaciones_cierre")
                dt.Columns.Add("e_crear")
                dt.Columns.Add("f_crear")
                dt.Rows.Add(al_observaciones, _auth_id, Now())
            End If
            ' Keyed by id_hotel_reserva, so each call touches only the reservation of the current
            ' grid row.
            ss.update_insert_select_tabla(dt, "cptcn_hotel_reservas", "id_hotel_reserva", id_tabla_cancelado)

            MsgBox("Se han modificado los datos indicados")
        Next
        ' Closing does not dispose dtp, which belongs to the caller, so it can still be used below
        ' to find the caller's form.
        Me.Close()
        ' After the last row, the caller's list of the picker's month is reloaded.
        CType(dtp.FindForm, Cierre_mensual).filtro_mensual_listado_reservas(dtp, e)
        ' Sends F4 to whichever window has focus once this dialog has closed.
        SendKeys.Send("{F4}")
    End Sub
End Class
