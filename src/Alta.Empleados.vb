Imports DataGridViewAutoFilter
Imports Renci.SshNet
Partial Public Class Alta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Soft-deletes each selected employee line of the current request. It first asks
    ''' con.modificar_altas_bajas whether the request's state and the user's permissions allow
    ''' changes. The grid is reloaded from actualizar_empleados_alta only if at least one UPDATE
    ''' reports exactly one affected row.
    ''' </summary>
    Private Sub bt_eliminar_empleado_Click(ByVal sender As Object, e As EventArgs) Handles bt_eliminar_empleado.Click
        Dim con As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' The request id is kept in tb_codigo.Tag. Integer.Parse throws if the Tag does not hold a
        ' number.
        Dim id_solicitud As Integer = Integer.Parse(tb_codigo.Tag)
        Dim estado_modificar_solicitud As Boolean = con.modificar_altas_bajas(id_solicitud, _permisos_cptcn)
        ' The colon keeps the warning and Exit Sub on the single-line If, so both run only when
        ' modification is refused.
        If Not estado_modificar_solicitud Then logUI.Aviso("El estado de la solicitud no permite su modificación. Proceso cancelado") : Exit Sub
        If MsgBox("¿Quiere eliminar al empleado seleccionado de la lista?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Dim eliminado As Boolean = False
            ' Each selected row is handled on its own. r.Index locates the grid row so that its
            ' id_dato_solicitud_altabaja cell can be read.
            For Each r As Object In dtg_empleados.SelectedRows
                Dim id_dato_alta As Integer = dtg_empleados.Rows(r.Index).Cells("id_dato_solicitud_altabaja").Value

                ' The row stays in the table and is marked as deleted, using the database's
                ' current time and the acting user id.
                Dim resultado As Integer = con.ejecutar_update("UPDATE cptcn_altasbajas_solicitud_datos SET f_eliminar = Now(), e_eliminar = " + _auth_id + " WHERE id_dato_solicitud_altabaja = " & id_dato_alta)
                ' Only a count of exactly 1 counts as success. With two selected rows where one
                ' update returns 0, one success message is shown and the grid is still refreshed.
                If resultado = 1 Then
                    logUI.Ok("Se ha eliminado el empleado indicado")
                    eliminado = True
                End If
            Next
            ' The grid is rebound through a new BindingSource that holds the list reloaded for
            ' this request.
            If eliminado Then
                Dim source As New BindingSource()
                source.DataSource = actualizar_empleados_alta(id_solicitud)
                dtg_empleados.DataSource = source
            End If
        End If
    End Sub
    ''' <summary>
    ''' Overwrites the single selected employee line with the values now in the form. It runs the
    ''' same state check as deletion, then validates with datos_empleado_correctos. Next it builds a
    ''' one-row table with datos_alta and passes it to update_insert_select_tabla, keyed by the
    ''' line's id. On success it reloads the grid and clears the inputs.
    ''' </summary>
    Private Sub bt_actualizar_empleado_Click(ByVal sender As Object, e As EventArgs) Handles bt_actualizar_empleado.Click
        Dim con As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim id_solicitud As Integer = Integer.Parse(tb_codigo.Tag)
        Dim estado_modificar_solicitud As Boolean = con.modificar_altas_bajas(id_solicitud, _permisos_cptcn)
        If Not estado_modificar_solicitud Then logUI.Aviso("El estado de la solicitud no permite su modificación. Proceso cancelado") : Exit Sub

        ' Validation runs before NIF and NAF are read below. datos_empleado_correctos can show
        ' warnings and a Yes/No prompt, and it empties tb_naf when ck_nuevo_NAF is checked, so naf
        ' may be read as empty.
        Dim datos_empleado_ok As Boolean = datos_empleado_correctos()
        Dim cod_empleado As String = ""
        Dim nif As String = ""
        Dim naf As String = ""
        ' A non-zero Length converts to True, so an entered employee code takes precedence.
        ' Leading zeros are stripped ('000123' becomes '123') and NIF and NAF stay empty. Without
        ' a code, the NIF and NAF text are used.
        If tb_codigo_empleado.Text.Length Then

            cod_empleado = tb_codigo_empleado.Text.TrimStart("0")
        Else
            nif = tb_nif.Text
            naf = tb_naf.Text
        End If
        Dim empleado_incluido_en_listado As Boolean = empleado_en_listado_alta(cod_empleado, nif, naf)

        If Not datos_empleado_ok Then logUI.Aviso("Los datos del empleado no son correctos. Por favor revisalos. Proceso cancelado") : Exit Sub

        Dim table As DataTable
        table = New DataTable()
        ' Editing proceeds only when exactly one row is selected. With none or several selected,
        ' nothing happens and no message is shown.
        If dtg_empleados.SelectedRows.Count = 1 Then
            For Each r As Object In dtg_empleados.SelectedRows
                Dim id_dato_alta As Integer = dtg_empleados.Rows(r.Index).Cells("id_dato_solicitud_altabaja").Value

                ' datos_alta builds every value from the form fields, so the row's previous values
                ' are replaced in full, and f_crear and e_crear are set to now and the current
                ' user.
                table = datos_alta(cod_empleado)
                ' The returned id overwrites id_dato_alta. The If below treats any non-zero value
                ' as success; zero skips the refresh silently.
                id_dato_alta = con.update_insert_select_tabla(table, "cptcn_altasbajas_solicitud_datos", "id_dato_solicitud_altabaja", id_dato_alta)
                If id_dato_alta Then
                    logUI.Ok("Se ha modificado el empleado indicado")
                    Dim source As New BindingSource()
                    source.DataSource = actualizar_empleados_alta(id_solicitud)
                    dtg_empleados.DataSource = source
                    limpiar_datos_empleados()
                End If

            Next
        End If


    End Sub
    ''' <summary>
    ''' Builds a one-row table for a new employee record. The 'Apellidos, Nombre' text is split at
    ''' the comma, and the NIF is split into an optional foreign letter, the number and a recomputed
    ''' control letter. The name must contain a comma and the NIF must have at least two characters,
    ''' otherwise Split(...)(1) or Substring throws.
    ''' </summary>
    Function datos_crear_empleado() As DataTable
        Dim con As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim table As DataTable
        table = New DataTable()

        'Datos a crear
        Dim cod_empleado As String = ""
        Dim nom_empleado As String = ""
        Dim ape_empleado As String = ""
        Dim NIF As String = ""
        Dim NAF As String = ""
        Dim f_nac_empleado As String = ""

        ' Text such as 'Apellidos, Nombre' gives nom_empleado 'Nombre' and ape_empleado
        ' 'Apellidos'. Only the first two comma-separated parts are used.
        nom_empleado = tb_nombre_empleado.Text.Split(",")(1).Trim
        ape_empleado = tb_nombre_empleado.Text.Split(",")(0).Trim
        NIF = tb_nif.Text
        NAF = tb_naf.Text
        f_nac_empleado = dtp_f_nacimiento.Value.ToString("yyyy-MM-dd")

        Dim DNI_x As String = tb_letra_ext.Text
        ' A single space marks "no foreign letter", which the Trim test in the padding below
        ' relies on.
        If DNI_x.Length = 0 Then DNI_x = " "

        Dim num_DNI As String = ""

        ' When the NIF starts with a letter, that letter replaces the tb_letra_ext value and the
        ' number is what lies between it and the last character. For example, 'X1234567L' gives
        ' DNI_x 'X' and num_DNI '1234567', while '12345678Z' gives num_DNI '12345678'.
        If IsNumeric(NIF.Substring(0, 1)) = False Then
            DNI_x = UCase(NIF.Substring(0, 1))
            num_DNI = NIF.Substring(1, NIF.Length - 2)
        Else
            num_DNI = NIF.Substring(0, NIF.Length - 1)
        End If

        ' The control letter is recomputed rather than copied from the input. The number is
        ' zero-padded to 8 digits when there is no foreign letter, or to 7 digits after one, and
        ' DNI_x is placed in front. For example, '123' becomes '00000123', or '0000123' after 'X'.
        Dim letra_DNI As String = UCase(con.CalculaLetraNIF(DNI_x & num_DNI.Trim.PadLeft(If(DNI_x.Trim = "", 8, 7), "0")))

        table.Columns.Add("nombre")
        table.Columns.Add("apellidos")
        table.Columns.Add("dni_x")
        table.Columns.Add("dni_num")
        table.Columns.Add("dni_letra")
        table.Columns.Add("num_seg_soc")
        table.Columns.Add("f_nacimiento")
        table.Columns.Add("id_origen")
        table.Columns.Add("cod_empleado_creacion")
        table.Columns.Add("created_at")

        ' id_origen is fixed at 6, cod_empleado_creacion holds the current user id and the NAF
        ' goes into num_seg_soc. Columns added by name alone are String columns, so every value,
        ' including Now(), is stored as text.
        table.Rows.Add(nom_empleado, ape_empleado, DNI_x, num_DNI, letra_DNI, NAF, f_nac_empleado, 6, _auth_id, Now())
        Return table
    End Function
    ''' <summary>
    ''' Builds a one-row table that links an employee code to the selected position. It takes the
    ''' start date from dtp_f_alta, the creating user, the current time and is_activo = 1. The
    ''' position id comes from con.id_dato applied to the whole tb_puestos text.
    ''' </summary>
    Function datos_puesto_empleado(cod_empleado As Integer) As DataTable
        Dim con As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim table As DataTable
        table = New DataTable()

        Dim nombre_puesto As String = tb_puestos.Text.Substring(tb_puestos.Text.IndexOf(" ") + 1, tb_puestos.Text.IndexOf("{") - tb_puestos.Text.IndexOf(" ") - 1) + tb_puestos.Text.Substring(0, tb_puestos.Text.IndexOf(" "))
        Dim id_puesto As String = con.id_dato(tb_puestos.Text)

        Dim f_alta As String = dtp_f_alta.Value.ToString("yyyy-MM-dd")


        table.Columns.Add("id_puesto")
        table.Columns.Add("id_empleado")
        table.Columns.Add("f_inicio")
        table.Columns.Add("id_empleado_creacion")
        table.Columns.Add("fh_creacion")
        table.Columns.Add("is_activo")

        table.Rows.Add(id_puesto, cod_empleado, f_alta, _auth_id, Now(), 1)
        Return table
    End Function
    ''' <summary>
    ''' Builds the single row stored in cptcn_altasbajas_solicitud_datos for an employee line. It
    ''' combines the request id from tb_codigo.Tag, the request's current revision read from the
    ''' database, subrogation data, the position, contract fields and creation metadata. The order
    ''' of values in Rows.Add must match the order of the columns added.
    ''' </summary>
    Function datos_alta(cod_empleado As String) As DataTable
        Dim con As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim table As DataTable
        table = New DataTable()

        'Datos a crear
        Dim id_solicitud As String = tb_codigo.Tag
        ' Reads the revision of this request that is not marked deleted. consulta_string returns
        ' it as text from the 'revision' alias.
        Dim id_revision As String = con.consulta_string("SELECT id_revision_solicitud_altabaja as revision FROM cptcn_altasbajas_solicitud_revisiones 
WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud, "revision")
        Dim nom_empleado As String = ""
        Dim ape_empleado As String = ""
        Dim NIF As String = ""
        Dim NAF As String = ""

        Dim id_subrogado As String = "0"
        Dim antiguedad As String = ""
        Dim id_tipo_subrogacion As String = ""
        ' Unchecked, subrogado is '0' and the seniority date and subrogation type stay empty
        ' strings. Checked, the type is always '1' and the seniority date comes from
        ' dtp_f_subrogacion.
        If ck_subrogado.Checked Then
            id_subrogado = "1"
            antiguedad = dtp_f_subrogacion.Value.ToString("yyyy-MM-dd")
            id_tipo_subrogacion = "1"
        End If

        Dim f_alta As String = dtp_f_alta.Value.ToString("yyyy-MM-dd")

        ' The category is the text between the first space and the first '{', followed by the text
        ' before the first space. For example, 'A1 Limpiador{7}' gives 'LimpiadorA1'. Text without
        ' a space or a '{' makes Substring throw.
        Dim nombre_puesto As String = tb_puestos.Text.Substring(tb_puestos.Text.IndexOf(" ") + 1, tb_puestos.Text.IndexOf("{") - tb_puestos.Text.IndexOf(" ") - 1) + tb_puestos.Text.Substring(0, tb_puestos.Text.IndexOf(" "))
        ' The position id is taken by con.id_dato from the full text, not from the category built
        ' above.
        Dim id_puesto As String = con.id_dato(tb_puestos.Text)
        Dim gc As String = tb_gc.Text
        Dim tc As String = tb_tc.Text
        Dim duracion As String = tb_duracion.Text
        Dim condiciones As String = tb_condiciones.Text
        Dim observaciones As String = tb_observaciones.Text
        ' NumericUpDown values are Decimal and are stored here as their text.
        Dim meses As String = nud_meses.Value
        Dim dias As String = nud_dias.Value
        ' The end date is always read from dtp_fin_contrato and stored as ult_dia, whatever the
        ' contract type.
        Dim f_fin_contrato = dtp_fin_contrato.Value.ToString("yyyy-MM-dd")

        table.Columns.Add("id_solicitud_altabaja")
        table.Columns.Add("id_revision_solicitud_altabaja")
        table.Columns.Add("cod_empleado")
        table.Columns.Add("subrogado")
        table.Columns.Add("f_antiguedad")
        table.Columns.Add("id_tipodesubrogacion")
        table.Columns.Add("f_alta_baja")
        table.Columns.Add("categoria")
        table.Columns.Add("id_puesto")
        table.Columns.Add("grupo_cotizacion")
        table.Columns.Add("tipo_contrato")
        table.Columns.Add("duracion")
        table.Columns.Add("ult_dia")
        table.Columns.Add("meses")
        table.Columns.Add("dias")
        table.Columns.Add("condiciones")
        table.Columns.Add("observaciones")
        table.Columns.Add("f_crear")
        table.Columns.Add("e_crear")

        table.Rows.Add(id_solicitud, id_revision, cod_empleado, id_subrogado, antiguedad, id_tipo_subrogacion, f_alta, nombre_puesto, id_puesto, gc, tc, duracion, f_fin_contrato, meses, dias, condiciones, observaciones, Now(), _auth_id)
        Return table
    End Function
    ''' <summary>
    ''' Validates the employee inputs in order and returns False at the first failure, with a
    ''' warning. The name must be 'Apellidos, Nombre' with both parts filled in, and a NIF must not
    ''' end in a digit. A short NAF needs the user's confirmation. The birth date must be on or
    ''' after 1940-01-01 and not today. After that, an employee code is accepted outright; otherwise
    ''' name, NIF, birth date and, unless ck_nuevo_NAF is checked, the NAF are required.
    ''' </summary>
    Function datos_empleado_correctos() As Boolean
        Dim con As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim estado_admitido As Boolean = False

        Dim cod_empleado = tb_codigo_empleado.Text.TrimStart("0")
        Dim nom_empleado As String = tb_nombre_empleado.Text

        If nom_empleado.Contains(",") = False Then
            logUI.Aviso("Formato de nombre incorrecto")
            estado_admitido = False
            Return estado_admitido
        End If
        ' Index (1) cannot fail here because the comma check above guarantees two parts.
        ' 'Apellidos,' is rejected because its second part is blank.
        If nom_empleado.Split(",")(0).Trim.Length = 0 Or nom_empleado.Split(",")(1).Trim.Length = 0 Then
            logUI.Aviso("Formato de nombre incorrecto")
            estado_admitido = False
            Return estado_admitido
        End If
        Dim NIF As String = tb_nif.Text
        ' An empty NIF passes this check. A final digit means the control letter is missing.
        If NIF.Length > 0 AndAlso IsNumeric(NIF.Substring(NIF.Length - 1, 1)) Then
            logUI.Aviso("El Nif no contiene letra al final")
            estado_admitido = False
            Return estado_admitido
        End If
        Dim NAF As String = tb_naf.Text
        ' Fewer than 12 characters, including an empty box, only prompts the user. Answering Yes
        ' continues with the NAF as entered.
        If NAF.Length < 12 Or NAF = "" Then
            Dim msg = MsgBox("En Naf introducido no es correcto, ¿Desea continuar con la solicitud?", MsgBoxStyle.YesNo)
            If msg = MsgBoxResult.No Then
                logUI.Aviso("El Naf no es correcto")
                estado_admitido = False
                Return estado_admitido
            End If
        End If
        Dim f_nacimiento As String = ""
        ' The picker's text is parsed back into a date. Dates before 1940-01-01 and today's date
        ' are rejected; 1940-01-01 itself passes.
        If dtp_f_nacimiento.Text = "" Or DateTime.Parse(dtp_f_nacimiento.Text) < CDate("1940-01-01") Or DateTime.Parse(dtp_f_nacimiento.Text) = Now.Date Then
            logUI.Aviso("la fecha de nacimiento no es correcta. Proceso cancelado")
            estado_admitido = False
            Return estado_admitido
        Else
            f_nacimiento = dtp_f_nacimiento.Value.ToShortDateString()
        End If


        ' With an employee code, the presence checks below are skipped.
        If cod_empleado <> "" Then
            estado_admitido = True
        Else
            ' For a new NAF, only name, NIF and birth date are required. When they are present,
            ' the NAF box is emptied, which also affects the caller's later reads of tb_naf.
            If ck_nuevo_NAF.Checked Then
                ' No se ha enviado para crearlo desde captador
                If nom_empleado <> "" And NIF <> "" And f_nacimiento <> "" Then
                    tb_naf.Text = ""
                    estado_admitido = True
                End If
            Else
                If nom_empleado <> "" And NIF <> "" And NAF <> "" And f_nacimiento <> "" Then
                    estado_admitido = True
                End If
            End If
        End If
        Return estado_admitido
    End Function
    ''' <summary>
    ''' Scans every grid row and returns True if any row matches; it returns False when all three
    ''' inputs are empty. A numeric code is compared as an integer, so '0123' matches a cell holding
    ''' 123. Otherwise a row matches when either the NIF or the NAF equals that row's value.
    ''' </summary>
    Function empleado_en_listado_alta(cod_empleado As String, nif As String, naf As String) As Boolean
        Dim estado_en_listado As Boolean = False
        If cod_empleado = "" And nif = "" And naf = "" Then
            estado_en_listado = False
        Else
            For Each r As Object In dtg_empleados.Rows
                ' A DBNull code becomes '-1' so that CInt below always gets a number.
                Dim tem_cod_empleado As String = IIf(IsDBNull(dtg_empleados.Rows(r.Index).Cells("cod_empleado").Value), "-1", dtg_empleados.Rows(r.Index).Cells("cod_empleado").Value)
                If IsNumeric(cod_empleado) Then
                    If CInt(cod_empleado) = CInt(tem_cod_empleado) Then
                        estado_en_listado = True
                    End If

                Else
                    If nif = dtg_empleados.Rows(r.Index).Cells("nif").Value Or naf = dtg_empleados.Rows(r.Index).Cells("naf").Value Then
                        estado_en_listado = True
                    End If

                End If
            Next
        End If
        Return estado_en_listado
    End Function


    ''' <summary>
    ''' Returns True only when both a start date and a position are present. A dtp_f_alta in Custom
    ''' format counts as no date, and a tb_puestos text without '{' counts as no position. The
    ''' position text is reshaped as in datos_alta.
    ''' </summary>
    Function datos_alta_empleado() As Boolean
        Dim estado_admitido As Boolean = True

        Dim f_alta As String = If(dtp_f_alta.Format = DateTimePickerFormat.Custom, "", dtp_f_alta.Value.ToString("yyyy-MM-dd"))
        Dim puesto As String = If(Not tb_puestos.Text.Contains("{"), "", tb_puestos.Text.Substring(tb_puestos.Text.IndexOf(" ") + 1, tb_puestos.Text.IndexOf("{") - tb_puestos.Text.IndexOf(" ") - 1) + tb_puestos.Text.Substring(0, tb_puestos.Text.IndexOf(" ")))
        Dim gc As String = tb_gc.Text
        Dim duracion As String = tb_duracion.Text
        Dim condiciones As String = tb_condiciones.Text
        Dim observaciones As String = tb_observaciones.Text

        If f_alta = "" Then
            estado_admitido = False
        End If

        If puesto = "" Then
            estado_admitido = False
        End If

        Return estado_admitido
    End Function

    ''' <summary>
    ''' Submits the current request for approval. It requires at least one employee line, and for
    ''' every line whose NIF starts with a non-digit it requires the document checked by
    ''' existe_documento with type 97. It then generates the file and an authorization code and
    ''' sends notice 1. On success the request moves to state 2 and the request list is reloaded.
    ''' When the email fails, the authorization row is reset and the state is left unchanged.
    ''' </summary>
    Private Sub bt_solicitar_vb_Click(ByVal sender As Object, e As EventArgs) Handles bt_solicitar_vb.Click
        Dim con As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim env As New Enviar_email(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        Dim id_solicitud As Integer = Integer.Parse(tb_codigo.Tag)
        Dim sqldeleg As String = "SELECT id_delegacion FROM cptcn_altasbajas_solicitud WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud
        Dim deleg As String = con.consulta_string(sqldeleg, "id_delegacion")
        ' Integer.Parse requires this query to return a numeric centre id.
        Dim cod_centro_cot As Integer = Integer.Parse(con.consulta_string("SELECT id_centro_cotizacion FROM cptcn_altasbajas_solicitud WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud, "id_centro_cotizacion"))

        Dim auto_aviso As Integer
        Dim autoriza_solicitud As Boolean = False
        If ck_solicitar_sin_autorizacion.Checked Then
            autoriza_solicitud = True
        End If
        ' An empty grid cancels the submission before any document check, file or code is
        ' produced.
        If dtg_empleados.Rows.Count = 0 Then
            logUI.Aviso("No puede solicitar el visto bueno si no incluye algún empleado para dar de alta. Proceso cancelado") : Exit Sub
        End If

        For Each fila As DataGridViewRow In dtg_empleados.Rows
            If fila.IsNewRow Then Continue For

            ' If(value, "") turns a Nothing cell into an empty string, and a DBNull cell also
            ' gives "" through ToString, so empty NIFs are skipped.
            Dim nif As String = If(fila.Cells("nif").Value, "").ToString().Trim()
            If String.IsNullOrEmpty(nif) Then Continue For
            ' Only NIFs that start with a letter, such as 'X1234567L', need the extra document.
            ' One missing document cancels the whole submission before anything is generated.
            If Char.IsDigit(nif(0)) Then Continue For  ' Es español

            Dim dato_id As Integer = CInt(fila.Cells("id_dato_solicitud_altabaja").Value)
            Dim tienePermiso As Boolean = con.existe_documento(dato_id, 97, id_solicitud)
            If Not tienePermiso Then
                logUI.Aviso("Error Falta permiso de trabajo de algún trabajador extranjero. Proceso cancelado")
                Exit Sub
            End If

        Next

        ' crear_fichero signals failure by returning text that contains 'Error'.
        Dim fichero As String = crear_fichero(id_solicitud, cod_centro_cot)
        If fichero.Contains("Error") Then logUI.ErrorLog("No se ha generado correctamente el archivo. Proceso cancelado") : Exit Sub

        ' A code equal to 0 is treated as failed generation and stops the submission before any
        ' email is sent.
        Dim auth_code As String = solicitar_codigo_autorizacion(0, -1, id_solicitud)
        If auth_code = 0 Then logUI.ErrorLog("No se ha generado correctamente el codigo de autorización. proceso cancelado") : Exit Sub

        ' valor_email records whether the employer notice succeeded; 0 means failure and leads to
        ' the reset below.
        Dim valor_email As Long = 0

        'Siempre se avisa al empleador
        valor_email = env.enviar(1, cod_centro_cot, id_solicitud, auth_code, fichero, auto_aviso, list_cc)


        ' When authorization is skipped, the request is stamped as processed by this user and the
        ' code is shown in tb_codigo_vb. valor_email is forced to 1, so an email failure no longer
        ' cancels the flow. If the UPDATE does not affect exactly one row, the handler stops after
        ' an empty message box.
        If autoriza_solicitud Then
            'Aviso que ha sido autorizado
            Dim sql As String = "UPDATE cptcn_altasbajas_solicitud SET e_tramitar = " & _auth_id & ", f_tramitar = Now() WHERE id_solicitud_altabaja = " & id_solicitud
            Dim id_sql As String = con.ejecutar_update(sql)
            If id_sql <> 1 Then
                Dim tem3 = MsgBox("")
                Exit Sub
            End If
            tb_codigo_vb.Text = auth_code
            valor_email = 1
        End If
        ' The request's live authorization row is reset to not approved and not deleted, and the
        ' state change below is skipped.
        If valor_email = 0 Then
            logUI.Aviso("No se ha podido enviar la comunicación por email, puede haber un problema de servidor de correo, pongase en contacto con el departamento de desarrollo. Proceso cancelado")
            Dim id_autorizacion As String = con.consulta_string("SELECT id_autorizacion_solicitud_altabaja FROM cptcn_altasbajas_solicitud_autorizacion WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud, "id_autorizacion_solicitud_altabaja")
            Dim resultado As Integer = con.ejecutar_update("UPDATE cptcn_altasbajas_solicitud_autorizacion SET e_eliminar = Null, f_eliminar = Null, f_ok_vb = Null, ok_vb = '0' WHERE id_autorizacion_solicitud_altabaja = " & id_autorizacion)
            Exit Sub
        End If

        'Cambiar estado
        Dim id_estado As Integer = 2

        ' State 2 is saved through cambiar_estado_solicitud and mirrored in tb_estado, with Tag
        ' holding the id and Text the label from texto_estado.
        Dim id As Integer = cambiar_estado_solicitud(id_estado)
        tb_estado.Tag = id_estado
        tb_estado.Text = con.texto_estado(id_estado)
        ' The box is cleared after use, so the next submission goes through approval unless the
        ' user checks it again.
        If autoriza_solicitud Then
            ck_solicitar_sin_autorizacion.Checked = False
        End If
        Dim source As New BindingSource()
        source.DataSource = actualizar_solicitud_alta(_auth_id)
        dtg_solicitudes.DataSource = source
        logUI.Ok("Enhorabuena, su solicitud de nuevas altas se ha generado con éxito.")


    End Sub
    ''' <summary>
    ''' Checks the code typed in tb_codigo_vb against the codigo_vb stored for the request's live
    ''' authorization. On a match, the authorization is marked approved and notices are sent. When
    ''' auto_aviso is True, only notice 4 is sent and the state becomes 3; otherwise notices 2, 4
    ''' and 3 are sent and the state becomes 5. Any email failure undoes the approval and stops. On
    ''' a mismatch, the authorization is reset, the state returns to 1 and a revision is created.
    ''' Unless a step exits early, tb_codigo_vb is then re-enabled and bt_urgente is clicked.
    ''' </summary>
    Private Sub bt_codigo_vb_Click(ByVal sender As Object, e As EventArgs) Handles bt_codigo_vb.Click
        Dim con As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim env As New Enviar_email(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim id_solicitud As Integer = Integer.Parse(tb_codigo.Tag)
        Dim auth_code_texto As String = tb_codigo_vb.Text.Trim
        Dim cod_centro_cot As Integer = Integer.Parse(con.consulta_string("SELECT id_centro_cotizacion FROM cptcn_altasbajas_solicitud WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud, "id_centro_cotizacion"))
        Dim id_vb_solicitud As String = con.consulta_string("SELECT id_autorizacion_solicitud_altabaja FROM cptcn_altasbajas_solicitud_autorizacion WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud, "id_autorizacion_solicitud_altabaja")
        Dim auth_code As String = con.consulta_string("SELECT codigo_vb FROM cptcn_altasbajas_solicitud_autorizacion WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud, "codigo_vb")
        Dim auto_aviso As Boolean = gestionar_por_gestor_central()
        Dim silenciar_email As Integer = 0
        ' A Tag of 1 forces the three-notice path even when gestionar_por_gestor_central returned
        ' True.
        If bt_urgente.Tag = 1 Then auto_aviso = False

        ' The file is generated before the code comparison, so a file failure cancels the step
        ' even when the typed code is wrong.
        Dim fichero As String = crear_fichero(id_solicitud, cod_centro_cot)
        If fichero.Contains("Error") Then logUI.ErrorLog("No se ha generado correctamente el archivo. Proceso cancelado") : Exit Sub

        ' Only the typed text is trimmed, and the comparison is exact and case-sensitive.
        If auth_code_texto = auth_code Then
            'Cambiamos el estado
            Dim cod_aut_vb As Integer = con.ejecutar_update("UPDATE cptcn_altasbajas_solicitud_autorizacion SET f_ok_vb = Now(), ok_vb = '1' WHERE id_autorizacion_solicitud_altabaja = " & id_vb_solicitud)

            ' The approval written above is kept only if the notices are sent; both failure
            ' branches set f_ok_vb back to Null and ok_vb back to '0'.
            If auto_aviso Then
                Dim valor_email As Long = env.enviar(4, cod_centro_cot, id_solicitud, auth_code_texto, fichero, silenciar_email, list_cc)
                If valor_email = 0 Then
                    logUI.ErrorLog("No se ha podido enviar la comunicación por email, puede haber un problema de servidor de correo, pongase en contacto con el departamento de desarrollo. Proceso cancelado")

                    Dim update As Integer = con.ejecutar_update("UPDATE cptcn_altasbajas_solicitud_autorizacion SET e_eliminar = Null, f_eliminar = Null, f_ok_vb = Null, ok_vb = '0' WHERE id_autorizacion_solicitud_altabaja = " & id_vb_solicitud)
                    Exit Sub
                End If

                'Cambiamos el estado
                Dim id_estado As Integer = 3
                Dim id As Integer = cambiar_estado_solicitud(id_estado)
                tb_estado.Tag = id_estado
                tb_estado.Text = con.texto_estado(id_estado)

                Dim source As New BindingSource()
                source.DataSource = actualizar_solicitud_alta(_auth_id)
                dtg_solicitudes.DataSource = source

            Else
                ' All three notices are attempted even after a failure, and valor_email ends as 0
                ' if any of them returns 0. For example, results 1, 0, 1 give 0. These calls pass
                ' -1 instead of the centre id.
                Dim valor_email As Long = env.enviar(2, -1, id_solicitud, auth_code_texto, fichero, silenciar_email, list_cc)
                If env.enviar(4, -1, id_solicitud, auth_code_texto, fichero, silenciar_email, list_cc) = 0 Then valor_email = 0
                If env.enviar(3, -1, id_solicitud, auth_code_texto, fichero, silenciar_email, list_cc) = 0 Then valor_email = 0

                If valor_email = 0 Then
                    logUI.ErrorLog("No se ha podido enviar la comunicación por email, puede haber un problema de servidor de correo, pongase en contacto con el departamento de desarrollo. Proceso cancelado")
                    Dim update As Integer = con.ejecutar_update("UPDATE cptcn_altasbajas_solicitud_autorizacion SET e_eliminar = Null, f_eliminar = Null, f_ok_vb = Null, ok_vb = '0' WHERE id_autorizacion_solicitud_altabaja = " & id_vb_solicitud)
                    Exit Sub
                End If

                'Cambiamos el estado
                Dim id_estado As Integer = 5
                Dim id As Integer = cambiar_estado_solicitud(id_estado)
                tb_estado.Tag = id_estado
                tb_estado.Text = con.texto_estado(id_estado)

                Dim source As New BindingSource()
                source.DataSource = actualizar_solicitud_alta(_auth_id)
                dtg_solicitudes.DataSource = source
            End If
            logUI.Ok("Enhorabuena, su solicitud de nuevas altas se ha tramitado con éxito.")

        Else
            'Cambiamos el estado
            Dim cod_aut_vb As Integer = con.ejecutar_update("UPDATE cptcn_altasbajas_solicitud_autorizacion SET e_eliminar = Null, f_eliminar = Null, f_ok_vb = Null, ok_vb = '0' WHERE id_autorizacion_solicitud_altabaja = " & id_vb_solicitud)

            'Cambiamos el estado
            Dim id_estado As Integer = 1
            ' After the authorization reset above, a wrong code sends the request back to state 1,
            ' and crear_revision opens a revision for correction.
            Dim id As Integer = cambiar_estado_solicitud(id_estado)
            tb_estado.Tag = id_estado
            tb_estado.Text = con.texto_estado(id_estado)

            Dim source As New BindingSource()
            source.DataSource = actualizar_solicitud_alta(_auth_id)
            dtg_solicitudes.DataSource = source

            Dim id_revision As Integer = crear_revision(id_solicitud)
            logUI.ErrorLog("Lo siento, su solicitud de nuevas altas no es correcta, se ha generado una revisión. Proceda a modificar los datos y vuelva a tramitarla.")

        End If
        ' Re-enabling the box lets another code be entered. This runs for both a matching and a
        ' wrong code, just before bt_urgente's handler is triggered.
        tb_codigo_vb.Enabled = True

        'enviar email avisos a codigo vb
        bt_urgente.PerformClick()


    End Sub



End Class
