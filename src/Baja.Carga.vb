' Drives the employee-termination form: on load it fills the shared lookup lists, the user's name
' and delegation, the termination-cause combo and the request grid, and sets up the attachment box
' and the local folder. A BackgroundWorker loads the employee list off the UI thread and then
' attaches the search-box handlers on the UI thread. Text boxes that hold values in the form "(id)
' text" are parsed with ConsultasCaptador.id_dato, and the id is used to query the database and
' fill the dependent fields. Users with the central-manager permission also get the refresh timer,
' and can reopen routing through the central manager.
Imports MySql.Data.MySqlClient
Imports Renci.SshNet
Imports Renci.SshNet.ConnectionInfo
Imports System.Threading
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Runtime.CompilerServices
Imports System.Net.Mail
Imports System.IO.Directory
Imports DataGridViewAutoFilter
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window


Partial Public Class Baja
    Inherits System.Windows.Forms.Form

    'Llamada al cargador de bajas
    Sub New(asunto As String, _auth_id As String, id_cliente As String, permisos_cptcn As ArrayList)
        InitializeComponent()

        ' These fields are passed to every ConsultasCaptador and Empleado the class builds, so
        ' they must be set before Load runs. The permission list stored here is replaced in
        ' Baja_Load by a fresh read for the same user.
        asunto_ = asunto
        Me._auth_id = _auth_id
        id_cliente_ = id_cliente
        _permisos_cptcn = permisos_cptcn

        ' The log manager writes to the flp_log panel. It is created in both constructors, so it
        ' exists whichever one opened the form.
        logUI = New UILogManager(flp_log, 100, True)
    End Sub
    'Llamada al inspector de bajas
    Sub New()

        ' Esta llamada es exigida por el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        logUI = New UILogManager(flp_log, 100, True)

    End Sub
    ''' <summary>
    ''' Stays empty until Baja_Load sets it through crear_directorio, after which it always ends in
    ''' a backslash, so a file name can be appended directly.
    ''' </summary>
    Private _ruta_baja As String = ""  'variable para crear el directorio de bajas
    ''' <summary>
    ''' The worker starts first and runs alongside the rest of this handler. Every other step here
    ''' runs on the UI thread, in this order.
    ''' </summary>
    Private Sub Baja_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Actualización de los empleados 
        BackgroundWorker_empleados.RunWorkerAsync()

        'Declaramos la clase para hacer consultas
        Dim consultasCaptador As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        'Creamos los datos de todos los centros de cotización de solvirel
        Dim sql_todos_datos As String = "SELECT id_centro_cotizacion as id, centro_cotizacion as cod FROM centros_cotizacion WHERE cod_empresa = 100"
        todos_datos = consultasCaptador.consulta_lista_string(sql_todos_datos)

        'CONTROL DE CAMBIO DE TEXTO de algún elemento
        Dim EventosCentros As Empleado = New Empleado(id_asunto_, _auth_id, todos_datos)
        ' Control de cambio de eventos
        AddHandler tb_centro_cotizacion.TextChanged, AddressOf EventosCentros.tb_TextChanged
        ' Click and TextChanged both go to the same Empleado instance, so the suggestion list
        ' follows the centre text box.
        AddHandler tb_centro_cotizacion.Click, AddressOf EventosCentros.input_Click
        ' A second TextChanged handler on the same box. It runs after the Empleado one because
        ' handlers run in the order they were added, and it fills the CCC and id fields once a
        ' full "(id) name" value is present.
        AddHandler tb_centro_cotizacion.TextChanged, AddressOf datos_centros_cotizacion
        ' Key presses in the suggestion list go to the same Empleado instance, which works with
        ' the two handlers above.
        AddHandler lbx_centro_cotizacion.KeyUp, AddressOf EventosCentros.lista_autocomplete_KeyUp

        ' ***CONTROL DE PERMISOS*** **GESTORCENTRAL
        Dim permiso_gestor_central As String = "Gestor Central"
        ' This instance is used only to reload the user's permissions, so the list checked below
        ' reflects the database and not what the caller passed in.
        Dim Panel_Inicio As Panel_Inicio = New Panel_Inicio()

        'Control de permisos de Excel Empleados
        _permisos_cptcn = Panel_Inicio.recuperar_permisos_cptcn(_auth_id)

        'Revisión del estado de la base de datos
        Dim gestionar_por_gestor As Integer ' Variable para revisar si se gestiona  
        ' Receives the id of the open routing row. It is used only when the user agrees to
        ' reactivate routing.
        Dim id_tramitar As Integer

        'comprobar el permiso de gestor central 
        If Not _permisos_cptcn.Contains(permiso_gestor_central) Then
            ' Without the permission the central-manager group is hidden and the refresh timer is
            ' never started.
            gb_gestor_central.Visible = False
        Else
            Dim permitir_gestionar As Boolean ' Variable para comprobar si está en marcha la introducción automática de datos
            ' False means there is an open row (f_fin IS NULL) in the routing table, which is the
            ' state the prompt below calls "not passing through the central manager".
            permitir_gestionar = gestionar_por_gestor_central()
            'si no está en marcha se puede activar de nuevo
            If permitir_gestionar = False Then
                ' Only on Yes is the open row closed. Closing it makes
                ' gestionar_por_gestor_central return True on the next check.
                If MsgBox("Está seleccionado no pasar por gestor central. ¿Quiere activar de nuevo el paso por gestor central?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    id_tramitar = consultasCaptador.consulta_string("SELECT id_tramitar FROM cptcn_altasbajas_tramitar_gestor_central WHERE f_fin IS NULL", "id_tramitar")
                    ' Closes the row by stamping the current time in f_fin and the user's code in
                    ' e_fin.
                    gestionar_por_gestor = consultasCaptador.ejecutar_update("UPDATE cptcn_altasbajas_tramitar_gestor_central SET f_fin = Now(), e_fin = " & CInt(_auth_id) & " WHERE id_tramitar = " & id_tramitar)
                End If
            End If
            'actualizamos el timer
            tmr_actualizar_bajas.Interval = 15000
            ' 15000 ms makes the timer tick every 15 seconds. Setting Enabled and calling Start
            ' both start it, so the second call has no further effect.
            tmr_actualizar_bajas.Enabled = True
            tmr_actualizar_bajas.Start()
        End If

        'RECOGER LA INFORMACIÓN DEL EMPLEADO QUE ESTÁ UTILIZANDO LA APLICACIÓN
        tb_empleado.Text = consultasCaptador.consulta_string("SELECT  UPPER(CONCAT(apellidos, ', ', nombre)) AS nombre_completo FROM empleados WHERE cod_empleado = " & CInt(_auth_id), "nombre_completo")
        ' _auth_id is a String and is converted implicitly to the Integer parameter, so a
        ' non-numeric user id would fail here.
        tb_delegacion.Text = delegacion_empleado(_auth_id, "delegacion")

        'CARGAR LOS VALORES DE LAS CAUSAS DE BAJA
        Dim dt_prueba As DataTable = New DataTable
        ' Each item shows as "(id) code", for example id 5 shows as "(5) …", and the id is the
        ' item's value.
        dt_prueba = consultasCaptador.consulta_datatable("SELECT CONCAT('(', c.id_causa_baja_contrato, ') ', c.cod_causa_baja_contrato ) as nombre, c.id_causa_baja_contrato as codigo FROM cptcn_altasbajas_causas_baja_contrato as c;")
        ' The combo must be filled before SelectedValue is set, or the preselection has nothing to
        ' match.
        cargar_combobox(cb_causas_baja, dt_prueba)
        ' Preselects the cause whose id is 93.
        Me.cb_causas_baja.SelectedValue = 93

        'CARGAMOS EL DATAGRID CON LAS SOLICITUDES/BAJAS 
        Dim bs_solicitudes As New BindingSource
        ' The grid is bound through a BindingSource rather than directly to the data.
        bs_solicitudes.DataSource = actualizar_solicitud_baja(_auth_id)
        dtg_solicitudes.DataSource = bs_solicitudes
        formato_dtg(1, dtg_solicitudes) 'dtg_solicitudes 
        ' The two grids get different formatting, chosen by the first argument.
        formato_dtg(2, dtg_empleados)
        'Limpiar campos
        tb_puesto.ResetText()
        tb_categoria.ResetText()

        'añadir cuadrado de dialogo de adjuntos
        Dim groupbox_adjunto As GroupBox = New GroupBox
        ' The box built on the line above is replaced by the one groupbox_adjuntos returns.
        groupbox_adjunto = groupbox_adjuntos()
        ' Placed at column 3, row 1 of the layout and spread over five columns.
        tlp_bajas.Controls.Add(groupbox_adjunto, 3, 1)
        tlp_bajas.SetColumnSpan(groupbox_adjunto, 5)

        'Condicionar para visualizar el dtpBaja vacío 
        Me.dtp_f_baja.Format = DateTimePickerFormat.Custom
        ' In a custom format, text inside single quotes is shown literally, so the picker displays
        ' a single space until the format is changed again.
        Me.dtp_f_baja.CustomFormat = "' '"

        ' Runs on every load. If the folder already exists, nothing is created and only the path
        ' is returned.
        _ruta_baja = crear_directorio("C:\Solvirel_SeleccionPersonal\Bajas")
        'Cambiar el foco colocando en una posición determinada
        Me.dtg_solicitudes.Focus()
    End Sub

    ''' <summary>
    ''' CreateDirectory also creates any missing parent folders, so a deep path works on a fresh
    ''' machine.
    ''' </summary>
    Private Function crear_directorio(ByVal ruta As String) As String
        If Not System.IO.Directory.Exists(ruta) Then
            System.IO.Directory.CreateDirectory(ruta)
        End If
        ' "C:\Solvirel_SeleccionPersonal\Bajas" becomes "C:\Solvirel_SeleccionPersonal\Bajas\".
        Return ruta & "\"
    End Function
    'OBTENER DELEGACIONES
    Public Function delegacion_empleado(cod_empleado As Integer, campo As String) As String

        'DECLARAMOS LA CLASE PARA HACER CONSULTAS
        Dim consultasCaptadorDelegacion As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        ' Sets the MySQL session variable @cod_empleado to the code, which the final WHERE clause
        ' reads. The statement continues in sql_delegacion_empleado_1, and the trailing tabs are
        ' where the two strings join inside the WITH list.
        Dim sql_delegacion_empleado As String = "SET @cod_empleado:=" & cod_empleado & ";" & vbNewLine &
            "WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), " & vbNewLine &
            vbTab & vbTab & "cc as (SELECT hc.cod_empleado, ccc.id_delegacion FROM historico_contratos as hc LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & vbTab & "LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE hc2.cod_empleado = hc.cod_empleado))," & vbNewLine &
            vbTab & vbTab
        ' The jr CTE picks a delegation for each employee in priority order: the delegation from
        ' cptcn_categorias_jr, then the one matching the home delegation, then the open management
        ' assignment, then the account of the latest contract's centre. The outer query returns
        ' the employee only if a contract is active now at a centre with cod_empresa 100.
        Dim sql_delegacion_empleado_1 As String = "hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 " & vbNewLine &
            "INNER JOIN (SELECT max(f_alta) as ult_alta, cod_empleado FROM historico_contratos GROUP BY cod_empleado) as a on a.cod_empleado=hc.cod_empleado and a.ult_alta=hc.f_alta)" & vbNewLine &
            "SELECT DISTINCT e.cod_empleado, " & vbNewLine &
            "IFNULL(d_jr.delegacion, IFNULL(d_dom.delegacion, IFNULL(d_g.delegacion, d_cc.delegacion))) as delegacion, " & vbNewLine &
            "IFNULL(d_jr.id_delegacion, IFNULL(d_dom.id_delegacion, IFNULL(d_g.id_delegacion, d_cc.id_delegacion))) as id_delegacion, " & vbNewLine &
            "IFNULL(pm_jr.puesto, IFNULL(pm_fr.puesto, IFNULL(CONCAT(hc.oficio_gestoria,' ', hc.categoria_gestoria), e.oficio))) as puesto" & vbTab & vbNewLine &
            "FROM  empleados as e " & vbNewLine &
            "LEFT JOIN cptcn_categorias_jr AS jr on jr.cod_empleado=e.cod_empleado AND jr.f_eliminar IS NULL " & vbNewLine &
            "LEFT JOIN empleados_dlg_gestion AS g ON g.id_empleado=e.cod_empleado AND g.f_fin IS NULL " & vbNewLine &
            "LEFT JOIN cc ON cc.cod_empleado=e.cod_empleado " & vbNewLine &
            "LEFT JOIN d as d_jr on d_jr.id_delegacion=jr.id_delegacion " & vbNewLine &
            "LEFT JOIN d as d_dom on d_dom.delegacion=e.delegacion_domicilio " & vbNewLine &
            "LEFT JOIN d as d_g on d_g.id_delegacion=g.id_delegacion " & vbNewLine &
            "LEFT JOIN d as d_cc on d_cc.id_delegacion=cc.id_delegacion " & vbNewLine &
            "LEFT JOIN fr_hist_puestos_empleado as fr on fr.id_empleado=e.cod_empleado AND fr.f_fin IS NULL" & vbNewLine &
            "LEFT JOIN hc on hc.cod_empleado = e.cod_empleado and hc.f_alta = (select max(h.f_alta) FROM historico_contratos as h where h.cod_empleado=e.cod_empleado)" & vbNewLine &
            "LEFT JOIN excel_puestos_solvirel as pm_jr ON pm_jr.id_puesto=jr.id_puesto" & vbNewLine &
            "LEFT JOIN excel_puestos_solvirel as pm_fr ON pm_fr.id_puesto=fr.id_puesto" & vbNewLine &
            "GROUP BY e.cod_empleado " & vbNewLine &
            "ORDER BY e.cod_empleado) " & vbNewLine &
            "SELECT DISTINCT " & vbNewLine &
            "e.cod_empleado as codigo," & vbNewLine &
            "jr.id_delegacion," & vbNewLine &
            "UCASE(jr.delegacion) as delegacion " & vbNewLine &
            "FROM empleados as e " & vbNewLine &
            "LEFT JOIN jr on jr.cod_empleado=e.cod_empleado " & vbNewLine &
            "INNER JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado AND (now() >= hc.f_alta AND (now() <= hc.f_baja OR hc.f_baja IS NULL)) " & vbNewLine &
            "INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa=100 WHERE e.cod_empleado = @cod_empleado"
        ' campo selects which output column is read. The load handler asks for "delegacion", but
        ' "id_delegacion" or "codigo" are also valid columns.
        Dim delegacion As String = consultasCaptadorDelegacion.consulta_string(sql_delegacion_empleado & sql_delegacion_empleado_1, campo)

        Return delegacion

    End Function

    ''' <summary>
    ''' Runs on a worker thread. Only the data load happens here; anything that touches controls is
    ''' sent to the UI thread.
    ''' </summary>
    Private Sub Cargar_empleados_worker_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker_empleados.DoWork

        'DECLARAMOS LA CLASE PARA HACER CONSULTAS
        Dim consultasCaptadorEmpleados As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim EventosEmpleadosBaja As Empleado = New Empleado(id_asunto_, _auth_id, todos_datos)
        todosEmpleados = EventosEmpleadosBaja.getEmpleados()

        'CONTROL DE CAMBIO DE TEXTO de algún elemento
        ' Control de cambio de eventos
        Me.Invoke(New MethodInvoker(Sub()
                                        ' Handlers are attached inside Invoke because the search
                                        ' controls belong to the UI thread.
                                        AddHandler tb_buscar_empleado.TextChanged, AddressOf EventosEmpleadosBaja.tb_TextChanged
                                        AddHandler tb_buscar_empleado.Click, AddressOf EventosEmpleadosBaja.input_Click
                                        ' Both a click and gaining focus call input_Click, so
                                        ' keyboard tabbing into the box behaves like clicking it.
                                        AddHandler tb_buscar_empleado.GotFocus, AddressOf EventosEmpleadosBaja.input_Click
                                        AddHandler lbx_buscar_empleado.KeyUp, AddressOf EventosEmpleadosBaja.lista_autocomplete_KeyUp
                                    End Sub))


    End Sub

    ''' <summary>
    ''' Attached to the centre text box's TextChanged in Baja_Load, so it runs on every keystroke.
    ''' It only acts once the text contains both "(" and ")".
    ''' </summary>
    Sub datos_centros_cotizacion(sender As Object, e As EventArgs)


        'DECLARAMOS LA CLASE PARA HACER CONSULTAS
        Dim text_modificado As TextBox = New TextBox
        text_modificado = CType(sender, TextBox)
        Dim consultasCaptador As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim id_centro_cotizacion As String
        Dim tabla_centro_cotizacion As DataTable
        If text_modificado.Text.Contains("(") And text_modificado.Text.Contains(")") Then
            'Cogemos el id del centro de cotización
            id_centro_cotizacion = consultasCaptador.id_dato(text_modificado.Text)
            ' The query runs only when the extracted id parses as a number. Otherwise tb_ccc keeps
            ' its previous value.
            If Long.TryParse(id_centro_cotizacion, Nothing) Then
                'Consulta que verifica que existe ese/esos centros de cotización en la base de datos -> cambiará dependiendo en dónde se quiera buscar la información
                tabla_centro_cotizacion = consultasCaptador.consulta_datatable("SELECT cc.id_centro_cotizacion, cc.centro_cotizacion, ccc.num_cuenta_cotizacion FROM centros_cotizacion as cc " & vbNewLine &
                                        "LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE id_centro_cotizacion = " & id_centro_cotizacion)

                ' If the query returns no rows, tb_ccc is left unchanged. If it returns several,
                ' the last row's account number stays.
                For Each centro_cotizacion In tabla_centro_cotizacion.Rows
                    tb_ccc.Text = centro_cotizacion("num_cuenta_cotizacion").ToString()
                Next
            End If
            ' This runs whether or not the id was numeric, so the id box shows whatever was
            ' extracted.
            tb_id_centro_cotizacion.Text = id_centro_cotizacion
        End If

    End Sub

    ''' <summary>
    ''' Returns True unless the routing table has a row with f_fin IS NULL. An empty result from
    ''' consulta_string counts as no open row.
    ''' </summary>
    Public Function gestionar_por_gestor_central() As Boolean

        'DECLARAMOS LA CLASE PARA HACER CONSULTAS
        Dim consultasCaptadorGestorCentral As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        'declarar la variable para la consulta
        Dim gestionar As Boolean = True ' Variable que devuelve la función, inicialmente a verdadero, que buscará a vacío
        Dim f_fin_gestionar As String
        f_fin_gestionar = consultasCaptadorGestorCentral.consulta_string("SELECT f_inicio FROM cptcn_altasbajas_tramitar_gestor_central WHERE f_fin IS NULL", "f_inicio")
        If f_fin_gestionar <> "" Then
            gestionar = False
        End If

        Return gestionar
    End Function

    ''' <summary>
    ''' Resets the employee detail fields and the search box after a request.
    ''' </summary>
    Public Sub limpiar_datos_empleados()
        'Limpiar campos
        tb_codigo_empleado.ResetText()
        tb_nombre_empleado.ResetText()
        tb_nif.ResetText()
        tb_naf.ResetText()
        dtp_f_nacimiento.ResetText()
        dtp_f_baja.ResetText()
        tb_buscar_empleado.ResetText()
        tb_rama.ResetText()
        tb_especialidad.ResetText()
        tb_puesto.ResetText()
        tb_categoria.ResetText()
        tb_observaciones.ResetText()
        tb_tc.ResetText()
        tb_centro_cotizacion_empleado.ResetText()

        'Condicionar para visualizar el dtpBaja vacío 
        Me.dtp_f_baja.Format = DateTimePickerFormat.Custom
        ' ResetText does not leave the picker visibly blank, so the single-space custom format is
        ' applied again, as in Baja_Load.
        Me.dtp_f_baja.CustomFormat = "' '"
    End Sub

    ''' <summary>
    ''' Fills the employee panel from the search box value, which must contain "(code)".
    ''' </summary>
    Private Sub bt_seleccionar_empleado_Click(sender As Object, e As EventArgs) Handles bt_seleccionar_empleado.Click



        'DECLARAMOS LA CLASE PARA HACER CONSULTAS
        Dim consultasCaptador As ConsultasCaptador = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        'Reiniciamos los elementos de la fecha de fin de contrato y el tc
        Dim id_empleado As String
        Dim datos_empleado As DataTable
        If tb_buscar_empleado.Text.Contains("(") And tb_buscar_empleado.Text.Contains(")") Then
            'Cogemos el id del empleado
            id_empleado = consultasCaptador.id_dato(tb_buscar_empleado.Text).TrimStart("0")
            tb_f_fin_contrato.ResetText()
            tb_tc.ResetText()

            ' Starting from an empty table means that a non-numeric id gives zero rows, and
            ' nothing is filled.
            datos_empleado = New DataTable
            If Long.TryParse(id_empleado, Nothing) Then
                ' Joins the latest contract (highest f_alta). f_fin_contrato is the contract's
                ' f_baja when it is set, and otherwise the end date from the employee's latest
                ' desglose_ficheros_excel row.
                datos_empleado = consultasCaptador.consulta_datatable("SET @cod_empleado:= " & id_empleado & ";" & vbNewLine &
                                                                      "SELECT LPAD(e.cod_empleado, 6, '0') as cod_empleado, UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS nombre_completo, e.dni_sf, e.num_seg_soc, e.f_nacimiento, hc.id_contrato, " & vbNewLine &
                                                                      "IF(ISNULL(hc.f_baja), f.f_fin_contrato, hc.f_baja) as f_fin_contrato, CONCAT('(', cc.id_centro_cotizacion, ') ', cc.centro_cotizacion ) as centro_cotizacion_empleado, hc.f_alta, hc.f_baja FROM empleados as e " & vbNewLine &
                                                                      "LEFT JOIN historico_contratos as hc on hc.cod_empleado=e.cod_empleado AND hc.f_alta=(SELECT max(f_alta) FROM historico_contratos WHERE cod_empleado=@cod_empleado) " & vbNewLine &
                                                                      "LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion" & vbNewLine &
                                                                      "LEFT JOIN desglose_ficheros_excel as f on f.cod_empleado=e.cod_empleado AND f.f_alta=(SELECT max(f_alta) FROM desglose_ficheros_excel WHERE cod_empleado=@cod_empleado)" & vbNewLine &
                                                                      "WHERE e.cod_empleado = @cod_empleado LIMIT 1")
            End If
            ' Fields are filled and locked only when exactly one row comes back. The LIMIT 1 in
            ' the query means it can never be more than one.
            If datos_empleado.Rows.Count = 1 Then

                For Each row In datos_empleado.Rows
                    tb_codigo_empleado.Text = row("cod_empleado")
                    tb_nombre_empleado.Text = row("nombre_completo")
                    tb_nif.Text = row("dni_sf")
                    tb_naf.Text = row("num_seg_soc")
                    ' ToString turns a missing centre into an empty string instead of assigning a
                    ' database null.
                    tb_centro_cotizacion_empleado.Text = row("centro_cotizacion_empleado").ToString()

                    ' These three columns come from LEFT JOINs or may be empty, so each one is
                    ' checked before it is assigned.
                    If Not IsDBNull(row("f_fin_contrato")) Then
                        tb_f_fin_contrato.Text = row("f_fin_contrato")
                    End If
                    If Not IsDBNull(row("f_nacimiento")) Then
                        dtp_f_nacimiento.Text = row("f_nacimiento")
                    End If
                    If Not IsDBNull(row("id_contrato")) Then
                        tb_tc.Text = row("id_contrato")
                    End If

                    'Poner los datos de categoria profesional de los empleados
                    Dim puesto_solvirel As String = consultasCaptador.consulta_string("SELECT concat(puesto_solvirel, ' (', id_puesto, ')') as puesto_solvirel FROM excel_empleados_categoria_superior WHERE id_empleado = " & id_empleado, "puesto_solvirel")
                    ' -1 remains only when the employee has no superior-category row. In that case
                    ' rama, especialidad, puesto and categoria stay blank.
                    Dim id_puesto As Integer = -1
                    ' These four fields are cleared for every employee, so a previous employee's
                    ' category never carries over when the new one has no row.
                    tb_rama.ResetText()
                    tb_especialidad.ResetText()
                    tb_puesto.ResetText()
                    tb_categoria.ResetText()

                    If puesto_solvirel <> "" Then

                        ' id_dato returns a String, which is converted implicitly into the Integer
                        ' used in the next two queries.
                        id_puesto = consultasCaptador.id_dato(puesto_solvirel)
                        Dim rama As String = consultasCaptador.consulta_string("SELECT rama FROM excel_puestos_solvirel WHERE id_puesto = " & id_puesto, "rama")
                        Dim especialidad As String = consultasCaptador.consulta_string("SELECT especialidad FROM excel_puestos_solvirel WHERE id_puesto = " & id_puesto, "especialidad")

                        tb_rama.Text = rama
                        tb_especialidad.Text = especialidad
                        tb_puesto.Text = puesto_solvirel
                        ' Categoría shows the same "puesto (id)" text as Puesto.
                        tb_categoria.Text = tb_puesto.Text

                    End If

                Next
                ' Once filled from the database, these identity fields are locked against editing.
                tb_nombre_empleado.Enabled = False
                tb_nif.Enabled = False
                tb_naf.Enabled = False
                dtp_f_nacimiento.Enabled = False
            End If

        Else
            'Limpiar campos
            tb_nombre_empleado.ResetText()
            ' When the search text has no "(code)", the identity fields are cleared and locked,
            ' and the birth date is set to today. The employee code box is not cleared here.
            tb_nif.ResetText()
            tb_naf.ResetText()
            dtp_f_nacimiento.Value = Now()
            tb_nombre_empleado.Enabled = False
            tb_nif.Enabled = False
            tb_naf.Enabled = False
            dtp_f_nacimiento.Enabled = False
        End If


    End Sub


End Class
