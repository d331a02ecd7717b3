' Drives the approval workflow for a request to register new employees, identified by the id held
' in tb_codigo.Tag. Each button handler follows the same path: it regenerates the spreadsheet
' through crear_fichero and excel_altas, sends mails through Enviar_email, and writes rows through
' ConsultasCaptador. It then records the new state with cambiar_estado_solicitud and rebinds
' dtg_solicitudes with actualizar_solicitud_alta. When a request is rejected, a new row is written
' to the authorization table and crear_revision bumps the revision number, so the request can be
' edited and sent again. solicitar_codigo_autorizacion creates the four-digit code that is stored
' in that authorization table and later typed back into tb_codigo_autorizacion to be compared.
Imports Renci.SshNet
Imports MySqlConnector
Imports System.IO
Imports System.IO.Directory
Imports System.Text 'Libreria para usar la clase StringBuilder

Partial Public Class Alta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks for approval from management. It needs the request id in tb_codigo.Tag and at least one
    ''' employee row in the grid, and it builds the spreadsheet before opening the authorization
    ''' dialog. The state only moves forward when a code comes back and every required mail has been
    ''' sent.
    ''' </summary>
    Private Sub bt_solicitar_autorizacion_Click(sender As Object, e As EventArgs) Handles bt_solicitar_autorizacion.Click
        Dim enviar_email As New Enviar_email(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim id_solicitud_altabaja As Integer = Integer.Parse(tb_codigo.Tag)
        ' Integer.Parse throws if the request has no live row in cptcn_altasbajas_solicitud, so
        ' the lookup must find one.
        Dim id_centro_cotizacion As Integer = Integer.Parse(consultas.consulta_string("SELECT id_centro_cotizacion FROM cptcn_altasbajas_solicitud WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "id_centro_cotizacion"))

        If dtg_empleados.Rows.Count = 0 Then
            logUI.Aviso("No puede solicitar el visto bueno si no incluye algún empleado para dar de alta. Proceso cancelado")
        Else
            ' crear_fichero returns either a file path or a text starting "Error - ", which is why
            ' the result is tested with Contains rather than a flag.
            Dim ruta_excel As String = crear_fichero(id_solicitud_altabaja, id_centro_cotizacion)

            If ruta_excel.Contains("Error") Then
                logUI.ErrorLog("No se ha generado correctamente el archivo. Proceso cancelado")
            Else

                Dim auth_dir As New Autorizacion_direccion()
                auth_dir = New Autorizacion_direccion()
                auth_dir.FormBorderStyle = FormBorderStyle.None
                auth_dir._auth_id = _auth_id
                auth_dir._permisos = _permisos
                auth_dir._permisos_cptcn = _permisos_cptcn
                auth_dir.id_asunto_ = id_asunto_
                auth_dir.id_cliente_ = id_cliente_
                auth_dir._id_solicitud_altabaja = id_solicitud_altabaja
                auth_dir._ruta_excel = ruta_excel
                ' ShowDialog blocks until the dialog closes, so codigo_vb is read only after the
                ' dialog has set it.
                auth_dir.ShowDialog()
                Dim codigo_vb As String = auth_dir.codigo_vb

                If codigo_vb = "0" Then
                    logUI.Ok("No se ha generado correctamente el codigo de autorización. proceso cancelado")
                Else

                    'Para los codigos 1001 o 2002 se tiene que generar el codigo sin que salte el mail de autorizacion porque sino se lia
                    If codigo_vb = "1001" Or codigo_vb = "2002" Then
                    Else
                        'Se envia el mail de autorizacion de direccion con la ruta del fichero
                        Dim id_envio_repetido As Long = enviar_email.enviar(2, -1, id_solicitud_altabaja, codigo_vb, ruta_excel, 0, list_cc)

                        'Correo interno, para CONTROL
                        If enviar_email.enviar(4, -1, id_solicitud_altabaja, codigo_vb, ruta_excel, 0, list_cc) = 0 Then id_envio_repetido = 0

                        ' Both sends go out, and a failure of either (type 2 or 4) leaves 0 here.
                        If id_envio_repetido = 0 Then
                            ' On mail failure, a blank authorization row is written and the
                            ' handler exits before cambiar_estado_solicitud runs, so the request
                            ' keeps its previous state.
                            logUI.Aviso("No se ha podido enviar la comunicación por email, puede haber un problema de servidor de correo, pongase en contacto con el departamento de desarrollo. Proceso cancelado")

                            Dim id_autorizacion_solicitud As String = consultas.consulta_string("SELECT id_autorizacion_solicitud_altabaja FROM cptcn_altasbajas_solicitud_autorizacion WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "id_autorizacion_solicitud_altabaja")
                            Dim dt_autorizacion As New DataTable()
                            dt_autorizacion.Columns.Add("codigo_direccion")
                            dt_autorizacion.Columns.Add("ok_direccion")
                            dt_autorizacion.Columns.Add("f_modificar")
                            dt_autorizacion.Columns.Add("gestor_central")
                            dt_autorizacion.Columns.Add("e_crear")
                            dt_autorizacion.Columns.Add("f_crear")
                            dt_autorizacion.Rows.Add("", "", "", "", _auth_id, Now())
                            ' update_insert_select_tabla is given the key of the current
                            ' authorization row, and its result replaces
                            ' id_autorizacion_solicitud.
                            id_autorizacion_solicitud = consultas.update_insert_select_tabla(dt_autorizacion, "cptcn_altasbajas_solicitud_autorizacion", "id_autorizacion_solicitud_altabaja", id_autorizacion_solicitud)

                            Exit Sub
                        End If
                    End If

                    ' According to the comment below, state 4 means authorized by the delegation
                    ' and pending authorization by management. Codes 1001 and 2002 also reach this
                    ' point without any mail being sent.
                    Dim id_tipodeestado As Integer = 4
                    Dim id_estado_solicitud_altabaja As Integer = cambiar_estado_solicitud(id_tipodeestado)
                    'ESTADO A AUTORIZADA por la delegacion y pendiente de autorizacion de direccion
                    tb_estado.Tag = id_tipodeestado
                    tb_estado.Text = consultas.texto_estado(id_tipodeestado)

                    Dim bs_solicitud As New BindingSource()
                    ' The grid is rebound to a new BindingSource so that it shows the state just
                    ' written.
                    bs_solicitud.DataSource = actualizar_solicitud_alta(_auth_id)
                    dtg_solicitudes.DataSource = bs_solicitud

                    logUI.Ok("Enhorabuena, su solicitud de nuevas altas se ha tramitado con éxito.")


                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Checks the code typed into tb_codigo_autorizacion against codigo_direccion, which is stored
    ''' on the live authorization row for the request. A match moves the request to state 5 and
    ''' mails the delegation. A mismatch sends the request back either to the delegation or to
    ''' central editing, and then opens a new revision.
    ''' </summary>
    Private Sub bt_codigo_autorizacion_Click(sender As Object, e As EventArgs) Handles bt_codigo_autorizacion.Click
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim enviar_email As New Enviar_email(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)

        Dim id_solicitud_altabaja As Integer = Integer.Parse(tb_codigo.Tag)
        Dim codigo_pedido As String = tb_codigo_autorizacion.Text

        Dim id_centro_cotizacion As Integer = Integer.Parse(consultas.consulta_string("SELECT id_centro_cotizacion FROM cptcn_altasbajas_solicitud WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "id_centro_cotizacion"))
        ' Both this lookup and the next one read only the row with f_eliminar IS NULL, so they
        ' depend on there being at most one live authorization row per request.
        Dim id_autorizacion_solicitud As String = consultas.consulta_string("SELECT id_autorizacion_solicitud_altabaja FROM cptcn_altasbajas_solicitud_autorizacion WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "id_autorizacion_solicitud_altabaja")
        Dim codigo_autorizacion As String = consultas.consulta_string("SELECT codigo_direccion FROM cptcn_altasbajas_solicitud_autorizacion WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "codigo_direccion")


        ' The spreadsheet is rebuilt here, before the comparison, so that the success mail of type
        ' 3 can attach the current data.
        Dim ruta_excel As String = crear_fichero(id_solicitud_altabaja, id_centro_cotizacion)
        If ruta_excel.Contains("Error") Then
            logUI.Aviso("No se ha generado correctamente el archivo. Proceso cancelado")
        Else

            Dim res As Integer

            ' This is an exact string comparison; the code is stored with its leading zeros, as the
            ' mails carry it ("0042").
            If codigo_pedido = codigo_autorizacion Then 'SI autorizado

                'Actualizamos el estado de la delegacion, porque esta atorizado
                res = consultas.ejecutar_update("UPDATE cptcn_altasbajas_solicitud_autorizacion SET f_ok_autorizacion = Now(), ok_direccion = '1' WHERE id_autorizacion_solicitud_altabaja = " & id_autorizacion_solicitud)

                'Envio el email a delegacion para que tramite las altas
                Dim id_envio_repetido As Long = enviar_email.enviar(3, -1, id_solicitud_altabaja, -1, ruta_excel, 0, list_cc)
                ' If the mail fails, the update below restores the row's eliminar and vb fields
                ' and the handler exits before any state change.
                If id_envio_repetido = 0 Then
                    logUI.ErrorLog("No se ha podido enviar la comunicación por email, puede haber un problema de servidor de correo, pongase en contacto con el departamento de desarrollo. Proceso cancelado")

                    res = consultas.ejecutar_update("UPDATE cptcn_altasbajas_solicitud_autorizacion SET e_eliminar = Null, f_eliminar = Null, f_ok_vb = Null, ok_vb = '0' WHERE id_autorizacion_solicitud_altabaja = " & id_autorizacion_solicitud)
                    Exit Sub
                End If

                ' State 5 is written only after the update and the mail have both succeeded.
                Dim id_tipodeestado As Integer = 5
                Dim id_estado_solicitud_altabaja As Integer = cambiar_estado_solicitud(id_tipodeestado)
                tb_estado.Tag = id_tipodeestado
                tb_estado.Text = consultas.texto_estado(id_tipodeestado)

                Dim bs_solicitud As New BindingSource()
                bs_solicitud.DataSource = actualizar_solicitud_alta(_auth_id)
                dtg_solicitudes.DataSource = bs_solicitud

                logUI.Ok("Enhorabuena, su solicitud de nuevas altas se ha tramitado con éxito.")

            Else ' No autorizado

                ' Answering Yes keeps state 1 and cancels the authorization. Answering No switches
                ' to state 3 and opens a new authorization row so that the request can be asked
                ' for again.
                Dim id_tipodeestado_new As Integer = 1

                If MsgBox("Para enviar la solicitud a la delegacion de origen pulse SI, para modificar la solicitud desde central pulse NO", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    'Creamos nueva autorizacion porque se va a modificar la solicitud y se vuelve a solicitar
                    id_tipodeestado_new = 3

                    ' The id is read again because it decides which row update_insert_select_tabla
                    ' receives as the existing key.
                    id_autorizacion_solicitud = consultas.consulta_string("SELECT id_autorizacion_solicitud_altabaja FROM cptcn_altasbajas_solicitud_autorizacion WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "id_autorizacion_solicitud_altabaja")

                    Dim dt_autorizacion As New DataTable()
                    dt_autorizacion.Columns.Add("codigo_direccion")
                    dt_autorizacion.Columns.Add("ok_direccion")
                    dt_autorizacion.Columns.Add("f_modificar")
                    dt_autorizacion.Columns.Add("gestor_central")
                    dt_autorizacion.Columns.Add("e_crear")
                    dt_autorizacion.Columns.Add("f_crear")
                    dt_autorizacion.Rows.Add("", "", "", "", _auth_id, Now())
                    id_autorizacion_solicitud = consultas.update_insert_select_tabla(dt_autorizacion, "cptcn_altasbajas_solicitud_autorizacion", "id_autorizacion_solicitud_altabaja", id_autorizacion_solicitud)

                Else

                    'Se anula la autorizacion y no se vuelve a solicitar
                    res = consultas.ejecutar_update("UPDATE cptcn_altasbajas_solicitud_autorizacion SET e_eliminar = " & _auth_id & ", f_eliminar = Now(), f_ok_autorizacion = Now(), ok_direccion = '0' WHERE id_autorizacion_solicitud_altabaja = " & id_autorizacion_solicitud)

                End If

                ' Both answers end here: the chosen state is recorded, the grid is refreshed, and
                ' a revision is created. With Yes, the authorization row now has f_eliminar set,
                ' so later lookups filtered on f_eliminar IS NULL no longer see it.
                Dim id_estado_solicitud_altabaja As Integer = cambiar_estado_solicitud(id_tipodeestado_new)
                tb_estado.Tag = id_tipodeestado_new
                tb_estado.Text = consultas.texto_estado(id_tipodeestado_new)


                Dim bs_solicitud As New BindingSource()
                bs_solicitud.DataSource = actualizar_solicitud_alta(_auth_id)
                dtg_solicitudes.DataSource = bs_solicitud

                ' crear_revision also rewrites tb_codigo.Text with the new revision suffix.
                Dim revision_aux As Integer = crear_revision(id_solicitud_altabaja)

                logUI.ErrorLog("Lo siento, su solicitud de nuevas altas no es correcta, se ha generado una revisión. Proceda a modificar los datos y vuelva a tramitarla.")

            End If
        End If

    End Sub

    ''' <summary>
    ''' Closes the workflow after the Gestoría reply. Yes stores state 6 (tramitada). No writes a
    ''' new authorization row, sets state 3 (Revision) and opens a revision. The solicitudes grid is
    ''' rebound in both cases.
    ''' </summary>
    Private Sub bt_solicitud_tramitada_Click(sender As Object, e As EventArgs) Handles bt_solicitud_tramitada.Click
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim id_tipodeestado As Integer
        Dim id_estado_solicitud_altabaja As Integer
        Dim id_solicitud_altabaja As Integer = Integer.Parse(tb_codigo.Tag)

        If MsgBox("La Gestoría, ¿ha tramitado correctamente la solicitud?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' ESTADO I tramitada

            id_tipodeestado = 6
            id_estado_solicitud_altabaja = cambiar_estado_solicitud(id_tipodeestado)
            tb_estado.Tag = id_tipodeestado
            tb_estado.Text = consultas.texto_estado(id_tipodeestado)

            logUI.Ok("Enhorabuena, su solicitud de nuevas altas se archiva como tramitada.")

        Else

            ' This authorization row has no gestor_central column, unlike the rows written in the
            ' other two handlers.
            Dim id_autorizacion_solicitud As String = consultas.consulta_string("SELECT id_autorizacion_solicitud_altabaja FROM cptcn_altasbajas_solicitud_autorizacion WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "id_autorizacion_solicitud_altabaja")
            Dim dt_autorizacion As New DataTable()

            dt_autorizacion.Columns.Add("codigo_direccion")
            dt_autorizacion.Columns.Add("ok_direccion")
            dt_autorizacion.Columns.Add("f_modificar")
            dt_autorizacion.Columns.Add("e_crear")
            dt_autorizacion.Columns.Add("f_crear")
            dt_autorizacion.Rows.Add("", "", "", _auth_id, Now())
            id_autorizacion_solicitud = consultas.update_insert_select_tabla(dt_autorizacion, "cptcn_altasbajas_solicitud_autorizacion", "id_autorizacion_solicitud_altabaja", id_autorizacion_solicitud)

            'Cambiamos estado 3 Revision
            id_tipodeestado = 3
            id_estado_solicitud_altabaja = cambiar_estado_solicitud(id_tipodeestado)
            tb_estado.Tag = id_tipodeestado
            tb_estado.Text = consultas.texto_estado(id_tipodeestado)

            Dim revision_aux = crear_revision(id_solicitud_altabaja)

            logUI.Aviso("Lo siento, su solicitud de nuevas altas no es correcta, se ha generado una revisión. Proceda a modificar los datos y vuelva a tramitarla.")

        End If

        Dim bs_solicitud As New BindingSource()
        bs_solicitud.DataSource = actualizar_solicitud_alta(_auth_id)
        dtg_solicitudes.DataSource = bs_solicitud

    End Sub

    'Parametros de tipo detado para cambiar el estado
    Public Function cambiar_estado_solicitud(id_tipodeestado As Integer) As Integer
        ' Writes the given state for the request whose id is in tb_codigo.Tag, not for a
        ' parameter, so the Tag must already hold the right id. The current live state row id is
        ' passed as the existing key, and the id returned is parsed to Integer, which throws if it
        ' is not numeric.
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim id_solicitud_altabaja As Integer = Integer.Parse(tb_codigo.Tag)
        Dim id_estado_solicitud_altabaja As String = consultas.consulta_string("SELECT id_estado_solicitud_altabaja FROM cptcn_altasbajas_solicitud_estados WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "id_estado_solicitud_altabaja")

        Dim dt_estado As New DataTable()
        dt_estado.Columns.Add("id_solicitud_altabaja")
        dt_estado.Columns.Add("id_tipodeestado")
        dt_estado.Columns.Add("e_crear")
        dt_estado.Columns.Add("f_crear")
        dt_estado.Rows.Add(id_solicitud_altabaja, id_tipodeestado, _auth_id, Now())
        id_estado_solicitud_altabaja = consultas.update_insert_select_tabla(dt_estado, "cptcn_altasbajas_solicitud_estados", "id_estado_solicitud_altabaja", id_estado_solicitud_altabaja)

        Return Integer.Parse(id_estado_solicitud_altabaja)

    End Function

    ''' <summary>
    ''' Raises the revision number of a request by one and shows it in tb_codigo. It returns the id
    ''' of the revision row. For example, with revision "2" stored for request 42, a row with
    ''' revision 3 is written and the text becomes "00042-" plus the current year plus " Rev 3".
    ''' </summary>
    Public Function crear_revision(id_solicitud_altabaja As Integer) As Integer
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim id_solicitud_altabaja_revision As String = consultas.consulta_string("SELECT id_revision_solicitud_altabaja as revision FROM cptcn_altasbajas_solicitud_revisiones WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "revision")

        Dim revision As String = consultas.consulta_string("SELECT revision FROM cptcn_altasbajas_solicitud_revisiones WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "revision")
        ' An empty result is turned into "-1", so the first revision written is 0.
        If IsDBNull(revision) Or revision = "" Then
            revision = "-1" 'Primera revision a 0
        End If

        Dim dt_revision As New DataTable()
        dt_revision.Columns.Add("id_solicitud_altabaja")
        dt_revision.Columns.Add("revision")
        dt_revision.Columns.Add("e_crear")
        dt_revision.Columns.Add("f_crear")
        dt_revision.Rows.Add(id_solicitud_altabaja, CInt(revision) + 1, _auth_id, Now())
        ' If there is no live revision row, a plain insert is used. Otherwise the existing key is
        ' passed to update_insert_select_tabla.
        If IsDBNull(id_solicitud_altabaja_revision) Or id_solicitud_altabaja_revision = "" Then
            id_solicitud_altabaja_revision = consultas.insert_tabla(dt_revision, "cptcn_altasbajas_solicitud_revisiones")
        Else
            id_solicitud_altabaja_revision = consultas.update_insert_select_tabla(dt_revision, "cptcn_altasbajas_solicitud_revisiones", "id_revision_solicitud_altabaja", id_solicitud_altabaja_revision)
        End If

        ' With Option Strict off, revision + 1 is an arithmetic addition, done before the &
        ' concatenation, so "-1" gives 0.
        tb_codigo.Text = Format(id_solicitud_altabaja, "00000") & "-" & Year(Now()) & " Rev " & revision + 1
        tb_codigo.Tag = id_solicitud_altabaja

        Return Integer.Parse(id_solicitud_altabaja_revision)

    End Function

    ''' <summary>
    ''' Returns the code as a string, or "0" when the id is below 1 or an exception occurs. With
    ''' codigo 0, a new authorization row is inserted holding codigo_vb and the current revision id.
    ''' With codigo 1, codigo_direccion is updated on the live row that has ok_vb '1' and an empty
    ''' f_modificar. Any other value writes nothing but still returns the code.
    ''' </summary>
    Public Function solicitar_codigo_autorizacion(codigo As Integer, cod_autorizados As Integer, id_solicitud_altabaja As Integer) As String
        'cod_autorizados es un -1 o el codigo de autorizacion cuando existan mas de 500 altas / 2 bajas

        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        If Not IsNumeric(id_solicitud_altabaja) Or id_solicitud_altabaja < 1 Then
            logUI.Aviso("No se puede generar codigo de autorización. Proceso cancelado")
            Return 0
        End If

        Try
            Dim id_solicitud_altabaja_revision As String = consultas.consulta_string("SELECT id_revision_solicitud_altabaja as revision FROM cptcn_altasbajas_solicitud_revisiones WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "revision")

            Randomize()
            Dim bytes_aleatorios(3) As Byte
            ' Four bytes from the cryptographic generator are read as an unsigned 32-bit integer.
            Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
                rng.GetBytes(bytes_aleatorios)
            End Using
            ' Modulo 9999 gives a value from 0 to 9998, padded to four digits. For example, 123456
            ' Mod 9999 = 3468, which gives "3468", and 7 gives "0007".
            Dim cod_autorizacion As String = Format(CInt(BitConverter.ToUInt32(bytes_aleatorios, 0) Mod 9999UI), "0000")

            ' The handler that asks for approval sends no mail for 1001 or 2002, so a random draw
            ' of either value is moved by 753, to 1754 or 2755.
            If cod_autorizacion = 1001 Or cod_autorizacion = 2002 Then
                cod_autorizacion = cod_autorizacion + 753
            End If
            ' A caller-supplied code other than -1 replaces the random one. As an Integer, it is
            ' stored without the four-digit padding.
            If Not cod_autorizados = -1 Then
                cod_autorizacion = cod_autorizados
            End If

            Dim dt_autorizacion As New DataTable()

            Dim id_autorizacion_solicitud As String
            If codigo = 0 Then 'no existe codigo_vb

                dt_autorizacion.Columns.Add("id_solicitud_altabaja")
                dt_autorizacion.Columns.Add("administrativa")
                dt_autorizacion.Columns.Add("codigo_vb")
                dt_autorizacion.Columns.Add("id_revision_solicitud_altabaja")
                dt_autorizacion.Columns.Add("e_crear")
                dt_autorizacion.Columns.Add("f_crear")
                dt_autorizacion.Rows.Add(id_solicitud_altabaja, _auth_id, cod_autorizacion, id_solicitud_altabaja_revision, _auth_id, Now())
                id_autorizacion_solicitud = consultas.insert_tabla(dt_autorizacion, "cptcn_altasbajas_solicitud_autorizacion")

            ElseIf codigo = 1 Then 'Se solicita nuevo codigo y ya existe

                id_autorizacion_solicitud = consultas.consulta_string("SELECT id_autorizacion_solicitud_altabaja FROM cptcn_altasbajas_solicitud_autorizacion WHERE ok_vb = '1' AND f_eliminar IS NULL AND f_modificar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "id_autorizacion_solicitud_altabaja")

                ' If no row matches, nothing is updated, but the code is still returned to the
                ' caller.
                If id_autorizacion_solicitud <> "" Then

                    Dim res As Integer = consultas.ejecutar_update("UPDATE cptcn_altasbajas_solicitud_autorizacion SET f_modificar = Now(), gestor_central = " & _auth_id & ", codigo_direccion = '" & cod_autorizacion & "' WHERE id_autorizacion_solicitud_altabaja = " & id_autorizacion_solicitud)
                End If

            End If

            Return cod_autorizacion

        Catch ex As Exception
            logUI.ErrorLog("Excepcion: " & ex.Message)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Builds the spreadsheet file name from the contribution centre and the registration date,
    ''' then hands the work to excel_altas. Its return value is passed through unchanged, so it is
    ''' either a path or an "Error - " text.
    ''' </summary>
    Public Function crear_fichero(id_solicitud_altabaja As Integer, id_centro_cotizacion As Integer) As String
        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim codigo_delegacion As String = consultas.consulta_string("SELECT d.cod_delegacion_asuntos FROM delegaciones as d LEFT JOIN cuentas_cotizacion as cct on cct.id_delegacion=d.id_delegacion 
LEFT JOIN centros_cotizacion as cc on cc.id_cuenta_cotizacion=cct.id_cuenta_cotizacion WHERE cc.id_centro_cotizacion = " & id_centro_cotizacion, "cod_delegacion_asuntos")
        Dim centro_cotizacion As String = consultas.consulta_string("SELECT centro_cotizacion FROM centros_cotizacion WHERE id_centro_cotizacion = " & id_centro_cotizacion, "centro_cotizacion")
        Dim fecha_alta As String = ""

        Dim dt As New DataTable()
        dt = consultas.consulta_datatable("SELECT DISTINCT f_alta_baja FROM cptcn_altasbajas_solicitud_datos WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja)

        ' If the request's employees have more than one distinct registration date, the name uses
        ' "VARIOS" instead of a date.
        If dt.Rows.Count > 1 Then
            fecha_alta = "VARIOS"
        Else
            ' A single value such as "dd/mm/yyyy hh:mm:ss" becomes "dd-mm-yyyy": the slashes are
            ' replaced and only the part before the first space is kept.
            fecha_alta = dt.Rows(0)("f_alta_baja").ToString().Replace("/", "-").Split(" ")(0)
        End If

        ' Dots in the centre are turned into commas, so the only dot in the final file name is the
        ' one before the extension. For centre "12.3", date VARIOS and request 42, this gives "A_
        ' 12,3_ VARIOS_42".
        Dim nombre_archivo As String = "A_ " & centro_cotizacion.Replace(".", ",") & "_ " & fecha_alta & "_" & id_solicitud_altabaja
        Dim ruta_combinada As String = excel_altas(id_solicitud_altabaja, nombre_archivo)

        Return ruta_combinada

    End Function

    ''' <summary>
    ''' Queries the request's employee rows, writes them to an .xlsx file in _ruta_alta through
    ''' ArchivosExcel, and returns the full path. On any exception, it logs the query and the
    ''' message to cptcn_log and returns "Error - " followed by the message.
    ''' </summary>
    Public Function excel_altas(id_solicitud_altabaja As Integer, nombre_archivo As String) As String

        Dim consultas As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim ruta_combinada As String = ""
        Dim Sql_reporte As String = ""

        Try

            ' For each field, the value entered on the request row is used, and the employees
            ' master table is used only when that value is null. The categoria column is split
            ' around the first 'ª': the text up to that character becomes categoria, and the text
            ' up to " (" becomes oficio.
            Sql_reporte = "SELECT DISTINCT d.id_dato_solicitud_altabaja, r.revision as Rev, d.cod_empleado, if(ISNULL(d.nombre), 
UPPER(CONCAT(e.apellidos, ', ', e.nombre)), d.nombre) as nombre_completo, if(ISNULL(d.nif), e.dni_sf, d.nif) as nif, if(ISNULL(d.naf), e.num_seg_soc, d.naf) as naf, if(ISNULL(DATE_FORMAT(d.f_nacimiento, '%d-%m-%Y')), 
DATE_FORMAT(e.f_nacimiento, '%d-%m-%Y'), DATE_FORMAT(d.f_nacimiento, '%d-%m-%Y')) as f_nacimiento, DATE_FORMAT(d.f_alta_baja, '%d-%m-%Y') as f_alta_baja, 
UPPER(IF(d.categoria LIKE '%ª%', TRIM(SUBSTR(d.categoria, 1, INSTR(d.categoria,'ª'))), d.categoria)) as categoria, 
UPPER(IF(d.categoria LIKE '%ª%', TRIM(SUBSTR(d.categoria, INSTR(d.categoria,'ª') + 1, INSTR(d.categoria,' (') - INSTR(d.categoria,'ª') )), d.categoria)) as oficio, 
d.grupo_cotizacion, d.tipo_contrato, d.duracion, d.condiciones, d.observaciones FROM cptcn_altasbajas_solicitud_datos as d 
LEFT JOIN cptcn_altasbajas_solicitud_revisiones as r on r.id_revision_solicitud_altabaja=d.id_revision_solicitud_altabaja
LEFT JOIN empleados as e on e.cod_empleado=d.cod_empleado
WHERE d.f_eliminar IS NULL AND d.id_solicitud_altabaja = " & id_solicitud_altabaja & " ORDER BY d.cod_empleado DESC, d.f_alta_baja ASC"

            Dim dt_partes As New DataTable()
            dt_partes = consultas.consulta_datatable(Sql_reporte)

            Dim ds_partes As New DataSet
            ds_partes.Tables.Add(dt_partes)

            ' This second lookup throws inside the Try block if the request has no live row, and
            ' in that case the error path below handles it.
            Dim id_centro_cotizacion As Integer = Integer.Parse(consultas.consulta_string("SELECT id_centro_cotizacion FROM cptcn_altasbajas_solicitud WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id_solicitud_altabaja, "id_centro_cotizacion"))
            Dim cuenta_cotizacion As String = consultas.consulta_string("SELECT cc.id_centro_cotizacion, cc.centro_cotizacion, ccc.num_cuenta_cotizacion FROM centros_cotizacion as cc 
LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE id_centro_cotizacion = " & id_centro_cotizacion, "num_cuenta_cotizacion")

            'crear el directorio de salida
            Dim ExisteDirectorio As Boolean = Directory.Exists(_ruta_alta)
            ' The output folder is created when it is missing, so the first export does not fail
            ' because the directory does not exist.
            If Not ExisteDirectorio Then Directory.CreateDirectory(_ruta_alta)

            ' The header values are handed to ArchivosExcel by key: delegacion, ccc and
            ' id_centro_cotizacion.
            Dim hashtable As New Hashtable
            hashtable.Add("delegacion", tb_centro_cotizacion.Text)
            hashtable.Add("ccc", cuenta_cotizacion)
            hashtable.Add("id_centro_cotizacion", id_centro_cotizacion)

            Dim archivos_excel As New ArchivosExcel(id_asunto_, _auth_id, id_cliente_)
            archivos_excel.excel_altas(_ruta_alta, nombre_archivo, ds_partes, hashtable)

            ' The path is joined by plain concatenation, so _ruta_alta must already end with a
            ' directory separator.
            ruta_combinada = _ruta_alta & nombre_archivo & ".xlsx"

        Catch ex As Exception
            logUI.ErrorLog("Excepcion: " & ex.Message)
            ' Single quotes in the SQL and in the message are replaced by double quotes so that
            ' they do not close the string literals of this INSERT.
            Dim res As Integer = consultas.ejecutar_insert("INSERT INTO cptcn_log (descripcion, ex, e_crear, f_crear) VALUES ('" & Sql_reporte.Replace("'", """") & "', '" & ex.Message.Replace("'", """") & "', " & _auth_id & ", Now())")

            ruta_combinada = "Error - " & ex.Message
        End Try

        Return ruta_combinada

    End Function

    Private Sub tb_codigo_vb_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tb_codigo_vb.KeyPress
        ' Any key that is not a digit is rejected, and input stops once four characters are
        ' present, which matches the four-digit codes.
        If Not IsNumeric(e.KeyChar) Or sender.TextLength > 3 Then
            e.Handled = True
        End If
    End Sub


    Private Sub tb_codigo_autorizacion_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tb_codigo_autorizacion.KeyPress
        ' The same rule applies to the authorization code: digits only and at most four
        ' characters, matching the format compared in bt_codigo_autorizacion_Click.
        If Not IsNumeric(e.KeyChar) Or sender.TextLength > 3 Then
            e.Handled = True
        End If
    End Sub

End Class
