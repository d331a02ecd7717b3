' Runs the life of a request for employee terminations ("bajas") from a Windows Forms form:
' editing or removing its employee lines, building a spreadsheet from its live lines, emailing it
' and recording new request states. Each handler builds its own ConsultasCaptador from id_asunto_,
' _auth_id and id_cliente_. The request id is read either from tb_codigo.Tag or from the digits
' before the first "-" in tb_codigo.Text, so that text must keep the "00000-year Rev n" shape that
' crear_revision writes. The submit handlers go crear_fichero, then excel_bajas, to get an .xlsx
' path or an "Error" text, then call Enviar_email.enviar. Only after a nonzero send id do they
' call cambiar_estado_solicitud and rebind dtg_solicitudes.
Imports Microsoft.VisualBasic.Logging
Imports Renci.SshNet
Imports System.IO
Imports MySqlConnector
Imports System.Reflection.Emit

Partial Public Class Baja
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Marks every selected employee line as removed by stamping f_eliminar and e_eliminar, not by
    ''' deleting the row. Before that it needs modificar_altas_bajas to allow the change and a Yes
    ''' answer to the confirmation. The grid is reloaded only if at least one UPDATE reported
    ''' exactly one affected row; otherwise it stays as it was.
    ''' </summary>
    Private Sub bt_eliminar_empleado_Click(sender As Object, e As EventArgs) Handles bt_eliminar_empleado.Click
        Dim cc_altas As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' Integer.Parse throws when the Tag does not hold digits, so a request must already be
        ' loaded into tb_codigo.
        Dim id_solicitud_altabaja As Integer = Integer.Parse(tb_codigo.Tag)
        Dim allowUpdate As Boolean = cc_altas.modificar_altas_bajas(id_solicitud_altabaja, _permisos_cptcn)
        If allowUpdate = False Then
            logUI.Aviso("El estado de la solicitud no permite su modificación. Proceso cancelado")
            Return
        End If
        Dim opcion As MsgBoxResult
        opcion = MsgBox("¿Quiere eliminar al empleado seleccionado de la lista?", vbYesNo)
        If opcion = vbYes Then
            Dim id_dato_solicitud_altabaja As Integer
            Dim res As Integer
            Dim eliminado As Boolean = False
            For Each cb In dtg_empleados.SelectedRows

                ' Reading the cell by name needs the grid's data source to expose an
                ' id_dato_solicitud_altabaja column.
                id_dato_solicitud_altabaja = dtg_empleados.Rows.Item(cb.Index).Cells("id_dato_solicitud_altabaja").Value
                res = cc_altas.ejecutar_update("UPDATE cptcn_altasbajas_solicitud_datos SET f_eliminar = Now(), e_eliminar = " & _auth_id & " WHERE id_dato_solicitud_altabaja = " & id_dato_solicitud_altabaja)
                ' res is the affected-row count, and each line that was stamped logs its own OK
                ' message.
                If res = 1 Then
                    logUI.Ok("Se ha eliminado el empleado indicado")
                    eliminado = True
                End If
            Next
            If eliminado Then
                Dim myBind As New BindingSource
                myBind.DataSource = actualizar_empleados_baja(id_solicitud_altabaja)
                dtg_empleados.DataSource = myBind
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the edited form fields over exactly one selected line. The request state, the employee
    ''' code (datos_empleado_correctos) and the termination fields (datos_baja_empleado) must all
    ''' pass first, and any failure returns with a warning.
    ''' </summary>
    Private Sub bt_actualizar_empleado_Click(sender As Object, e As EventArgs) Handles bt_actualizar_empleado.Click
        '''si quiero modificar un empleado, tiene que estar seleccionado y pueden haber cambiado los datos
        Dim cc_altas As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim id_solicitud_altabaja As Integer = Integer.Parse(tb_codigo.Tag)
        Dim allowUpdate As Boolean = cc_altas.modificar_altas_bajas(id_solicitud_altabaja, _permisos_cptcn)
        If allowUpdate = False Then
            logUI.Aviso("El estado de la solicitud no permite su modificación. Proceso cancelado")
            Return
        End If

        Dim datos_barra_empleado As Boolean = datos_empleado_correctos()
        Dim cod_empleado As String = ""
        Dim nif As String = ""
        Dim naf As String = ""
        If tb_codigo_empleado.Text.Length <> 0 Then
            cod_empleado = tb_codigo_empleado.Text.TrimStart("0")
        Else
            nif = tb_nif.Text
            naf = tb_naf.Text
        End If

        If datos_barra_empleado = False Then
            logUI.Aviso("Los datos del empleado no son correctos. Por favor revisalos. Proceso cancelado")
            Return
        End If
        ' datos_baja_empleado needs a chosen date and a cause; the update stops here otherwise.
        If datos_baja_empleado() = False Then logUI.Aviso("Los datos del empleado relativos a la baja no son correctos. Por favor revisalos. Proceso cancelado") : Return

        Dim dt As New DataTable


        ' With zero or several selected rows, the handler ends without writing and without a
        ' message.
        If dtg_empleados.SelectedRows.Count = 1 Then
            Dim id_dato_solicitud_altabaja As Integer
            For Each id In dtg_empleados.SelectedRows
                id_dato_solicitud_altabaja = dtg_empleados.Rows.Item(id.Index).Cells("id_dato_solicitud_altabaja").Value
                dt = datos_baja()
                ' The writer returns the line's id and it replaces the local value; 0 counts as a
                ' failed write, and then the grid is not reloaded.
                id_dato_solicitud_altabaja = cc_altas.update_insert_select_tabla(dt, "cptcn_altasbajas_solicitud_datos", "id_dato_solicitud_altabaja", id_dato_solicitud_altabaja)
                If id_dato_solicitud_altabaja = 0 Then
                Else
                    logUI.Ok("Se ha modificado el empleado indicado")
                    Dim myBind As New BindingSource
                    myBind.DataSource = actualizar_empleados_baja(id_solicitud_altabaja)
                    dtg_empleados.DataSource = myBind
                    limpiar_datos_empleados()
                End If
            Next

        End If


    End Sub

    ''' <summary>
    ''' Builds a one-row DataTable whose column names match cptcn_altasbajas_solicitud_datos, for
    ''' the generic writer. The columns are added by name only, so they default to String and every
    ''' value, Now() and _auth_id included, is stored as text.
    ''' </summary>
    Function datos_baja() As DataTable
        Dim cc_altas As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim myDataTable As New DataTable
        ' The prefix keeps its leading zeros. A text beginning "00012-" stores "00012" in the row,
        ' while the revision query uses Integer.Parse and so searches for 12.
        Dim cod_vb As String = tb_codigo.Text.Split("-")(0)
        Dim revision As String = cc_altas.consulta_string("SELECT id_revision_solicitud_altabaja as revision FROM cptcn_altasbajas_solicitud_revisiones 
WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & Integer.Parse(cod_vb), "revision")
        ' Leading zeros are trimmed before parsing, so "0042" becomes 42. An empty or all-zero
        ' code would throw, but the update handler calls this only after datos_empleado_correctos
        ' has accepted a positive code.
        Dim cod_empleado As Integer = Integer.Parse(tb_codigo_empleado.Text.TrimStart("0"))
        Dim f_baja As String = dtp_f_baja.Value.ToShortDateString
        Dim categoria As String = tb_categoria.Text
        ' id_dato turns the category text into the value stored as id_puesto.
        Dim id_oficio As String = cc_altas.id_dato(categoria)
        ' Every line gets the same fixed grupo_cotizacion value.
        Dim grupo_coti As String = "1000"
        Dim tc As String = tb_tc.Text
        Dim id_causa_baja As String = CStr(cb_causas_baja.SelectedValue)
        Dim obser As String = tb_observaciones.Text

        myDataTable.Columns.Add("id_solicitud_altabaja")
        myDataTable.Columns.Add("id_revision_solicitud_altabaja")

        myDataTable.Columns.Add("cod_empleado")
        myDataTable.Columns.Add("f_alta_baja")
        myDataTable.Columns.Add("categoria")
        myDataTable.Columns.Add("id_puesto")
        myDataTable.Columns.Add("grupo_cotizacion")
        myDataTable.Columns.Add("tipo_contrato")
        myDataTable.Columns.Add("id_causa_baja_contrato")

        myDataTable.Columns.Add("observaciones")
        myDataTable.Columns.Add("f_crear")
        myDataTable.Columns.Add("e_crear")

        ' Rows.Add maps values by position, so this order must match the column order above
        ' exactly.
        myDataTable.Rows.Add(cod_vb, revision, cod_empleado, f_baja,
                             categoria, id_oficio, grupo_coti, tc,
                             id_causa_baja, obser, Now(), _auth_id)
        Return myDataTable
    End Function
    ''' <summary>
    ''' True only when the code text, after trimming leading zeros, parses to a positive integer.
    ''' For example, "007" gives 7 and True, "000" trims to "" and fails to parse, and both "12a"
    ''' and an empty box give False.
    ''' </summary>
    Function datos_empleado_correctos() As Boolean
        Dim resultado As Boolean = False
        If tb_codigo_empleado.Text.Length <> 0 Then
            Dim cod_empleado As Integer = 0
            Integer.TryParse(tb_codigo_empleado.Text.TrimStart("0"), cod_empleado)
            If cod_empleado > 0 Then
                resultado = True
            Else
            End If
        End If

        Return resultado



    End Function
    ''' <summary>
    ''' Reports whether an employee already appears in dtg_employees. A numeric code is matched
    ''' against each row's cod_empleado, and only the grid side has its leading zeros trimmed. So
    ''' "42" matches a cell "0042", but passing "0042" does not. A non-numeric code falls back to
    ''' NIF/NAF, and three empty strings return False at once.
    ''' </summary>
    Function empleado_en_listado_baja(cod_empleado As String, nif As String, naf As String) As Boolean
        Dim resultado As Boolean = False

        If cod_empleado = "" And nif = "" And naf = "" Then
            resultado = False
            Return resultado
        End If

        For Each fila As DataGridViewRow In dtg_empleados.Rows

            ' Acceder a las celdas por nombre de columna
            If IsNumeric(cod_empleado) Then
                If cod_empleado = dtg_empleados.Rows.Item(fila.Index).Cells("cod_empleado").Value.ToString.TrimStart("0") Then
                    resultado = True
                    Exit For
                End If
            Else
                ' A match on either NIF or NAF counts. Unlike the code branch, this one does not
                ' exit the loop, so the result is the same but every row is visited.
                If nif = dtg_empleados.Rows.Item(fila.Index).Cells("nif").Value Or naf = dtg_empleados.Rows.Item(fila.Index).Cells("naf").Value Then
                    resultado = True
                End If
            End If
        Next fila

        Return resultado

    End Function

    ''' <summary>
    ''' Checks only the termination-specific inputs; the employee code is checked separately by
    ''' datos_empleado_correctos.
    ''' </summary>
    Function datos_baja_empleado() As Boolean
        Dim resultado As Boolean = False
        Dim f_baja As String = If(dtp_f_baja.Format = DateTimePickerFormat.Custom, "", dtp_f_baja.Value.ToShortDateString)
        Dim causas_baja As String = cb_causas_baja.Text
        Dim observaciones As String = tb_observaciones.Text

        ' The blank-looking picker (custom format) counts as no date, so the line needs a chosen
        ' date and a cause shown in the combo.
        If f_baja <> "" And causas_baja <> "" Then
            resultado = True
        End If

        Return resultado
    End Function

    ''' <summary>
    ''' Submits the request on one of two routes chosen by gestionar_por_gestor_central. The central
    ''' route sends message type 4 for centre id_ccc and records state 3. The other route sends
    ''' types 4 and 3 with -1 and records state 5. The spreadsheet is built before either send, and
    ''' the state changes only after the send succeeds.
    ''' </summary>
    Private Sub bt_solicitar_baja_Click(sender As Object, e As EventArgs) Handles bt_solicitar_baja.Click
        Dim cc_altas As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim enviarEmail As Enviar_email = New Enviar_email(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)


        ' This handler takes the id from the text prefix, while the edit handlers use
        ' tb_codigo.Tag, so both must refer to the same request.
        Dim id_solicitud_altabaja As Integer = Integer.Parse(tb_codigo.Text.Split("-")(0))
        Dim id_del As String = cc_altas.consulta_string("SELECT id_delegacion FROM cptcn_altasbajas_solicitud WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "id_delegacion")
        ' Integer.Parse throws if the lookup returns text that is not a number, such as when the
        ' request has no live row.
        Dim id_ccc As Integer = Integer.Parse(cc_altas.consulta_string("SELECT id_centro_cotizacion FROM cptcn_altasbajas_solicitud WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "id_centro_cotizacion"))
        Dim gestion_postgestor_central As Boolean = gestionar_por_gestor_central()

        ' The emptiness check uses the grid, but the spreadsheet is built from the database lines
        ' whose f_eliminar is NULL.
        If dtg_empleados.Rows.Count = 0 Then
            logUI.Aviso("No puede solicitar la baja si no incluye algún empleado para dar de baja. Proceso cancelado")
            Return
        End If
        Dim archivo As String = crear_fichero(id_solicitud_altabaja, id_ccc)
        ' This is a substring test, so any returned text containing "Error" stops the process
        ' before any email is sent.
        If archivo.Contains("Error") Then
            logUI.ErrorLog("No se ha generado correctamente el archivo. Proceso cancelado")
            Return
        End If
        If gestion_postgestor_central = True Then
            Dim id As Long = enviarEmail.enviar(4, id_ccc, id_solicitud_altabaja, "", archivo, 0, list_cc) 'envio email al gestor
            If id = 0 Then
                logUI.Aviso("No se ha podido enviar la comunicación por email, puede haber un problema de servidor de correo, pongase en contacto con el departamento de desarrollo. Proceso cancelado")
                Return
            End If
            '''cambio el estado a 3.
            Dim id_estado As Integer = 3
            ' The state row is written first and then mirrored into tb_estado's Tag and text, so
            ' the form shows the new state without reloading.
            Dim resultado As Integer = cambiar_estado_solicitud(id_estado)
            Me.tb_estado.Tag = id_estado
            Me.tb_estado.Text = cc_altas.texto_estado(id_estado)

            Dim myBind As New BindingSource ''actualizo la tabla de solicitudes
            ' actualizar_solicitud_baja is given the user id and returns the list shown in
            ' dtg_solicitudes.
            myBind.DataSource = actualizar_solicitud_baja(_auth_id)
            dtg_solicitudes.DataSource = myBind
        Else
            ' Two messages are sent, types 4 and 3, both with -1 as the centre. The second goes
            ' only when the first went out, and either failure stops here.
            Dim id As Long = enviarEmail.enviar(4, -1, id_solicitud_altabaja, "", archivo, 0, list_cc) 'envio email al gestor
            If id <> 0 Then id = enviarEmail.enviar(3, -1, id_solicitud_altabaja, "", archivo, 0, list_cc)
            If id = 0 Then
                logUI.Aviso("No se ha podido enviar la comunicación por email, puede haber un problema de servidor de correo, pongase en contacto con el departamento de desarrollo. Proceso cancelado")
                Return
            End If

            ''cambio el estado
            Dim id_estado As Integer = 5
            Dim resultado As Integer = cambiar_estado_solicitud(id_estado)
            Me.tb_estado.Tag = id_estado
            Me.tb_estado.Text = cc_altas.texto_estado(id_estado)

            Dim myBind As New BindingSource ''actualizo la tabla de solicitudes
            myBind.DataSource = actualizar_solicitud_baja(_auth_id)
            dtg_solicitudes.DataSource = myBind

        End If

        logUI.Ok("Enhorabuena, su solicitud de bajas se ha generado con éxito.")

    End Sub

    ''' <summary>
    ''' Rebuilds the spreadsheet from the current live lines and sends only message type 3 with -1.
    ''' It then records state 5, the same end state as the non-central route of
    ''' bt_solicitar_baja_Click, but without the type 4 message.
    ''' </summary>
    Private Sub bt_enviar_gestoria_Click(sender As Object, e As EventArgs) Handles bt_enviar_gestoria.Click
        Dim enviarEmail As Enviar_email = New Enviar_email(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        ''vuelvo a generar el fichero 
        Dim cc_altas As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim id_solicitud_altabaja As Integer = Integer.Parse(tb_codigo.Text.Split("-")(0))
        Dim id_ccc As Integer = Integer.Parse(cc_altas.consulta_string("SELECT id_centro_cotizacion FROM cptcn_altasbajas_solicitud WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "id_centro_cotizacion"))

        If dtg_empleados.Rows.Count = 0 Then
            logUI.Aviso("No puede solicitar el visto bueno si no incluye algún empleado para dar de baja. Proceso cancelado")
            Return
        End If
        Dim archivo As String = crear_fichero(id_solicitud_altabaja, id_ccc)
        If archivo.Contains("Error") Then
            logUI.ErrorLog("No se ha generado correctamente el archivo. Proceso cancelado")
            Return
        End If
        ''envio correo a la gestoria con el excel adjunto 'id_estado 3
        Dim id As Long = enviarEmail.enviar(3, -1, id_solicitud_altabaja, "", archivo, 0, list_cc)

        If id = 0 Then
            logUI.Aviso("No se ha podido enviar la comunicación por email, puede haber un problema de servidor de correo, pongase en contacto con el departamento de desarrollo. Proceso cancelado")
            Return
        End If

        Dim id_estado As Integer = 5
        Dim resultado As Integer = cambiar_estado_solicitud(id_estado)
        Me.tb_estado.Tag = id_estado
        Me.tb_estado.Text = cc_altas.texto_estado(id_estado)

        Dim myBind As New BindingSource ''actualizo la tabla de solicitudes
        myBind.DataSource = actualizar_solicitud_baja(_auth_id)
        dtg_solicitudes.DataSource = myBind
        logUI.Ok("Enhorabuena, su solicitud de bajas se ha tramitado con éxito.")

    End Sub

    ''' <summary>
    ''' Records state 6 directly, with no file, no email and no check of the current state in this
    ''' handler.
    ''' </summary>
    Private Sub bt_solicitud_tramitada_Click(sender As Object, e As EventArgs) Handles bt_solicitud_tramitada.Click
        Dim cc_altas As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim id_solicitud_altabaja As Integer = Integer.Parse(tb_codigo.Text.Split("-")(0))
        Dim id_estado As Integer = 6

        Dim resultado As Integer = cambiar_estado_solicitud(id_estado)
        Me.tb_estado.Tag = id_estado
        Me.tb_estado.Text = cc_altas.texto_estado(id_estado)

        logUI.Ok("Enhorabuena, su solicitud de bajas se archiva como tramitada.")

        Dim myBind As New BindingSource ''actualizo la tabla de solicitudes
        myBind.DataSource = actualizar_solicitud_baja(_auth_id)
        dtg_solicitudes.DataSource = myBind


    End Sub

    Private Sub bt_anular_baja_Click(sender As Object, e As EventArgs) Handles bt_anular_baja.Click
        ' Como en Altas: se anula un empleado cada vez.
        If Me.dtg_empleados.SelectedRows.Count = 1 Then
        Else
            logUI.Aviso("Solo puede anular empleados de uno en uno. Proceso cancelado")
            Exit Sub
        End If

        ' that_can_anular starts as "Administrativo". It is switched to "Gestor" when
        ' _permisos_cptcn contains the central-manager text.
        Dim gestor_principal_string As String = "Gestor Central"
        Dim that_can_anular As String = "Administrativo"

        Dim c As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim email As New Enviar_email(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        ' The request id comes from the Tag here, and it is passed to the notification email.
        Dim id_solicitud_altabaja = Integer.Parse(tb_codigo.Tag)

        Dim id_dato_solicitud_altabaja As Integer

        For Each r As DataGridViewRow In Me.dtg_empleados.SelectedRows
            id_dato_solicitud_altabaja = Me.dtg_empleados.Rows(r.Index).Cells("id_dato_solicitud_altabaja").Value

            ' Users holding "Gestor Central" take the Gestor branch, which performs no
            ' cancellation here (as in Altas).
            If _permisos_cptcn.Contains(gestor_principal_string) Then
                that_can_anular = "Gestor"
            End If

            If that_can_anular = "Administrativo" Then
                ' A line whose Anulado column already reads "Anulado" is refused with a warning,
                ' and the handler ends.
                If Not Me.dtg_empleados.Rows(r.Index).Cells("Anulado").Value = "Anulado" Then
                    Dim uploads_string As String = ""
                    ' Appending "" turns a DBNull or Nothing cell into an empty string, so both
                    ' the note and the later restore have a usable value.
                    Dim Observaciones As String = Me.dtg_empleados.Rows(r.Index).Cells("Observaciones").Value & ""
                    ' The audit note is appended to the existing observations.
                    Dim mensaje_anulado = Observaciones & " ANULACION por Empleado con cod_empleado: " & _auth_id & " en fecha y hora " & Now()
                    Dim cnx As New Conexion
                    ' Setting f_eliminar takes the line out of every query that filters on
                    ' f_eliminar IS NULL, including the spreadsheet query in excel_bajas.
                    Dim anulacion As New MySqlCommand("UPDATE cptcn_altasbajas_solicitud_datos SET e_anular = @e_anular, f_eliminar = Now(), observaciones = @observaciones WHERE id_dato_solicitud_altabaja = @id_dato_solicitud_altabaja", cnx.conexion)
                    anulacion.Parameters.AddWithValue("@e_anular", _auth_id)
                    anulacion.Parameters.AddWithValue("@observaciones", mensaje_anulado)
                    anulacion.Parameters.AddWithValue("@id_dato_solicitud_altabaja", id_dato_solicitud_altabaja)
                    anulacion.ExecuteNonQuery()

                    'comunicamos la anulacion por email
                    Dim resultado_envio = email.enviar(4, 1, id_solicitud_altabaja, -1, uploads_string, 1, list_cc)

                    ' A zero result means the send failed, so the update is reverted and the
                    ' request state is left untouched.
                    If resultado_envio = 0 Then
                        logUI.ErrorLog("No se ha podido enviar la comunicación por email, puede haber un problema de servidor de correo, pongase en contacto con el departamento de desarrollo. Proceso cancelado")
                        ' The revert reuses the same command and open connection, sets e_anular
                        ' and f_eliminar back to NULL and restores the original observations. The
                        ' @e_anular parameter stays attached but the new text does not use it.
                        anulacion.CommandText = "UPDATE cptcn_altasbajas_solicitud_datos SET e_anular = NULL, f_eliminar = NULL, observaciones = @observaciones WHERE id_dato_solicitud_altabaja = @id_dato_solicitud_altabaja"
                        anulacion.Parameters("@observaciones").Value = Observaciones
                        anulacion.ExecuteNonQuery()
                        cnx.cerrarConexion()
                        Exit Sub
                    End If
                    cnx.cerrarConexion()

                    'Cambio el estado a Cancelado
                    Dim estado As String = "7"
                    ' The string "7" is converted implicitly to the Integer parameter of
                    ' cambiar_estado_solicitud.
                    Dim resultado = cambiar_estado_solicitud(estado)

                    tb_estado.Tag = estado
                    tb_estado.Text = c.texto_estado(estado)

                    Dim bind = New BindingSource
                    bind.DataSource = actualizar_solicitud_baja(CInt(_auth_id))
                    Me.dtg_solicitudes.DataSource = bind
                    logUI.Ok("Enhorabuena, su solicitud de anulación se ha generado con éxito.")

                Else
                    logUI.Aviso("El estado actual de la solicitud no permite su anulacion por el administrativo de delegación. Proceso cancelado")
                    Exit Sub
                End If
            ElseIf that_can_anular = "Gestor" Then
            End If
        Next
    End Sub

    ''' <summary>
    ''' Records a new state for the request shown in tb_codigo. It looks up the id of the live state
    ''' row, if there is one, and passes it with a one-row table of the new type, user and time to
    ''' update_insert_select_tabla. It returns the id that comes back, parsed as an Integer, so
    ''' non-numeric output would throw.
    ''' </summary>
    Function cambiar_estado_solicitud(id_tipodeestado As Integer) As Integer
        Dim cc_altas As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim id_solicitud_altabaja As Integer = Integer.Parse(tb_codigo.Text.Split("-")(0))
        Dim id_estado As String = cc_altas.consulta_string("SELECT id_estado_solicitud_altabaja FROM cptcn_altasbajas_solicitud_estados WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "id_estado_solicitud_altabaja")
        Dim myDataTable As New DataTable

        myDataTable.Columns.Add("id_solicitud_altabaja")
        myDataTable.Columns.Add("id_tipodeestado")
        myDataTable.Columns.Add("e_crear")
        myDataTable.Columns.Add("f_crear")

        myDataTable.Rows.Add(id_solicitud_altabaja, id_tipodeestado, _auth_id, Now())
        id_estado = cc_altas.update_insert_select_tabla(myDataTable, "cptcn_altasbajas_solicitud_estados", "id_estado_solicitud_altabaja", id_estado)
        Return Integer.Parse(id_estado)
    End Function

    ''' <summary>
    ''' Creates or advances the request's revision and rewrites tb_codigo to show it. With no live
    ''' revision, the number starts from -1, so the first row gets 0 and is inserted with
    ''' insert_tabla. Otherwise the next number goes through update_insert_select_tabla with the
    ''' existing id. For example, request 12 at revision "2" stores 3 and shows "00012-&lt;year&gt;
    ''' Rev 3".
    ''' </summary>
    Function crear_revision(id_solicitud_altabaja As Integer) As Integer
        Dim cc_altas As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim id_revision As String = cc_altas.consulta_string("SELECT id_revision_solicitud_altabaja as revision FROM cptcn_altasbajas_solicitud_revisiones WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "revision")
        Dim revision As String = cc_altas.consulta_string("SELECT revision FROM cptcn_altasbajas_solicitud_revisiones WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "revision")
        ' An empty revision becomes "-1", so the +1 below gives 0 for the first revision.
        If IsDBNull(revision) Or revision = "" Then
            revision = "-1"
        End If
        Dim myDataTable As New DataTable

        myDataTable.Columns.Add("id_solicitud_altabaja")
        myDataTable.Columns.Add("revision")
        myDataTable.Columns.Add("e_crear")
        myDataTable.Columns.Add("f_crear")

        myDataTable.Rows.Add(id_solicitud_altabaja, CInt(revision) + 1, _auth_id, Now())
        If IsDBNull(id_revision) Or id_revision = "" Then
            id_revision = cc_altas.insert_tabla(myDataTable, "cptcn_altasbajas_solicitud_revisiones")
        Else
            id_revision = cc_altas.update_insert_select_tabla(myDataTable, "cptcn_altasbajas_solicitud_revisiones", "id_revision_solicitud_altabaja", id_revision)
        End If
        ' Format pads the id to five digits, as in 12 to "00012". Other methods split this text on
        ' "-" to get the id back, so the dash must stay first. The string revision plus 1 is
        ' converted to a number before the concatenation.
        tb_codigo.Text = Format(id_solicitud_altabaja, "00000") & "-" & Year(Now) & " Rev " & (revision + 1)
        Return Integer.Parse(id_revision)
    End Function

    ''' <summary>
    ''' Names the spreadsheet file and delegates its creation to excel_bajas. The name joins "B_ ",
    ''' the centre text with dots turned into underscores, the one date shared by all live lines,
    ''' and the request id. If the lines have different dates, "VARIOS" is used instead of a date,
    ''' so centre "1.2" and request 7 give "B_ 1_2_ VARIOS_7".
    ''' </summary>
    Function crear_fichero(id_solicitud_altabaja As Integer, id_centro_cotizacion As Integer) As String
        Dim cc_altas As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim cod_delegacion As String = cc_altas.consulta_string("SELECT d.cod_delegacion_asuntos FROM delegaciones as d LEFT JOIN cuentas_cotizacion as cct on cct.id_delegacion=d.id_delegacion " & vbCrLf &
            "LEFT JOIN centros_cotizacion as cc on cc.id_cuenta_cotizacion=cct.id_cuenta_cotizacion WHERE cc.id_centro_cotizacion = " & id_centro_cotizacion, "cod_delegacion_asuntos")
        Dim centro_cotizacion As String = cc_altas.consulta_string("SELECT centro_cotizacion FROM centros_cotizacion WHERE id_centro_cotizacion = " & id_centro_cotizacion, "centro_cotizacion")
        Dim fecha As String = ""
        Dim dt As New DataTable
        dt = cc_altas.consulta_datatable("SELECT DISTINCT f_alta_baja FROM cptcn_altasbajas_solicitud_datos WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja)
        ' The else branch reads Rows(0), so it needs at least one live line; the callers check
        ' that the grid is not empty before calling.
        If dt.Rows.Count > 1 Then
            fecha = "VARIOS"
        Else
            ' The date's text follows the current culture. Slashes become dashes, and the part
            ' after the first space (the time) is dropped.
            fecha = dt.Rows(0)("f_alta_baja").ToString.Replace("/", "-").Split(" ")(0)
        End If
        Dim nombre_archivo As String = "B_ " & centro_cotizacion.Replace(".", "_") & "_ " & fecha.Split(" ")(0) & "_" & id_solicitud_altabaja
        Dim archivo As String = excel_bajas(id_solicitud_altabaja, nombre_archivo)
        Return archivo
    End Function

    ''' <summary>
    ''' Queries the request's live lines and puts them in a DataSet, then passes them with the
    ''' centre parameters to ArchivosExcel.excel_bajas. It returns _ruta_baja joined directly with
    ''' the name and ".xlsx", so _ruta_baja must end with a path separator. On any exception it logs
    ''' to the UI, writes the SQL and message into cptcn_log with single quotes turned into double
    ''' quotes, and returns "Error - " plus the message, which the callers detect.
    ''' </summary>
    Function excel_bajas(id_solicitud_altabaja As Integer, nombre_archivo As String) As String
        Dim cc_altas As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim archivo As String = ""
        Dim sql As String = ""
        Try
            ' Name, NIF, NAF and birth date fall back to the empleados row when the line's own
            ' value is NULL. A category containing "ª" is split in two. With "1ª OFICIAL (X)",
            ' categoria is "1ª" and oficio is the trimmed text between the "ª" and " (",
            ' "OFICIAL". Without "ª", both columns get the whole category. Rows are ordered by
            ' employee code descending, then by date.
            sql = "SELECT DISTINCT d.id_dato_solicitud_altabaja, r.revision as Rev, d.cod_empleado, if(ISNULL(d.nombre), " & vbCrLf &
                "UPPER(CONCAT(e.apellidos, ', ', e.nombre)), d.nombre) as nombre_completo, if(ISNULL(d.nif), e.dni_sf, d.nif) as nif, if(ISNULL(d.naf), e.num_seg_soc, d.naf) as naf, if(ISNULL(DATE_FORMAT(d.f_nacimiento, '%d-%m-%Y')), " & vbCrLf &
                "DATE_FORMAT(e.f_nacimiento, '%d-%m-%Y'), DATE_FORMAT(d.f_nacimiento, '%d-%m-%Y')) as f_nacimiento, DATE_FORMAT(d.f_alta_baja, '%d-%m-%Y') as f_alta_baja, " & vbCrLf &
                "UPPER(IF(d.categoria LIKE '%ª%', TRIM(SUBSTR(d.categoria, 1, INSTR(d.categoria,'ª'))), d.categoria)) as categoria, " & vbCrLf &
                "UPPER(IF(d.categoria LIKE '%ª%', TRIM(SUBSTR(d.categoria, INSTR(d.categoria,'ª') + 1, INSTR(d.categoria,' (') - INSTR(d.categoria,'ª') )), d.categoria)) as oficio," & vbTab & "d.tipo_contrato, " & vbCrLf &
                "d.id_causa_baja_contrato as causa_de_baja, d.observaciones FROM cptcn_altasbajas_solicitud_datos as d " & vbCrLf &
                "LEFT JOIN cptcn_altasbajas_solicitud_revisiones as r on r.id_revision_solicitud_altabaja=d.id_revision_solicitud_altabaja" & vbCrLf &
                "LEFT JOIN empleados as e on e.cod_empleado=d.cod_empleado" & vbCrLf &
                "WHERE d.f_eliminar IS NULL AND d.id_solicitud_altabaja = " & id_solicitud_altabaja & " ORDER BY d.cod_empleado DESC, d.f_alta_baja ASC"
            Dim dt As New DataTable
            dt = cc_altas.consulta_datatable(sql)
            Dim ds As New DataSet
            ds.Tables.Add(dt)
            Dim id_ccc As Integer = Integer.Parse(cc_altas.consulta_string("SELECT id_centro_cotizacion FROM cptcn_altasbajas_solicitud WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "id_centro_cotizacion"))
            Dim num_ccc As String = cc_altas.consulta_string("SELECT cc.id_centro_cotizacion, cc.centro_cotizacion, ccc.num_cuenta_cotizacion FROM centros_cotizacion as cc " & vbCrLf &
                "LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE id_centro_cotizacion = " & id_ccc, "num_cuenta_cotizacion")
            ' The output folder is created on first use, so the spreadsheet writer can rely on it
            ' existing.
            If Not Directory.Exists(_ruta_baja) Then
                Directory.CreateDirectory(_ruta_baja)
            End If
            Dim parametros As New Hashtable
            ' The "delegacion" entry is filled from the tb_centro_cotizacion text, and the other
            ' two entries come from the lookups above.
            parametros.Add("delegacion", tb_centro_cotizacion.Text)
            parametros.Add("ccc", num_ccc)
            parametros.Add("id_centro_cotizacion", id_ccc)
            Dim archivos_excel As ArchivosExcel = New ArchivosExcel(id_asunto_, _auth_id, id_cliente_)
            archivos_excel.excel_bajas(_ruta_baja, nombre_archivo, ds, parametros)
            archivo = _ruta_baja & nombre_archivo & ".xlsx"
        Catch ex As Exception
            logUI.ErrorLog("Excepcion: " & ex.Message)
            Dim res As Integer = cc_altas.ejecutar_insert("INSERT INTO cptcn_log (descripcion, ex, e_crear, f_crear) VALUES ('" & sql.Replace("'", """") & "', '" & ex.Message.Replace("'", """") & "', " & _auth_id & ", Now())")
            archivo = "Error - " & ex.Message
        End Try
        Return archivo
    End Function

    ''' <summary>
    ''' Rejects any key that is not a digit and any key once the box already holds more than three
    ''' characters, so at most four digits can be typed. Backspace is also rejected, because it is
    ''' not numeric.
    ''' </summary>
    Private Sub tb_codigo_vb_KeyPress(sender As Object, e As KeyPressEventArgs)
        If Not IsNumeric(e.KeyChar) Or sender.TextLength > 3 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Applies the same four-digit, digits-only filter as tb_codigo_vb_KeyPress.
    ''' </summary>
    Private Sub tb_codigo_autorizacion_KeyPress(sender As Object, e As KeyPressEventArgs)
        If Not IsNumeric(e.KeyChar) Or sender.TextLength > 3 Then
            e.Handled = True
        End If
    End Sub
End Class
