Imports System.Drawing.Text
Imports MySql.Data

Partial Public Class Alta
    Inherits System.Windows.Forms.Form

    'Eventos

    Private Sub tb_nif_LostFocus(sender As Object, e As EventArgs) Handles tb_nif.LostFocus

        ' When focus leaves the NIF box and it holds only digits, checks whether an employee with
        ' that DNI number exists. If one does, that employee's code is shown. Otherwise the box is
        ' rewritten as foreign letter, zero-padded number and computed control letter, and focus
        ' moves to the NAF. Empty text, or text that already contains a letter, is left alone.
        Dim CQ As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim SP As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        Dim tb As New TextBox
        Dim letra_nif As String
        Dim control_existe_empleado As Boolean


        tb = sender
        letra_nif = tb.Text

        If tb.Text = "" Then
            Exit Sub
        End If

        ' Text that is already formatted, such as '12345678Z', stops here, so the reformatting is
        ' not applied twice.
        If Not letra_nif.All(AddressOf Char.IsDigit) Then
            Exit Sub
        End If


        control_existe_empleado = existe_empleado("", letra_nif)

        If control_existe_empleado = True Then

            Dim id_existente As String
            ' The existing code is queried again with the same number so it can be shown in the
            ' warning.
            id_existente = CQ.consulta_string("SELECT cod_empleado FROM empleados WHERE dni_num = " & letra_nif, "cod_empleado")

            logUI.Aviso("Existe un empleado con el mismo DNI, introduzca el siguiente codigo de empleado " & id_existente & " y compruebe los datos")

        Else

            Dim letra_nif_validada As String
            Dim identificador_extranjero As String
            letra_nif_validada = ""
            identificador_extranjero = tb_letra_ext.Text


            If tb.TextLength > 0 Then

                ' The letter comes from ConsultasCaptador's CalculaLetraNIF. It receives the
                ' identifier plus the number padded to 7 digits, or, without an identifier, the
                ' number padded to 8 digits; '123' is sent as '00000123'.
                letra_nif_validada = CQ.CalculaLetraNIF(identificador_extranjero & letra_nif.Trim().PadLeft(If(identificador_extranjero = "", 8, 7), "0"))

            End If

            ' This check runs after the letter is computed but before the box is rewritten, so a
            ' missing identifier leaves the bare digits in place.
            If ck_extranjero.Checked = True Then
                If tb_letra_ext.TextLength > 0 Then
                    identificador_extranjero = tb_letra_ext.Text
                Else
                    logUI.Aviso("Falta el identificador o letra de extranjero")
                    Exit Sub
                End If
            End If

            ' For example, identifier 'x' and '1234567' become 'X1234567' followed by the computed
            ' letter. tb_letra_ext is then disabled, which keeps the prefix fixed under the
            ' formatted NIF.
            tb.Text = identificador_extranjero.ToUpper() & letra_nif.Trim().PadLeft(If(identificador_extranjero = "", 8, 7), "0") & letra_nif_validada

            tb_letra_ext.Enabled = False
            tb_naf.Enabled = True
            tb_naf.Focus()

        End If


    End Sub
    ''' <summary>
    ''' When the NAF box loses focus with text in it, looks for an existing employee with that
    ''' social security number. If one is found, that employee's code is shown. Otherwise the name
    ''' and birth-date inputs are opened with the placeholder 'Apellidos, Nombre', and
    ''' categoria_doraemon is set to -1.
    ''' </summary>
    Private Sub tb_naf_LostFocus(sender As Object, e As EventArgs) Handles tb_naf.LostFocus

        Dim CQ As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim SP As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        Dim tb As New TextBox
        Dim nafx As String
        Dim control_existe_empleado As Boolean


        tb = sender
        nafx = tb.Text

        If nafx = "" Then
            Exit Sub
        End If

        ' existe_empleado returns False for a NAF containing non-digits, so such input goes
        ' straight to the new-employee branch.
        control_existe_empleado = existe_empleado(nafx, "")

        If control_existe_empleado = True Then

            Dim id_existente As String
            id_existente = CQ.consulta_string("SELECT cod_empleado FROM empleados WHERE num_seg_soc = " & nafx, "cod_empleado")

            logUI.Aviso("Existe un empleado con el mismo NAF, introduzca el siguiente codigo de empleado " & id_existente & " y compruebe los datos")

        Else

            If tb.TextLength > 0 Then
                tb_nombre_empleado.Enabled = True
                tb_nombre_empleado.Text = "Apellidos, Nombre"
                dtp_f_nacimiento.Enabled = True
                categoria_doraemon = -1
                tb_nombre_empleado.Focus()
            End If

        End If

    End Sub


    '   FUNCIONES
    '-----------------------------------------------------------------------
    Public Function existe_empleado(num_seg_soc As String, dni_num As String) As Boolean

        ' Looks up an employee by DNI number, or by social security number when no DNI is given,
        ' and a DNI wins when both are passed. A chosen value containing any non-digit returns
        ' False before querying, so only digit strings reach the WHERE clause.
        Dim CQ As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim SP As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        Dim where_clause As String
        where_clause = ""

        If dni_num <> "" Then
            If Not dni_num.All(AddressOf Char.IsDigit) Then Return False
            where_clause = " e.dni_num = " & dni_num
        Else
            If num_seg_soc <> "" Then
                If Not num_seg_soc.All(AddressOf Char.IsDigit) Then Return False
                where_clause = " e.num_seg_soc = " & num_seg_soc
            End If
        End If


        Dim existe As Boolean
        existe = False

        Dim codigo_empleado As String
        codigo_empleado = CQ.consulta_string("SELECT e.cod_empleado FROM empleados as e WHERE " & where_clause, "cod_empleado")

        ' Existence depends only on IsNumeric, so an empty or non-numeric result counts as no
        ' match.
        If IsNumeric(codigo_empleado) = True Then
            existe = True
        End If

        Return existe

    End Function
    ''' <summary>
    ''' Limits the NIF box to digits and control keys such as Backspace. Once the text has more than
    ''' 7 characters, a new printable key is refused unless some text is selected and would be
    ''' replaced.
    ''' </summary>
    Private Sub tb_nif_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tb_nif.KeyPress

        Dim tb As New TextBox
        tb = sender
        Dim long_textbox As Integer
        long_textbox = tb.Text.Length

        If long_textbox > 7 AndAlso Not Char.IsControl(e.KeyChar) AndAlso tb.SelectionLength = 0 Then
            e.Handled = True
            Exit Sub
        End If

        If Char.IsDigit(e.KeyChar) Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Returns the control letter for an 8-character numeric string: the number modulo 23 indexes
    ''' the control string. For example, 12345678 mod 23 = 14, which selects 'Z'. Any other length,
    ''' or a non-numeric value, returns an empty string. The other methods shown here call
    ''' ConsultasCaptador's CalculaLetraNIF, not this one.
    ''' </summary>
    Public Function CalculaLetraNIF(DNI As String) As String

        ' String de control de letras
        Dim Controlador As String = "TRWAGMYFPDXBNJZSQVHLCKE"

        ' Resto
        Dim Resto As Integer

        If DNI.Length <> 8 Or Not Integer.TryParse(Trim(DNI), Resto) Then

            ' Si el NIF no está formado por 8 dígitos o no es numérico, termina
            Return ""

        End If

        ' cálculo de la letra
        Resto = Resto Mod 23
        CalculaLetraNIF = Controlador.Substring(Resto, 1)

        Return CalculaLetraNIF

    End Function

    ''' <summary>
    ''' Turning foreign mode on clears and disables NIF and NAF until tb_letra_ext gets a letter.
    ''' Turning it off clears the identifier and strips a leading letter from the NIF ('X1234567L'
    ''' becomes '1234567L'). It also resets NAF, name and birth date, so they must be entered again
    ''' through the NIF and NAF focus handlers.
    ''' </summary>
    Private Sub ck_extranjero_CheckedChanged(sender As Object, e As EventArgs) Handles ck_extranjero.CheckedChanged


        Dim cks As New CheckBox
        Dim presencia_numero As String

        cks = sender

        If cks.Checked = True Then
            tb_letra_ext.Enabled = True
            tb_nif.ResetText()
            tb_nif.Enabled = False
            tb_naf.Enabled = False
        Else
            tb_letra_ext.ResetText()
            tb_letra_ext.Enabled = False
            presencia_numero = ""
            If tb_nif.TextLength > 0 Then
                presencia_numero = tb_nif.Text.Substring(0, 1)
                If Not IsNumeric(presencia_numero) Then
                    tb_nif.Text = tb_nif.Text.Substring(1, tb_nif.TextLength - 1)
                End If
            End If
            tb_nif.Enabled = True
            tb_naf.Enabled = False
            tb_naf.ResetText()
            tb_nombre_empleado.Enabled = False
            tb_nombre_empleado.ResetText()
            dtp_f_nacimiento.Enabled = False
            tb_nif.Focus()
        End If


    End Sub

    ''' <summary>
    ''' Upper-cases the identifier as it is typed. Any identifier enables the NIF box, and clearing
    ''' the identifier clears and disables the NIF.
    ''' </summary>
    Private Sub tb_letra_ext_TextChanged(sender As Object, e As EventArgs) Handles tb_letra_ext.TextChanged
        Dim tb As New TextBox

        tb = sender

        tb.Text = tb.Text.ToUpper

        If tb.TextLength > 0 Then
            tb_nif.Enabled = True
            tb_nif.Focus()
        Else
            tb_nif.ResetText()
            tb_nif.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Checking the box opens empty name and birth-date inputs directly, without the NAF lookup.
    ''' Unchecking it clears and disables them.
    ''' </summary>
    Private Sub ck_nuevo_NAF_CheckedChanged(sender As Object, e As EventArgs) Handles ck_nuevo_NAF.CheckedChanged
        Dim ckx As New CheckBox
        ckx = sender

        If ckx.Checked = True Then
            tb_nombre_empleado.Enabled = True
            tb_nombre_empleado.ResetText()
            dtp_f_nacimiento.Enabled = True
        ElseIf ckx.Checked = False Then
            tb_nombre_empleado.ResetText()
            tb_nombre_empleado.Enabled = False
            dtp_f_nacimiento.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Checking the box writes the fixed text 'LLAMAMIENTO F.D.' into tb_duracion. Unchecking it
    ''' replaces that text with the result of fecha_vencimiento_nueva_alta_en_texto.
    ''' </summary>
    Private Sub ck_llamamiento_CheckedChanged(sender As Object, e As EventArgs) Handles ck_llamamiento.CheckedChanged
        Dim CQ As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim SP As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        Dim ck As New CheckBox
        ck = sender

        Dim dtp As New DateTimePicker
        Dim fecha_fin_contrato As String
        fecha_fin_contrato = ""
        For Each ctl As Control In CQ.ObtenerControles(Of DateTimePicker)(ck.Parent)
            If ctl.Name = "dtp_fin_contrato" Then
                dtp = ctl
                fecha_fin_contrato = dtp.Value.ToShortDateString
                Exit For
            End If
        Next


        Dim llamamiento_txt As String
        llamamiento_txt = "LLAMAMIENTO F.D."

        If ck.Checked = True Then
            tb_duracion.Text = llamamiento_txt
        Else
            tb_duracion.Text = fecha_vencimiento_nueva_alta_en_texto()
        End If
    End Sub
    ''' <summary>
    ''' Handles changes to both tb_duracion and tb_tc. While tb_tc holds one of the seven listed
    ''' codes, the duration is cleared. For example, typing '189' in tb_tc empties tb_duracion, and
    ''' text typed into tb_duracion is cleared at once.
    ''' </summary>
    Private Sub tb_duracion_TextChanged(sender As Object, e As EventArgs) Handles tb_duracion.TextChanged, tb_tc.TextChanged

        Dim tcs_permitidas As New List(Of String)
        tcs_permitidas.Add("100")
        tcs_permitidas.Add("189")
        tcs_permitidas.Add("200")
        tcs_permitidas.Add("289")
        tcs_permitidas.Add("300")
        tcs_permitidas.Add("389")
        tcs_permitidas.Add("410")


        If tcs_permitidas.Contains(tb_tc.Text) Then
            tb_duracion.ResetText()
        End If

    End Sub
End Class
