' Handles the alta request form: the Load handler wires three search boxes (employees,
' contribution centres, posts) to separate Empleado objects built from ConsultasCaptador query
' results, checks the "Gestor Central" permission, fills the requester's name and delegation,
' binds the request grid and starts a 30-second timer. Selections in the boxes have the form "text
' (id)", and id_dato reads the id back. gestionar_por_gestor_central and the checkbox handler
' share one rule: an open row (f_fin IS NULL) in cptcn_altasbajas_tramitar_gestor_central makes
' gestionar_por_gestor_central return False. actualizar_solicitud_alta and
' actualizar_empleados_alta rebuild the DataTables bound to the two grids.
Imports SeleccionPersonal.ConsultasCaptador
Imports System.IO
Partial Public Class Alta
    Inherits System.Windows.Forms.Form

    Private Sub Alta_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        BackgroundWorker_empleados.RunWorkerAsync()

        ' One ConsultasCaptador serves every query in Load.
        Dim cb = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        ' The CTE lists each employee's contract rows with ult_alta, the latest f_alta per
        ' employee. The outer GROUP BY on id and ult_alta leaves one row per employee. id is the
        ' code padded to six digits, so 42 becomes 000042. cod is "SURNAME, NAME" in upper case.
        ' The LEFT JOIN keeps employees with no contract.
        Dim consulta_todos_empleados As String = "WITH datos as (SELECT LPAD(e.cod_empleado, 6, '0') as id, e.cod_RRHH, UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS 
cod, hc.id_historico_contrato AS id_historico_contrato, hc.f_alta AS f_alta, hc.f_baja AS f_baja,	MAX(hc.f_alta) over w as ult_alta FROM empleados AS e 
LEFT JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado GROUP BY e.cod_empleado, hc.id_historico_contrato 
window w as (PARTITION BY e.cod_empleado ORDER BY hc.f_alta DESC)) SELECT d.* FROM datos as d GROUP BY d.id, d.ult_alta"
        todos_datos = cb.consulta_lista_string(consulta_todos_empleados)
        Dim empleados = New Empleado(id_asunto_, _auth_id, todos_datos)
        ' The text box and its list box share one Empleado instance, so they work on the same
        ' loaded list. Click and GotFocus both go to input_Click.
        AddHandler tb_buscar_empleado.TextChanged, AddressOf empleados.tb_TextChanged
        AddHandler tb_buscar_empleado.Click, AddressOf empleados.input_Click
        AddHandler tb_buscar_empleado.GotFocus, AddressOf empleados.input_Click
        AddHandler lbx_buscar_empleado.KeyUp, AddressOf empleados.lista_autocomplete_KeyUp

        ' The variable name is reused for a centre query. Only centres with cod_empresa = 100 are
        ' offered.
        consulta_todos_empleados = "SELECT id_centro_cotizacion as id, centro_cotizacion as cod FROM centros_cotizacion WHERE cod_empresa = 100"
        todos_datos = cb.consulta_lista_string(consulta_todos_empleados)
        Dim cc = New Empleado(id_asunto_, _auth_id, todos_datos)
        AddHandler tb_centro_cotizacion.TextChanged, AddressOf cc.tb_TextChanged
        AddHandler tb_centro_cotizacion.Click, AddressOf cc.input_Click
        ' A second TextChanged handler is added after cc.tb_TextChanged, and handlers run in the
        ' order they were added. datos_centros_cotizacion fills the account number and the hidden
        ' centre id once a parenthesised choice is in the box.
        AddHandler tb_centro_cotizacion.TextChanged, AddressOf datos_centros_cotizacion
        AddHandler lbx_centro_cotizacion.KeyUp, AddressOf cc.lista_autocomplete_KeyUp

        ' IFNULL turns missing parts into empty strings, and CONCAT_WS keeps the separators for
        ' empty strings although it would drop NULLs. With rama NULL, especialidad E and grupo G,
        ' cod reads "puesto {, E, G}". The id is padded to three digits.
        consulta_todos_empleados = "SELECT LPAD(e.id_puesto, 3, '0') as id, CONCAT(e.puesto, ' {', CONCAT_WS(', ', IFNULL(e.rama,''), IFNULL(e.especialidad,''), IFNULL(e.grupo_categoria,'')), '}') as cod FROM excel_puestos_solvirel as e ORDER BY cod"
        todos_puestos = cb.consulta_lista_string(consulta_todos_empleados)
        Dim puestos = New Empleado(id_asunto_, _auth_id, todos_puestos)
        AddHandler tb_puestos.TextChanged, AddressOf puestos.tb_TextChanged
        AddHandler tb_puestos.MouseMove, AddressOf tb_puestos_TextChanged
        AddHandler tb_puestos.Click, AddressOf puestos.input_Click
        AddHandler lbx_puestos.KeyUp, AddressOf puestos.lista_autocomplete_KeyUp

        Dim funcionalidad = "Gestor Central"

        Dim panel = New Panel_Inicio
        ' Permissions are read again on each load and kept in _permisos_cptcn, which
        ' actualizar_solicitud_alta also refreshes.
        _permisos_cptcn = panel.recuperar_permisos_cptcn(_auth_id)

        ' Users without the "Gestor Central" permission lose the group box and the code button.
        ' The routing check below runs only for users who have it.
        If Not _permisos_cptcn.Contains(funcionalidad) Then
            gb_gestor_central.Visible = False
            bt_ver_codigo.Visible = False
        Else
            ' False here means an open row exists, so requests currently skip the central manager.
            Dim gc = gestionar_por_gestor_central()
            If Not gc Then
                Dim quiere_gc = MsgBox("Está seleccionado no pasar por gestor central. ¿Quiere activar de nuevo el paso por gestor central?",
                                       MsgBoxStyle.YesNo)
                If quiere_gc = MsgBoxResult.Yes Then
                    ' The open row's id is converted to Integer. The UPDATE stamps f_fin and
                    ' e_fin, which closes the row, so gestionar_por_gestor_central returns True
                    ' again.
                    Dim id_gestor_central As Integer = cb.consulta_string("SELECT id_tramitar FROM cptcn_altasbajas_tramitar_gestor_central WHERE f_fin IS NULL", "id_tramitar")
                    id_gestor_central = cb.ejecutar_update("UPDATE cptcn_altasbajas_tramitar_gestor_central SET f_fin = Now(), e_fin = " & _auth_id & " WHERE id_tramitar = " & id_gestor_central)
                End If
            End If
        End If

        ' Shows the logged-in user's name in the same "SURNAME, NAME" upper-case form used by the
        ' search lists.
        tb_empleado.Text = cb.consulta_string("SELECT  UPPER(CONCAT(apellidos, ', ', nombre)) AS nombre_completo FROM empleados WHERE cod_empleado = " & _auth_id, "nombre_completo")
        tb_delegacion.Text = delegacion_empleado(_auth_id, "delegacion")

        Dim bs = New BindingSource
        ' Binding through a BindingSource lets later code swap in a fresh DataTable the same way.
        bs.DataSource = actualizar_solicitud_alta(_auth_id)
        dtg_solicitudes.DataSource = bs
        formato_dtg(1, Me.dtg_solicitudes)
        formato_dtg(2, dtg_empleados)

        ' 30000 ms gives a 30-second interval.
        tmr_actualizar_altas.Interval = 30000
        tmr_actualizar_altas.Enabled = True

        tmr_actualizar_altas.Start()

        Dim gb_adjuntos = New GroupBox
        gb_adjuntos = Me.groupbox_adjuntos()
        ' The attachments box goes into column 3, row 1 of the layout and spans five columns.
        Me.tlp_altas.Controls.Add(gb_adjuntos, 3, 1)
        Me.tlp_altas.SetColumnSpan(gb_adjuntos, 5)

        dtp_f_alta.Format = DateTimePickerFormat.Custom
        ' The quoted space as CustomFormat makes the picker look empty until a date is chosen.
        ' limpiar_datos_empleados puts this blank look back.
        dtp_f_alta.CustomFormat = "' '"

        dtp_fin_contrato.Format = DateTimePickerFormat.Custom
        dtp_fin_contrato.CustomFormat = "' '"

        ' The returned path ends in a backslash, so file names can be appended to _ruta_alta
        ' directly.
        _ruta_alta = crear_directorio("C:\Solvirel_SeleccionPersonal\Altas")

        dtg_solicitudes.Focus()

        AddHandler tb_tc.LostFocus, AddressOf tb_tc_cambio_jornada
        AddHandler bt_urgente.Click,
            Sub(boton As Object, args As EventArgs)
                ' A Click raised by keyboard or PerformClick may not carry MouseEventArgs. In that
                ' case a single left click at 0,0 is built, so seleccionar_boton always receives
                ' MouseEventArgs.
                seleccionar_boton(DirectCast(boton, Button), If(TryCast(args, MouseEventArgs), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
            End Sub
    End Sub
    ''' <summary>
    ''' Creates the folder, with any missing parents, only when it does not exist. It then returns
    ''' the path with "\" appended, e.g. "C:\X" becomes "C:\X\".
    ''' </summary>
    Private Function crear_directorio(ByVal ruta As String) As String
        If Not Directory.Exists(ruta) Then
            Directory.CreateDirectory(ruta)
        End If
        Return ruta & "\"
    End Function

    Public Function delegacion_empleado(cod_empleado As Integer, campo As String) As String
        Dim cb = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim consulta As String = "SET @cod_empleado:=" & cod_empleado & ";
WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
		cc as (SELECT hc.cod_empleado, ccc.id_delegacion FROM historico_contratos as hc LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion 
					LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 
					WHERE hc2.cod_empleado = hc.cod_empleado)),
		hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 
INNER JOIN (SELECT max(f_alta) as ult_alta, cod_empleado FROM historico_contratos GROUP BY cod_empleado) as a on a.cod_empleado=hc.cod_empleado and a.ult_alta=hc.f_alta)
SELECT DISTINCT e.cod_empleado, 
IFNULL(d_jr.delegacion, IFNULL(d_dom.delegacion, IFNULL(d_g.delegacion, d_cc.delegacion))) as delegacion, 
IFNULL(d_jr.id_delegacion, IFNULL(d_dom.id_delegacion, IFNULL(d_g.id_delegacion, d_cc.id_delegacion))) as id_delegacion, 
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
SELECT DISTINCT 
e.cod_empleado as codigo,
jr.id_delegacion,
UCASE(jr.delegacion) as delegacion 
FROM empleados as e 
LEFT JOIN jr on jr.cod_empleado=e.cod_empleado 
INNER JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado AND (now() >= hc.f_alta AND (now() <= hc.f_baja OR hc.f_baja IS NULL)) 
INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa=100 WHERE e.cod_empleado = @cod_empleado"

        ' consulta_string reads the column named by campo, and the value is returned as it comes.
        Dim campo_delagacion As String = cb.consulta_string(consulta, campo)
        Return campo_delagacion
    End Function

    Private Sub Cargar_empleados_worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker_empleados.DoWork
    End Sub

    ''' <summary>
    ''' Runs on every keystroke in the centre box but acts only when the text holds both "(" and
    ''' ")", i.e. a chosen "name (id)" entry.
    ''' </summary>
    Public Sub datos_centros_cotizacion(sender As Object, e As EventArgs)
        Dim cnn_sfid As New TextBox
        cnn_sfid = DirectCast(sender, TextBox)

        Dim cc = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        If cnn_sfid.Text.Contains("(") And cnn_sfid.Text.Contains(")") Then
            Dim id_cc = cc.id_dato(cnn_sfid.Text)
            If IsNumeric(id_cc) Then
                Dim dt_cc = cc.consulta_datatable("SELECT cc.id_centro_cotizacion, cc.centro_cotizacion, ccc.num_cuenta_cotizacion FROM centros_cotizacion as cc 
LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE id_centro_cotizacion = " & id_cc)
                ' The filter is on the primary id, so at most one row is expected. If there were
                ' more, the last one's account number would remain.
                For Each row In dt_cc.Rows
                    tb_ccc.Text = row("num_cuenta_cotizacion").ToString()
                Next
            End If
            ' The id is written even when it is not numeric. bt_nueva_solicitud_Click reads this
            ' box to decide whether a request can be created.
            tb_id_centro_cotizacion.Text = id_cc
        End If
    End Sub

    ''' <summary>
    ''' Returns True when no row has f_fin NULL. Any open row with a non-empty f_inicio makes it
    ''' return False, which this form reads as "not through the central manager".
    ''' </summary>
    Public Function gestionar_por_gestor_central() As Boolean
        Dim cb = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim gestion As Boolean = True
        Dim gc = cb.consulta_string("SELECT f_inicio FROM cptcn_altasbajas_tramitar_gestor_central WHERE f_fin IS NULL", "f_inicio")
        If gc <> "" Then
            gestion = False
        End If
        Return gestion
    End Function


    Private Sub ck_tramitar_gestor_central_CheckedChanged(sender As Object, e As EventArgs) Handles ck_tramitar_gestor_central.CheckedChanged
        Dim cb = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim ck_tramitar As New CheckBox
        Dim dt_update As New DataTable
        Dim gc_update As Integer
        ck_tramitar = DirectCast(sender, CheckBox)
        Dim tramitar_gc = gestionar_por_gestor_central()

        ' Checking the box when no open row exists inserts one with the user and time as e_inicio
        ' and f_inicio. Unchecking it when a row is open closes that row. The other two
        ' combinations change nothing, so there is at most one open row.
        If ck_tramitar.Checked And tramitar_gc Then
            dt_update.Columns.Add("e_inicio")
            dt_update.Columns.Add("f_inicio")

            dt_update.Rows.Add(_auth_id, Now())
            gc_update = cb.insert_tabla(dt_update, "cptcn_altasbajas_tramitar_gestor_central")
        ElseIf Not ck_tramitar.Checked And Not tramitar_gc Then
            ' The open row's id is fetched first, because the UPDATE targets it by id_tramitar.
            gc_update = cb.consulta_string("SELECT id_tramitar FROM cptcn_altasbajas_tramitar_gestor_central WHERE f_fin IS NULL", "id_tramitar")
            gc_update = cb.ejecutar_update("UPDATE cptcn_altasbajas_tramitar_gestor_central SET f_fin = Now(), e_fin = " & _auth_id & " WHERE id_tramitar = " & gc_update)
        End If

        gc_update = 0
    End Sub


    ''' <summary>
    ''' Clears the form for a person without an employee code. NIF and the new-NAF check become
    ''' editable, and categoria_doraemon takes the same -1 used when there is no superior category.
    ''' </summary>
    Private Sub bt_empleado_sin_codigo_Click(sender As Object, e As EventArgs) Handles bt_empleado_sin_codigo.Click
        limpiar_datos_empleados()
        ck_nuevo_NAF.Enabled = True
        tb_nif.Enabled = True
        categoria_doraemon = -1
        tb_nif.Focus()
    End Sub

    Sub limpiar_datos_empleados()
        tb_codigo_empleado.ResetText()
        tb_nombre_empleado.ResetText()
        tb_nombre_empleado.Enabled = False
        ' The LostFocus handler is removed while the NIF box is cleared and added again at the
        ' end. When it was subscribed at most once before, repeated calls therefore leave exactly
        ' one subscription.
        RemoveHandler tb_nif.LostFocus, AddressOf tb_nif_LostFocus
        tb_nif.ResetText()
        tb_naf.ResetText()
        tb_naf.Enabled = False
        dtp_f_nacimiento.ResetText()
        dtp_f_nacimiento.Enabled = False
        tb_buscar_empleado.ResetText()
        tb_puestos.ResetText()
        tb_condiciones.ResetText()
        tb_observaciones.ResetText()
        tb_tc.ResetText()
        tb_gc.ResetText()

        ' ResetText alone does not blank the picker, so the custom single-space format is set
        ' again.
        dtp_f_alta.ResetText()
        dtp_f_alta.Format = DateTimePickerFormat.Custom
        dtp_f_alta.CustomFormat = "' '"
        ck_nuevo_NAF.Checked = False
        ck_subrogado.Checked = False
        ck_extranjero.Enabled = True
        ck_extranjero.Checked = False

        dtp_fin_contrato.ResetText()
        dtp_fin_contrato.Format = DateTimePickerFormat.Custom
        dtp_fin_contrato.CustomFormat = "' '"

        ' Setting Value to 0 and then ResetText clears both the number and the text shown.
        nud_dias.Value = 0
        nud_meses.Value = 0
        nud_dias.ResetText()
        nud_meses.ResetText()
        tb_duracion.ResetText()
        tb_letra_ext.ResetText()
        tb_letra_ext.Enabled = False
        AddHandler tb_nif.LostFocus, AddressOf tb_nif_LostFocus
    End Sub
    Private Sub bt_seleccionar_empleado_Click(sender As Object, e As EventArgs) Handles bt_seleccionar_empleado.Click
        ''botón que, en solicitudes abiertas, se activua para seleccionar el empleado que se va a dar de alta. Se pueden modificar los datos como el puesto y 
        ''activar el check de numero de afiliacion.
        Dim cb = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' Only a parenthesised choice from the autocomplete list is loaded. Free text takes the
        ' Else branch, which clears and locks the identity fields.
        If tb_buscar_empleado.Text.Contains("(") And tb_buscar_empleado.Text.Contains(")") Then
            ' The padded code loses its leading zeros, e.g. "000042" becomes "42". An all-zero
            ' code becomes an empty string, which fails IsNumeric, so no query runs and the table
            ' stays empty.
            Dim id_empleado As String = cb.id_dato(tb_buscar_empleado.Text).TrimStart("0"c)

            Dim dt_empleados = New DataTable
            If IsNumeric(id_empleado) Then dt_empleados = cb.consulta_datatable("SELECT LPAD(cod_empleado, 6, '0') as cod_empleado, UPPER(CONCAT(apellidos, ', ', nombre)) AS nombre_completo, dni_sf, num_seg_soc, f_nacimiento FROM empleados WHERE cod_empleado = " & id_empleado & " LIMIT 1")
            If dt_empleados.Rows.Count = 1 Then
                For Each row In dt_empleados.Rows
                    tb_codigo_empleado.Text = row("cod_empleado")
                    tb_nombre_empleado.Text = row("nombre_completo")
                    ' NIF and NAF are overwritten only when the record has a value. Otherwise
                    ' whatever the boxes held stays there, since this branch does not clear them
                    ' first.
                    If Not IsDBNull(row("dni_sf")) Then tb_nif.Text = row("dni_sf")
                    If Not IsDBNull(row("num_seg_soc")) Then tb_naf.Text = row("num_seg_soc")
                    If Not IsDBNull(row("f_nacimiento")) Then dtp_f_nacimiento.Text = row("f_nacimiento") Else dtp_f_nacimiento.ResetText()
                    tb_puestos.ResetText()
                    ' The superior category is formatted as "puesto (007)" so id_dato can read the
                    ' id back. Without a category, categoria_doraemon goes back to -1.
                    Dim puesto_solvirel As String = cb.consulta_string("SELECT concat(puesto_solvirel, ' (', LPAD(id_puesto, 3, '0'), ')') as puesto_solvirel FROM excel_empleados_categoria_superior WHERE id_empleado = " & id_empleado, "puesto_solvirel")
                    Dim categoria_candidato As Integer = -1
                    If puesto_solvirel <> "" Then
                        categoria_candidato = cb.id_dato(puesto_solvirel)
                    End If
                    categoria_doraemon = categoria_candidato
                Next
                ' The data comes from the employee record, so the identity fields are locked.
                tb_nombre_empleado.Enabled = False
                tb_nif.Enabled = False
                tb_naf.Enabled = False
                dtp_f_nacimiento.Enabled = False
            End If
        Else
            tb_nombre_empleado.ResetText()
            tb_nif.ResetText()
            tb_naf.ResetText()
            ' The birth date is set to the current time instead of being blanked.
            dtp_f_nacimiento.Value = Now()


            tb_nombre_empleado.Enabled = False
            tb_nif.Enabled = False
            tb_naf.Enabled = False
            dtp_f_nacimiento.Enabled = False
            ck_nuevo_NAF.Enabled = False
        End If
        tb_puestos.Focus()
    End Sub

    ''' <summary>
    ''' Creates a request only after confirmation and only when tb_id_centro_cotizacion holds an id.
    ''' The order matters: insert_tabla returns the new request id, which the state row (estado 1)
    ''' and crear_revision both need.
    ''' </summary>
    Private Sub bt_nueva_solicitud_Click(sender As Object, e As EventArgs) Handles bt_nueva_solicitud.Click
        'funcion que te crea una nueva solicitud de alta, desde donde cogera los campos para poder crear el fichero de alta.
        Dim cb = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        If MsgBox("Va a crear una nueva solicitud de Alta, ¿Desea continuar?", MsgBoxStyle.OkCancel) = vbCancel Then Exit Sub

        Dim delegacion = delegacion_empleado(_auth_id, "id_delegacion")
        Dim estado As Integer = 1
        Dim id_solicitud_altabaja As Integer
        Dim estado_solicitud_altabaja As Integer
        Dim historico_estado As Integer
        Dim centro_cotizacion As String = ""

        centro_cotizacion = IIf(tb_id_centro_cotizacion.Text = "", "", tb_id_centro_cotizacion.Text)
        If centro_cotizacion <> "" Then
            Dim dt = New DataTable
            dt.Columns.Add("id_delegacion")
            dt.Columns.Add("id_centro_cotizacion")
            dt.Columns.Add("tipo")
            dt.Columns.Add("e_crear")
            dt.Columns.Add("f_crear")

            ' Values follow the column order: delegation id, centre id, type "A", creator,
            ' creation time.
            dt.Rows.Add(delegacion, centro_cotizacion, "A", _auth_id, Now())
            id_solicitud_altabaja = cb.insert_tabla(dt, "cptcn_altasbajas_solicitud")
            Dim dt_estado = New DataTable
            dt_estado.Columns.Add("id_solicitud_altabaja")
            dt_estado.Columns.Add("id_tipodeestado")
            dt_estado.Columns.Add("e_crear")
            dt_estado.Columns.Add("f_crear")

            dt_estado.Rows.Add(id_solicitud_altabaja, estado, _auth_id, Now())
            historico_estado = cb.insert_tabla(dt_estado, "cptcn_altasbajas_solicitud_estados")

            estado_solicitud_altabaja = crear_revision(id_solicitud_altabaja)
            logUI.Ok("Se ha creado la solicitud de alta correctamente")
            list_cc.Clear()
            pintar_concopia()

            tb_empleado.Text = cb.consulta_string("SELECT  UPPER(CONCAT(apellidos, ', ', nombre)) AS nombre_completo FROM empleados WHERE cod_empleado = " & _auth_id, "nombre_completo")
            tb_delegacion.Text = delegacion_empleado(_auth_id, "delegacion")

            ' Tag keeps the numeric state, and Text shows the label that texto_estado gives for
            ' it.
            tb_estado.Tag = estado
            tb_estado.Text = cb.texto_estado(estado)


            dtp_solicitud.Value = Now()

            Dim bs = New BindingSource
            bs.DataSource = actualizar_solicitud_alta(_auth_id)
            dtg_solicitudes.DataSource = bs
            Dim bc = New BindingSource
            ' The employee grid is rebound to the new request id, so it shows only that request's
            ' people.
            bc.DataSource = actualizar_empleados_alta(id_solicitud_altabaja)
            dtg_empleados.DataSource = bc
            tb_buscar_empleado.Focus()
        Else
            logUI.Aviso("No ha introducido centro de cotizacion. Proceso cancelado")
        End If
    End Sub

    ''' <summary>
    ''' Users without "Gestor Central" see only requests they created (s.e_crear filter); the rest
    ''' see all of them. codigo joins the id padded to five digits with the current year, not the
    ''' creation year: id 37 gives "00037-" followed by the current year. Each state row that has
    ''' not been deleted gives its own row, and DISTINCT removes only exact duplicates. Rows are
    ''' sorted by state id, then newest first, and capped at 500.
    ''' </summary>
    Public Function actualizar_solicitud_alta(cod_empleado As Integer) As DataTable
        Dim cb = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dt As New DataTable
        Dim where_solicitud As String = ""

        Dim funcionalidad As String = "Gestor Central"

        Dim panel = New Panel_Inicio
        _permisos_cptcn = panel.recuperar_permisos_cptcn(_auth_id)
        If Not _permisos_cptcn.Contains(funcionalidad) Then
            where_solicitud = " AND s.e_crear = " & cod_empleado
        Else
            where_solicitud = " "
        End If

        dt = cb.consulta_datatable("SELECT DISTINCT concat(LPAD(s.id_solicitud_altabaja, 5, '0') , '-', year(now())) as codigo, s.f_crear as fecha, t.cod_tipodeestado as `estado`, cc.centro_cotizacion, 
s.id_solicitud_altabaja as id FROM cptcn_altasbajas_solicitud as s 
LEFT JOIN cptcn_altasbajas_solicitud_estados as e on e.id_solicitud_altabaja=s.id_solicitud_altabaja and e.f_eliminar IS NULL
LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=s.id_centro_cotizacion 
LEFT JOIN cptcn_altasbajas_tiposdeestados as t on t.id_tipodeestado=e.id_tipodeestado WHERE s.f_eliminar IS NULL AND s.tipo = 'A' " & where_solicitud & " ORDER BY e.id_tipodeestado ASC, fecha DESC LIMIT 500")
        Return dt
    End Function

    Public Function actualizar_empleados_alta(id_solicitud_altabaja As Integer) As DataTable
        Dim cb = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dt As New DataTable
        ' ConsultasCaptador supplies two SQL fragments for type "A" and 33. docs_inicio goes into
        ' the main select list, and docs_resultado goes into the per-person subquery that is
        ' grouped by id_empleado.
        Dim docs_inicio As String = cb.select_documentos_visibles_altas_bajas("A", 33)
        Dim docs_resultado As String = cb.group_concat_documentos_visibles_altas_bajas("A", 33)
        ' People are matched by the NIF on the request, falling back to the employee's dni_sf.
        ' Each document is 'adjunto' when attached, 'subido' when uploaded only, otherwise
        ' 'error'. cod_empleado_ shows 000000 for codes above 100000. categoria is split at 'ª':
        ' for "1ª Oficial (012)" categoria is "1ª" and oficio is the text from position 3 up to "
        ' (", trimmed to "OFICIAL". Without 'ª' both columns repeat categoria. Name, NIF, NAF and
        ' birth date fall back to the employee record when NULL.
        Dim consulta = "SET @id_solicitud_altabaja:=" & id_solicitud_altabaja & ";
SELECT DISTINCT d.id_dato_solicitud_altabaja, d.id_solicitud_altabaja as id, r.revision as Rev, LPAD(d.cod_empleado, 6, '0') as cod_empleado, LPAD(if(d.cod_empleado>100000, 0, d.cod_empleado), 6, '0') as cod_empleado_, if(ISNULL(d.nombre), UPPER(CONCAT(e.apellidos,', ', e.nombre)), d.nombre) as nombre, d.f_alta_baja, 
UPPER(IF(d.categoria LIKE '%ª%', TRIM(SUBSTR(d.categoria, 1, INSTR(d.categoria,'ª'))), d.categoria)) as categoria, 
UPPER(IF(d.categoria LIKE '%ª%', TRIM(SUBSTR(d.categoria, INSTR(d.categoria,'ª') + 1, INSTR(d.categoria,' (') - INSTR(d.categoria,'ª') )), d.categoria)) as oficio, d.grupo_cotizacion as `GC`, 
d.tipo_contrato as `TC`, d.duracion, d.condiciones, d.observaciones " & docs_inicio & ", if(ISNULL(d.nif), e.dni_sf, d.nif) as nif, if(ISNULL(d.naf), e.num_seg_soc, d.naf) as naf, 
if(ISNULL(d.f_nacimiento), e.f_nacimiento, d.f_nacimiento) as f_nacimiento, IF( ISNULL(d.f_anular), '', 'Anulado') as Anulado, LPAD(d.id_puesto, 3, '0') as id_puesto, d.ult_dia, d.meses, d.dias FROM cptcn_altasbajas_solicitud_datos as d 
LEFT JOIN cptcn_altasbajas_solicitud_revisiones as r on r.id_revision_solicitud_altabaja=d.id_revision_solicitud_altabaja
LEFT JOIN empleados as e on e.cod_empleado=d.cod_empleado
LEFT JOIN (SELECT
a.id_empleado " & docs_resultado & " 
FROM
(SELECT 
IF(ISNULL(e.cod_empleado), s.nif, e.dni_sf) as id_empleado,
u.id_tipo_fichero,
IF( ISNULL( d.id_documento_adjunto ), IF ( ISNULL( u.id_upload_documento_altabaja ), 'error', 'subido' ), 'adjunto' ) AS estado 
FROM cptcn_altasbajas_solicitud_datos AS s 
LEFT JOIN documentos_altasbajas_uploads AS u ON u.id_dato_solicitud_altabaja=s.id_dato_solicitud_altabaja
LEFT JOIN cptcn_altasbajas_solicitud_documentos_adjuntos AS d ON d.id_upload_documento_altabaja=u.id_upload_documento_altabaja AND d.f_eliminar IS NULL 
LEFT JOIN empleados as e on e.cod_empleado=s.cod_empleado
WHERE s.f_eliminar IS NULL AND s.id_solicitud_altabaja =@id_solicitud_altabaja) as a GROUP BY a.id_empleado) as b on b.id_empleado=if(ISNULL(d.nif), e.dni_sf, d.nif)

WHERE d.f_eliminar IS NULL AND d.id_solicitud_altabaja = @id_solicitud_altabaja ORDER BY d.cod_empleado DESC, d.f_alta_baja ASC"
        ' The DataTable is returned as is, and the caller binds it through a BindingSource.
        dt = cb.consulta_datatable(consulta)
        Return dt
    End Function

End Class
