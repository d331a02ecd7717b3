' Shared helpers for the capture forms. One group fills a course-data panel on the open form named
' "SeleccionPersonal" from a DataTable, locating its controls by name through ObtenerControles.
' Another computes an identity-document check letter, and another builds WinForms controls from a
' numeric kind code. The rest bind combo boxes, climb the parent chain to the nearest GroupBox,
' copy grid rows into a DataTable and test a permission list against a control's AccessibleName.
' The methods share no state and can be called in any order.
Partial Public Class ConsultasCaptador

#Region "gestion de cursos"
    Public Function rrellenar_datos_curso(ByVal dt As DataTable)
        ' Each target starts as a detached new control, so a field whose named control is missing
        ' on the form is written to a throwaway instance instead of throwing.
        Dim tb_id_curso As New TextBox
        Dim tb_curso As New TextBox
        Dim tb_descripcion As New TextBox
        Dim tb_siglas As New TextBox
        Dim tb_horas_duracion As New TextBox
        Dim tb_nombre_mostar As New TextBox
        Dim tb_observaciones As New TextBox
        Dim dtp_f_inicio_vigencia As New DateTimePicker
        Dim dtp_f_fin_vigencia As New DateTimePicker
        Dim ck_f_fin_vigencia As New CheckBox
        Dim tb_delegacion As New TextBox
        Dim tb_clientes As New TextBox
        Dim tb_periodo_validez As New TextBox
        Dim tb_curso_remplaza As New TextBox
        Dim tb_tipo_curso As New TextBox

        ' If no open form is named "SeleccionPersonal", this stays an empty new Form. The searches
        ' below then find nothing and every write lands on the detached placeholders.
        Dim f_remplaza As New Form

        For Each frm_n As Form In Application.OpenForms
            If frm_n.Name = "SeleccionPersonal" Then
                f_remplaza = frm_n
                Exit For
            End If
        Next


        Dim gb_datos_principales As New GroupBox

        For Each c_n As Control In ObtenerControles(Of GroupBox)(f_remplaza)
            If c_n.Name = "gb_datos_principales" Then
                gb_datos_principales = c_n
                Exit For
            End If
        Next
        Dim id_curso As String = ""
        Dim curso As String = ""
        Dim descripcion As String = ""
        Dim siglas As String = ""
        Dim horas_duracion As String = ""
        Dim nombre_mostrar As String = ""
        Dim observaciones As String = ""
        Dim f_ini_vigencia As String = ""
        Dim f_fin_vigencia As String = ""
        Dim delegacion As String = ""
        Dim clientes As String = ""
        Dim periodo_validez As String = ""
        Dim remplaza As String = ""
        Dim tp_curso As String = ""
        ' Every row overwrites the locals, so with several rows the last one wins; with no rows
        ' every text field is cleared and the end date is hidden. The two dates are only
        ' overwritten when non-null, so a null in a later row keeps an earlier row's date.
        For Each r As Object In dt.Rows
            id_curso = IIf(Not IsDBNull(r("id_curso")), r("id_curso"), "")
            curso = IIf(Not IsDBNull(r("curso")), r("curso"), "")
            descripcion = IIf(Not IsDBNull(r("descripcion")), r("descripcion"), "")
            siglas = IIf(Not IsDBNull(r("siglas")), r("siglas"), "")
            horas_duracion = IIf(Not IsDBNull(r("horas_duracion")), r("horas_duracion"), "")
            nombre_mostrar = IIf(Not IsDBNull(r("nombre_mostrar")), r("nombre_mostrar"), "")
            observaciones = IIf(Not IsDBNull(r("observaciones")), r("observaciones"), "")
            ' The stored value is round-tripped through DateTime.Parse and ToShortDateString in
            ' the current culture, then converted back to a Date when assigned to the picker.
            If Not IsDBNull(r("f_ini_vigencia")) Then
                f_ini_vigencia = DateTime.Parse(r("f_ini_vigencia")).ToShortDateString
            End If
            If Not IsDBNull(r("f_fin_vigencia")) Then
                f_fin_vigencia = DateTime.Parse(r("f_fin_vigencia")).ToShortDateString
            End If

            delegacion = IIf(Not IsDBNull(r("id_delegacion")), r("id_delegacion"), "")
            clientes = IIf(Not IsDBNull(r("id_cliente")), r("id_cliente"), "")
            periodo_validez = IIf(Not IsDBNull(r("id_periodo_validez")), r("id_periodo_validez"), "")
            remplaza = IIf(Not IsDBNull(r("id_curso_reemplaza")), r("id_curso_reemplaza"), "")
            tp_curso = IIf(Not IsDBNull(r("id_tipo_curso")), r("id_tipo_curso"), "")
        Next
        ' Controls are matched by their exact Name, so renaming one in the designer silently
        ' leaves its field unfilled.
        For Each c_n As Control In ObtenerControles(Of TextBox)(gb_datos_principales)
            Dim t_n As New TextBox
            t_n = c_n
            Select Case t_n.Name
                Case "tb_id_curso" : tb_id_curso = c_n
                Case "tb_curso" : tb_curso = c_n
                Case "tb_descripcion" : tb_descripcion = c_n
                Case "tb_siglas" : tb_siglas = c_n
                Case "tb_horas_duracion" : tb_horas_duracion = c_n
                Case "tb_nombre_mostar" : tb_nombre_mostar = c_n
                Case "tb_observaciones" : tb_observaciones = c_n
                Case "tb_delegacion" : tb_delegacion = c_n
                Case "tb_clientes" : tb_clientes = c_n
                Case "tb_periodo_validez" : tb_periodo_validez = c_n
                Case "tb_curso_remplaza" : tb_curso_remplaza = c_n
                Case "tb_tipo_curso" : tb_tipo_curso = c_n
            End Select
        Next
        For Each c_n As Control In ObtenerControles(Of DateTimePicker)(gb_datos_principales)
            Dim t_n As New DateTimePicker
            t_n = c_n
            Select Case t_n.Name
                Case "dtp_f_inicio_vigencia" : dtp_f_inicio_vigencia = c_n
                Case "dtp_f_fin_vigencia" : dtp_f_fin_vigencia = c_n
            End Select
        Next
        For Each c_n As Control In ObtenerControles(Of CheckBox)(gb_datos_principales)
            Dim t_n As New CheckBox
            t_n = c_n
            Select Case t_n.Name
                Case "ck_f_fin_vigencia" : ck_f_fin_vigencia = c_n
            End Select
        Next

        tb_id_curso.Text = id_curso
        tb_curso.Text = curso
        tb_descripcion.Text = descripcion
        tb_siglas.Text = siglas
        tb_horas_duracion.Text = horas_duracion
        tb_nombre_mostar.Text = nombre_mostrar
        tb_observaciones.Text = observaciones
        ' With no start date the picker keeps whatever value it already showed.
        If f_ini_vigencia <> "" Then
            dtp_f_inicio_vigencia.Value = f_ini_vigencia

        End If
        ' The end-date checkbox and picker visibility are kept in step: checked and visible only
        ' when the course has an end date.
        If f_fin_vigencia <> "" Then
            dtp_f_fin_vigencia.Visible = True
            ck_f_fin_vigencia.Checked = True
            dtp_f_fin_vigencia.Value = f_fin_vigencia
        Else
            dtp_f_fin_vigencia.Visible = False
            ck_f_fin_vigencia.Checked = False
        End If


        ' Foreign-key ids are shown wrapped in parentheses, e.g. delegacion "7" gives "(7)", while
        ' an empty id gives an empty box rather than "()".
        tb_delegacion.Text = IIf(delegacion.Length > 0, "(" & delegacion & ")", "")
        tb_clientes.Text = IIf(clientes.Length > 0, "(" & clientes & ")", "")
        tb_periodo_validez.Text = IIf(periodo_validez.Length > 0, "(" & periodo_validez & ")", "")
        tb_curso_remplaza.Text = IIf(remplaza.Length > 0, "(" & remplaza & ")", "")
        tb_tipo_curso.Text = IIf(tp_curso.Length > 0, "(" & tp_curso & ")", "")
    End Function
#End Region

#Region "extension de formato captador"
    ''' <summary>
    ''' Returns one letter from the 23-letter table indexed by the number mod 23. Input that yields
    ''' no leading digits, or digits too large for a Long, returns the error text instead. Example:
    ''' "X1234567L" becomes "01234567L", then "01234567", and 1234567 mod 23 = 19, which gives "L".
    ''' </summary>
    Public Function CalculaLetraNIF(ByVal dni As String) As String
        Dim letras = "TRWAGMYFPDXBNJZSQVHLCKE"
        Dim numero As String = dni.ToUpper().Trim()

        ' Only a leading X, Y or Z is recognised, but Replace then swaps every occurrence of that
        ' letter in the string, not just the first.
        If numero.StartsWith("X") Then
            numero = numero.Replace("X", "0")
        ElseIf numero.StartsWith("Y") Then
            numero = numero.Replace("Y", "1")
        ElseIf numero.StartsWith("Z") Then
            numero = numero.Replace("Z", "2")
        End If

        ' TakeWhile stops at the first non-digit, so a trailing letter such as the one already
        ' typed is ignored.
        Dim numberString As String = New String(numero.TakeWhile(AddressOf Char.IsDigit).ToArray())

        ' Convert number string to Long
        Dim argument = numberString
        Dim result As Long = 0

        If Long.TryParse(argument, result) Then
            ' The digits are non-negative, so the remainder is always 0 to 22 and indexes the 23
            ' letters without going out of range.
            Dim posicion = CInt(CLng(numberString) Mod 23)
            Dim letra As String = letras(posicion)
            Return letra
        Else
            Return "ERROR: Formato no válido"
        End If

    End Function

#End Region

#Region "creación de objeto"
    ''' <summary>
    ''' Builds a control from a kind code: 1 editable autocomplete ComboBox, 2 centred TextBox, 3
    ''' short-date picker, 4 centred Label, 5 flat Button, 6 CheckBox, 7 ToolStrip, 8 RadioButton, 9
    ''' ListBox. Each one gets nombre as Name and tag as Tag. Any other code returns a bare Object,
    ''' and the result is untyped, so callers must cast it.
    ''' </summary>
    Public Function nuevo_objeto(ByVal id_cuadro_herramienta As Integer, nombre As String, Optional texto As String = "", Optional tag As String = "")
        Dim F_NUEVO_OBJETO As New Object
        If id_cuadro_herramienta = 1 Then
            Dim tb_nuevo As New ComboBox
            tb_nuevo.Name = nombre
            tb_nuevo.Dock = DockStyle.Fill
            tb_nuevo.Margin = New Padding(1)
            ' DropDown lets the user type, and SuggestAppend with ListItems completes from the
            ' items later loaded into the combo.
            tb_nuevo.DropDownStyle = ComboBoxStyle.DropDown
            tb_nuevo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            tb_nuevo.AutoCompleteSource = AutoCompleteSource.ListItems
            tb_nuevo.SelectedText = 0


            tb_nuevo.Tag = tag

            F_NUEVO_OBJETO = tb_nuevo
        ElseIf id_cuadro_herramienta = 2 Then
            Dim tb_nuevo As New TextBox
            tb_nuevo.Name = nombre
            tb_nuevo.Text = texto
            tb_nuevo.TextAlign = HorizontalAlignment.Center
            tb_nuevo.Dock = DockStyle.Fill
            tb_nuevo.Margin = New Padding(1)
            tb_nuevo.Multiline = False
            tb_nuevo.Tag = tag
            F_NUEVO_OBJETO = tb_nuevo
        ElseIf id_cuadro_herramienta = 3 Then
            Dim dtp_nuevo As New DateTimePicker
            dtp_nuevo.Name = nombre
            dtp_nuevo.Format = DateTimePickerFormat.[Short]
            dtp_nuevo.Dock = DockStyle.Fill
            dtp_nuevo.Tag = tag
            F_NUEVO_OBJETO = dtp_nuevo
        ElseIf id_cuadro_herramienta = 4 Then
            Dim lb_nuevo As New Label
            lb_nuevo.Name = nombre
            lb_nuevo.Text = texto
            lb_nuevo.Dock = DockStyle.Fill
            lb_nuevo.Margin = New Padding(1)
            lb_nuevo.TextAlign = ContentAlignment.MiddleCenter
            lb_nuevo.Tag = tag
            F_NUEVO_OBJETO = lb_nuevo
        ElseIf id_cuadro_herramienta = 5 Then
            ' Each button fills its cell with a thin dark-grey border and turns pale green on
            ' hover.
            Dim any_dt As New Button

            any_dt.Name = nombre
            any_dt.Text = texto
            any_dt.Tag = tag
            any_dt.Dock = DockStyle.Fill
            any_dt.Margin = New Padding(1)
            any_dt.FlatStyle = FlatStyle.Flat
            any_dt.FlatAppearance.MouseOverBackColor = Color.PaleGreen
            any_dt.FlatAppearance.BorderSize = 1
            any_dt.FlatAppearance.BorderColor = Color.DarkGray
            any_dt.BackColor = Color.Transparent
            any_dt.TextAlign = ContentAlignment.MiddleCenter

            F_NUEVO_OBJETO = any_dt
        ElseIf id_cuadro_herramienta = 6 Then
            Dim any_dt As New CheckBox
            any_dt.Name = nombre
            any_dt.Text = texto
            any_dt.Dock = DockStyle.Fill
            any_dt.Margin = New Padding(1)
            any_dt.TextAlign = ContentAlignment.MiddleCenter
            any_dt.Tag = tag
            ' Every new checkbox starts unchecked regardless of texto.
            any_dt.Checked = False
            F_NUEVO_OBJETO = any_dt
        ElseIf id_cuadro_herramienta = 7 Then
            Dim tb_nuevo As New ToolStrip
            tb_nuevo.Name = nombre
            tb_nuevo.Dock = DockStyle.Fill
            tb_nuevo.Margin = New Padding(1)
            tb_nuevo.Tag = tag
            F_NUEVO_OBJETO = tb_nuevo
        ElseIf id_cuadro_herramienta = 8 Then
            Dim rb_nuevo As New RadioButton
            rb_nuevo.Name = nombre
            rb_nuevo.Text = texto
            rb_nuevo.Dock = DockStyle.Fill
            rb_nuevo.Margin = New Padding(1)

            rb_nuevo.Tag = tag

            F_NUEVO_OBJETO = rb_nuevo
        ElseIf id_cuadro_herramienta = 9 Then
            Dim lb_nuevo As New ListBox
            lb_nuevo.Name = nombre
            lb_nuevo.Dock = DockStyle.Fill
            lb_nuevo.Margin = New Padding(1)

            lb_nuevo.Tag = tag

            F_NUEVO_OBJETO = lb_nuevo
        End If
        Return F_NUEVO_OBJETO
    End Function
#End Region

#Region "complementos"
    Public Function cargar_combobox(ByVal cb As ComboBox, ByVal dt As DataTable, ByVal nombre As String, ByVal codigo As String) As ComboBox
        ' The old binding is dropped and the selection cleared before the new table is attached,
        ' so the previous source does not linger. DisplayMember and ValueMember are set after
        ' DataSource. The same combo is returned so the call can be chained.
        cb.DataSource = Nothing
        cb.SelectedIndex = -1
        cb.DataSource = dt
        cb.DisplayMember = nombre
        cb.ValueMember = codigo
        Return cb
    End Function

    ''' <summary>
    ''' Climbs obj.Parent one step at a time until it meets a GroupBox. When the chain ends in
    ''' Nothing or the step limit runs out, it returns a new empty GroupBox, never Nothing.
    ''' </summary>
    Public Function gb_padre(ByVal obj As Object) As GroupBox
        Dim VALOR_RETORNO As New GroupBox

        Dim codigo As Integer = Type.GetTypeCode(obj.GetType)
        Dim k As Integer = 0

        Do
            If obj Is Nothing Then Exit Do
            If TypeOf obj Is GroupBox Then
                VALOR_RETORNO = obj
                Exit Do
            End If

            obj = CTypeDynamic(obj, obj.GetType)

            ' Parent is reached by late binding, so any object exposing a Parent member can be
            ' walked.
            obj = obj.parent

            k = k + 1
        Loop While k <= 100


        Return VALOR_RETORNO

    End Function

    ''' <summary>
    ''' Copies grid cells into a new DataTable whose columns take the grid column names. Cell i of
    ''' each row goes to column i. seleccion 0 copies every row, and any other value copies only
    ''' SelectedRows in the order that collection yields them.
    ''' </summary>
    Public Function ExportarDataGridViewADataTable(ByVal miDataGrid As DataGridView, seleccion As Integer) As System.Data.DataTable
        Dim VALOR_RETORNO As New DataTable

        Dim Cant_colum As Integer
        Dim row As DataRow
        Try
            Cant_colum = miDataGrid.ColumnCount

            Dim column As System.Windows.Forms.DataGridViewColumn
            'Creamos las Columnas
            For Each column In miDataGrid.Columns
                VALOR_RETORNO.Columns.Add(column.Name)
            Next

            If seleccion = 0 Then
                Dim itemDG As DataGridViewRow
                'Llenamos las Filas
                For Each itemDG In miDataGrid.Rows
                    row = VALOR_RETORNO.NewRow()
                    For i As Integer = 0 To Cant_colum - 1
                        row(i) = itemDG.Cells(i).Value
                    Next
                    VALOR_RETORNO.Rows.Add(row)
                Next
            Else
                'loop through all the selected rows
                For Each selectedRow As DataGridViewRow In miDataGrid.SelectedRows
                    row = VALOR_RETORNO.NewRow()
                    For i As Integer = 0 To Cant_colum - 1
                        row(i) = selectedRow.Cells(i).Value
                    Next
                    VALOR_RETORNO.Rows.Add(row)
                Next
            End If

        Catch ex As Exception
            VALOR_RETORNO = New DataTable
        Finally
            miDataGrid = Nothing
        End Try


        Return VALOR_RETORNO
    End Function

    ''' <summary>
    ''' Returns True only when the list contains an element equal to the object's late-bound
    ''' AccessibleName. For strings this is an exact, case-sensitive match, so "Editar" does not
    ''' match "editar".
    ''' </summary>
    Public Function boton_visible(ByVal _permisos_cptcn As ArrayList, obj As Object) As Boolean
        'VALOR RETORNO
        Dim VALOR_RETORNO As Boolean = False

        Dim naming As String = obj.AccessibleName
        If _permisos_cptcn.Contains(naming) Then
            VALOR_RETORNO = True
        End If

        Return VALOR_RETORNO
    End Function

#End Region

End Class
