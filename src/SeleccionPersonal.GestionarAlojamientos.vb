' Keeps an employee's list entries (cptcn_listados) and hotel requests (cptcn_hotel_requeridos)
' for the selection form in step, building MySQL statements by concatenating strings and running
' them through ConsultasCaptador or a Conexion reader. gestionar_alojamientos reads the chosen
' process from the clicked button's panel and uses existe_consulta to confirm that the employee
' has active list rows for it. It then takes their combined date span and uses
' coincidir_periodo_listado against existing hotel requests to decide whether to ask before
' inserting. insertar_listado soft-deletes, copies or creates list rows, and
' datos_ficha_individual loads the first active row back into the panel's controls.
Imports SeleccionPersonal.Utilidades
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports Renci.SshNet
Imports MySqlConnector
Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The value -1 (or "#" for dates) is a sentinel whose meaning depends on accion. When copying
    ''' (accion 1) it means "keep the old row's value". On a first insert it becomes Null or a
    ''' default.
    ''' </summary>
    Public Function insertar_listado(accion As Integer, id_listado As Integer, cod_empleado As Integer, id_proceso_seleccion As Integer, id_subperiodo As Integer, inicio As String, fin As String,
                       id_turno As Integer, id_categoria As Integer, id_subcapitulo As Integer, porcentaje_jornada As Decimal, id_vinculacion As Integer, reserva As Integer, tipo_periodo As Integer) As Integer
        'accion =1 hay que actualizar el listado anterior y crear uno nuevo
        'accion =2 si acabamos de hacer un insert previamente e insertando este no tiene caducidad, actualizo y elimino. 
        'acccion =3 primera inserción
        Dim consCapt As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' The old row is soft-deleted before it is copied. The INSERT…SELECT does not filter on
        ' f_eliminar, so the row just marked deleted still serves as the source. Example: id_turno
        ' = -1 emits the column name "id_turno," and the copy keeps the old turno, while id_turno
        ' = 5 emits the literal 5. cod_empleado always comes from the source row, and tipo_periodo
        ' is always taken from the argument.
        If accion = 1 Then
            consCapt.ejecutar_update("UPDATE cptcn_listados SET f_eliminar = Now(), e_eliminar = " & _auth_id & " WHERE id_listado = " & id_listado & ";")
            ' Decimal.ToString follows the current culture, so a comma separator is swapped for a
            ' dot. For example, 37,5 becomes 37.5, which SQL accepts as a number.
            consCapt.consulta_string("INSERT INTO cptcn_listados (cod_empleado, id_proceso_seleccion, id_subperiodo, inicio, fin, id_turno, id_categoria, id_subcapitulo, porcentaje_jornada, 
id_vinculacion, reserva, tipo_periodo, f_crear, e_crear) SELECT cod_empleado, " & IIf(id_proceso_seleccion = -1, "id_proceso_seleccion, ", id_proceso_seleccion & ", ") &
 IIf(id_subperiodo = -1, "id_subperiodo, ", id_subperiodo & ", ") &
 IIf(inicio = "#", "inicio, ", "'" & Replace(Replace(inicio, "\", "\\"), "'", "''") & "', ") &
IIf(fin = "#", "fin, ", "'" & Replace(Replace(fin, "\", "\\"), "'", "''") & "', ") &
IIf(id_turno = -1, "id_turno, ", id_turno & ", ") &
IIf(id_categoria = -1, "id_categoria, ", id_categoria & ", ") &
 IIf(id_subcapitulo = -1, "id_subcapitulo, ", id_subcapitulo & ", ") &
 IIf(porcentaje_jornada = -1, "porcentaje_jornada, ", porcentaje_jornada.ToString.Replace(",", ".") & ", ") &
IIf(id_vinculacion = -1, "id_vinculacion, ", id_vinculacion & ", ") &
 IIf(reserva = -1, "reserva, ", reserva & ", ") &
tipo_periodo & ", " &
" Now(), " & _auth_id & " FROM cptcn_listados WHERE id_listado = " & id_listado & ";", "id_listado")
        ElseIf accion = 2 Then
            ' With accion 2 the existing row is only soft-deleted and no new row is written.
            consCapt.ejecutar_update("UPDATE cptcn_listados SET f_eliminar = Now(), e_eliminar = " & _auth_id & " WHERE id_listado = " & id_listado)
        Else
            ' Any accion other than 1 or 2 takes this branch. Here -1 becomes Null for subperiodo,
            ' turno, categoria and subcapitulo, while vinculacion falls back to 3 and reserva to
            ' 0. inicio, fin and porcentaje_jornada are written as given, and "#" has no special
            ' meaning in this branch.
            consCapt.consulta_string("INSERT INTO cptcn_listados (cod_empleado, id_proceso_seleccion, id_subperiodo, inicio, fin, id_turno, id_categoria, id_subcapitulo, porcentaje_jornada, 
id_vinculacion, reserva, tipo_periodo, f_crear, e_crear) VALUES ( " & cod_empleado & ", " & id_proceso_seleccion & ", " &
 IIf(id_subperiodo = -1, "Null, '", id_subperiodo & ", '") &
Replace(Replace(inicio, "\", "\\"), "'", "''") & "', '" & Replace(Replace(fin, "\", "\\"), "'", "''") & "', " &
IIf(id_turno = -1, "Null, ", id_turno & ", ") &
IIf(id_categoria = -1, "Null, ", id_categoria & ", ") &
IIf(id_subcapitulo = -1, "Null, ", id_subcapitulo & ", ") &
porcentaje_jornada.ToString.Replace(",", ".") & ", " &
IIf(id_vinculacion = -1, "3, ", id_vinculacion & ", ") &
IIf(reserva = -1, "0, ", reserva & ", ") &
tipo_periodo & ", " &
" Now(), " & _auth_id & ");", "id_listado")
        End If

    End Function
    ''' <summary>
    ''' Example with a row whose range is 10–20: a period of 15–25 matches through the first clause,
    ''' 5–12 through the second, and 5–25 through the third (it encloses the row). A period of 21–30
    ''' matches none of them.
    ''' </summary>
    Public Function coincidir_periodo_listado(dt As DataTable, inicio As String, fin As String) As Boolean
        Dim coincidir_listado_periodo As Boolean = False
        Dim cont As Integer = 0

        ' This flags a match when the period overlaps a row's range, with both ends
        ' inclusive. An empty table returns False.
        For Each row In dt.Rows
            If (inicio >= row("inicio") And inicio <= row("fin")) Or
                (fin >= row("inicio") And fin <= row("fin")) Or
                (inicio <= row("inicio") And fin >= row("fin")) Then
                ' cont works only as a flag. The loop keeps scanning the remaining rows after a
                ' match, and the result is the same however many rows overlap.
                cont = 1
            End If
        Next
        If cont = 1 Then
            coincidir_listado_periodo = True
        End If
        Return coincidir_listado_periodo

    End Function
    ''' <summary>
    ''' A button whose text contains "_" has its label reset on this click; only fin_obra also gets
    ''' its back colour reset. Any other text opens Form_empl_pte_definir bound to the button, marks
    ''' the button green and sends F4. The F4 goes to whichever window has focus, so Show and Focus
    ''' must come before SendKeys.
    ''' </summary>
    Public Sub form_datetimepicker(sender As Button, e As EventArgs)
        'pasos comunes
        If sender.Text.Contains("_") Then
            If sender.Name = "inicio_obra" Then
                sender.Text = "Inicio obra"
            ElseIf sender.Name = "fin_obra" Then
                sender.Text = "Fin obra"
                sender.BackColor = SystemColors.Control
            End If
        Else
            Dim frm As New Form_empl_pte_definir
            frm = New Form_empl_pte_definir
            frm.Show()
            frm.bt = sender
            sender.BackColor = Color.PaleGreen
            frm.Focus()
            SendKeys.Send("{F4}")
        End If

    End Sub
    ''' <summary>
    ''' Opens its own Conexion, runs the query through a reader and returns False only when no row
    ''' comes back. Callers then run the same query again through ConsultasCaptador, so the query
    ''' executes twice.
    ''' </summary>
    Public Function existe_consulta(consulta As String) As Boolean
        Dim res As Boolean = True
        Dim conn As New Conexion
        If conn.isOpen = False Then
            conn.abrirConexion()
        End If
        Dim db_reader As MySqlDataReader
        Dim myAdapter As New MySqlDataAdapter(consulta, conn.conexion)
        db_reader = conn.consulta(consulta)

        If db_reader.HasRows = False Then
            res = False
        End If

        db_reader.Close()
        conn.cerrarConexion()
        Return res
    End Function
    ''' <summary>
    ''' cod_empleado is converted implicitly from the active tab page's Name, so that name must be
    ''' numeric. id_proceso_seleccion comes from the first combo in the button's parent panel whose
    ''' name contains "proceso_seleccion" and whose text is not empty. If no such combo exists, it
    ''' stays 0.
    ''' </summary>
    Public Sub gestionar_alojamientos(sender As Button, e As EventArgs)
        Dim bt As New Button
        bt = sender
        Dim tc_proceso As New TabControl
        Dim tp_proceso As New TabPage
        tc_proceso = seleccionar_tcinicio(spc_gestion_principal)
        tp_proceso = seleccionar_tabpage_activo(tc_proceso)
        Dim consCapt As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim cod_empleado As Integer = tp_proceso.Name
        Dim tlp_mostrar_datos As New TableLayoutPanel
        tlp_mostrar_datos = bt.Parent
        Dim id_proceso_seleccion As Integer
        Dim id_asunto As Integer
        For Each ctrl As Control In Me.ObtenerControles(Of ComboBox)(tlp_mostrar_datos)
            Dim cmb As ComboBox = CType(ctrl, ComboBox)
            If cmb.Name.Contains("proceso_seleccion") And cmb.Text.Length > 0 Then
                id_proceso_seleccion = cmb.SelectedValue
                Exit For
            End If
        Next

        id_asunto = consCapt.consulta_string("SELECT id_asunto FROM cptcn_proceso_seleccion WHERE f_eliminar IS NULL AND id_proceso_seleccion = " & id_proceso_seleccion, "id_asunto")

        ' Grouping on the single filtered process yields at most one row. That row holds the
        ' earliest inicio and latest fin over the employee's active list rows for this process,
        ' and this span becomes the accommodation period.
        Dim check_existe_consulta As String = "SELECT MIN(l.id_listado) AS id_listado, MIN(l.inicio) AS inicio, MAX(l.fin) AS fin FROM cptcn_listados as l WHERE l.f_eliminar IS NULL AND l.cod_empleado = " & cod_empleado & " AND l.id_proceso_seleccion = " & id_proceso_seleccion & " GROUP BY l.id_proceso_seleccion"

        Dim existe_registro As Boolean = existe_consulta(check_existe_consulta)

        If existe_registro = True Then
            Dim dt As New DataTable
            dt = consCapt.consulta_datatable(check_existe_consulta)
            Dim inicio As String = ""
            Dim fin As String = ""
            ' Because of the GROUP BY there is at most one row here. If there were several, the
            ' last one would win.
            For Each _row In dt.Rows
                inicio = _row("inicio")
                fin = _row("fin")

            Next
            ' The overlap check covers all of the employee's active hotel requests, for every
            ' process and not only the current one.
            Dim consulta As String = "SELECT h.* FROM cptcn_hotel_requeridos as h WHERE h.f_eliminar IS NULL AND h.cod_empleado = " & cod_empleado
            Dim dt_alojamiento As DataTable = consCapt.consulta_datatable(consulta)

            Dim coincidir_alojamiento_periodo As Boolean = coincidir_periodo_listado(dt_alojamiento, inicio, fin)
            If coincidir_alojamiento_periodo = True Then
                Dim confirmar_permitir_mas_dos_alojamientos = MsgBox("El empleado tiene alojamiento reservado en periodos coincidentes, desea asignarle otro alojamiento", MsgBoxStyle.YesNo)
                If confirmar_permitir_mas_dos_alojamientos = MsgBoxResult.Yes Then
                    ' ToShortDateString follows the current culture, while STR_TO_DATE parses with
                    ' '%d/%m/%Y'. The insert therefore relies on a day/month/year short-date
                    ' format. On Yes or No the sub exits right away, so the plain insert in the
                    ' Else branch never runs as well.
                    consCapt.ejecutar_insert("INSERT INTO cptcn_hotel_requeridos (cod_empleado, id_proceso_seleccion, id_asunto, inicio, fin, f_crear, e_crear) VALUES (" & cod_empleado & ", 
" & id_proceso_seleccion & ", " & id_asunto & ", " &
" STR_TO_DATE('" & CDate(inicio).ToShortDateString & "', '%d/%m/%Y'), " &
" STR_TO_DATE('" & CDate(fin).ToShortDateString & "', '%d/%m/%Y'), Now(), " & _auth_id & ")")
                    Exit Sub
                Else : Exit Sub
                End If
            Else
                consCapt.ejecutar_insert("INSERT INTO cptcn_hotel_requeridos (cod_empleado, id_proceso_seleccion, id_asunto, inicio, fin, f_crear, e_crear) VALUES (" & cod_empleado & ", 
" & id_proceso_seleccion & ", " & id_asunto & ", " &
" STR_TO_DATE('" & CDate(inicio).ToShortDateString & "', '%d/%m/%Y'), " &
" STR_TO_DATE('" & CDate(fin).ToShortDateString & "', '%d/%m/%Y'), Now(), " & _auth_id & ")")

            End If

        Else
            ' Reached when existe_consulta finds no active list row for this employee and process
            ' pair.
            MsgBox("El empleado no está inscrito en el proceso indicado, no puede asignarle alojamiento")
        End If

    End Sub
    ''' <summary>
    ''' The message is escaped by doubling backslashes and single quotes before it is placed inside
    ''' the SQL literal. The numeric ids are concatenated as they are.
    ''' </summary>
    Sub alerta_alojamiento(cod_empleado As Integer, id_proceso_seleccion As Integer, id_asunto As Integer, mensaje As String)
        Dim consCapt As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        consCapt.ejecutar_insert("INSERT INTO cptcn_alertas (cod_empleado, id_proceso_seleccion, id_asunto, mensaje, f_crear, e_crear) VALUES (" & cod_empleado & ", 
        " & id_proceso_seleccion & ", " & id_asunto & ", '" & Replace(Replace(mensaje, "\", "\\"), "'", "''") & "', Now(), " & _auth_id & ")")
    End Sub
    Public Sub gestionar_vehiculos(sender As Button, e As EventArgs)

    End Sub

    Sub alerta_vehiculo(id_empleado As Integer)

    End Sub
    ''' <summary>
    ''' Passing -1 for id_proceso_seleccion or id_subcapitulo drops that filter. The ORDER BY puts
    ''' the lowest process first and, within it, the highest porcentaje_jornada.
    ''' </summary>
    Public Sub datos_ficha_individual(tlp_datos As TableLayoutPanel, cod_empleado As Integer, id_proceso_seleccion As Integer, id_subcapitulo As Integer)
        Dim filtro_proceso_sel As String = ""
        Dim filtro_subcap As String = ""

        If id_proceso_seleccion <> -1 Then
            filtro_proceso_sel = " AND id_proceso_seleccion = " & id_proceso_seleccion
        End If

        If id_subcapitulo <> -1 Then
            filtro_subcap = " AND id_subcapitulo = " & id_subcapitulo
        End If

        Dim consulta As String = "SELECT l.* FROM cptcn_listados as l WHERE f_eliminar IS NULL AND cod_empleado = " & cod_empleado & filtro_proceso_sel & filtro_subcap & " ORDER BY l.id_proceso_seleccion, l.porcentaje_jornada DESC"
        Dim existe_listados As Boolean = existe_consulta(consulta)
        Dim consCapt As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dt As New DataTable
        dt = consCapt.consulta_datatable(consulta)
        ' dt is filled even when no rows exist, but it is only read when existe_consulta has found
        ' a row.
        If existe_listados = True Then
            Dim id_turno As Integer = -1
            Dim id_subperiodo As Integer = -1
            Dim inicio As String = ""
            Dim fin As String = ""
            Dim id_categoria As Integer = -1
            Dim porcentaje_jornada As Decimal = 0
            Dim reserva As Integer = -1
            For Each _row In dt.Rows
                ' Only the first row in the sort order feeds the controls. A DBNull column keeps
                ' the incoming argument or its -1/0 default, and a -1 later means "leave that
                ' combo alone".
                If dt.Rows.IndexOf(_row) = 0 Then
                    id_proceso_seleccion = IIf(IsDBNull(_row("id_proceso_seleccion")), id_proceso_seleccion, _row("id_proceso_seleccion"))
                    id_turno = IIf(IsDBNull(_row("id_turno")), id_turno, _row("id_turno"))
                    id_subperiodo = IIf(IsDBNull(_row("id_subperiodo")), id_subperiodo, _row("id_subperiodo"))
                    inicio = IIf(IsDBNull(_row("inicio")), inicio, _row("inicio"))
                    fin = IIf(IsDBNull(_row("fin")), fin, _row("fin"))
                    id_categoria = IIf(IsDBNull(_row("id_categoria")), id_categoria, _row("id_categoria"))
                    id_subcapitulo = IIf(IsDBNull(_row("id_subcapitulo")), id_subcapitulo, _row("id_subcapitulo"))
                    porcentaje_jornada = IIf(IsDBNull(_row("porcentaje_jornada")), porcentaje_jornada, _row("porcentaje_jornada"))
                    reserva = IIf(IsDBNull(_row("reserva")), reserva, _row("reserva"))
                End If
            Next

            For Each ctrl As Control In Me.ObtenerControles(Of ComboBox)(tlp_datos)
                Dim cmb As ComboBox = CType(ctrl, ComboBox)

                ' Matching is by substring in name and the branches are tried in order. A combo
                ' whose name fits several branches gets only the first matching value.
                If cmb.Name.Contains("proceso_seleccion") And id_proceso_seleccion <> -1 Then
                    cmb.SelectedValue = id_proceso_seleccion
                ElseIf cmb.Name.Contains("turno") And id_turno <> -1 Then
                    cmb.SelectedValue = id_turno
                ElseIf cmb.Name.Contains("categoria") And id_categoria <> -1 Then
                    cmb.SelectedValue = id_categoria
                ElseIf cmb.Name.Contains("subcapitulo") And id_subcapitulo <> -1 Then
                    cmb.SelectedValue = id_subcapitulo
                ElseIf cmb.Name.Contains("subperido") And id_subperiodo <> -1 Then
                    cmb.SelectedValue = id_subperiodo
                End If
            Next
            For Each ctrl As Control In Me.ObtenerControles(Of NumericUpDown)(tlp_datos)

                Dim nud As NumericUpDown = CType(ctrl, NumericUpDown)

                If nud.Name.Contains("jornada") Then
                    ' With no porcentaje_jornada in the row this assigns 0. NumericUpDown.Value
                    ' throws ArgumentOutOfRangeException when the value lies outside
                    ' Minimum–Maximum.
                    nud.Value = porcentaje_jornada
                End If

            Next
        End If

    End Sub

End Class
