' Opens two permission-gated screens and saves an employee's assignment to a selection process
' from the controls around a clicked button. Both openers first re-read the user's permission list
' through Panel_Inicio into _permisos_cptcn, then pass _auth_id, id_asunto_ and id_cliente_ to the
' form they open. gestionar_listados expects the active tab of the main tab control to be named
' with the employee code, and the clicked button to sit directly in a TableLayoutPanel. It
' collects values from controls by name fragment and clamps the dates to the process window. It
' then checks period overlap, and in some branches the 100% workday total, against the employee's
' current rows before calling insertar_listado and refreshing element 12 of the individual record.
Imports MySqlConnector
Imports Renci.SshNet
Imports System.Security.Cryptography
Imports DataGridViewAutoFilter
Imports System.Runtime.InteropServices
Imports System.Net.Mail

Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

    'Declaraciones públicas

#Region "GESTION PRINCIPAL"
    ''' <summary>
    ''' Shows the monthly-close form inside a tab of the main tab control, creating the tab only the
    ''' first time and selecting it afterwards.
    ''' </summary>
    Public Sub abrir_cierre_mensual(ByVal sender As Button, ByVal e As System.EventArgs)
        Dim nombre_form As String = "Cierre_mensual"

        Dim panel As New Panel_Inicio
        ' The permission list is stored in the shared field, so the embedded form receives the
        ' freshly read list.
        _permisos_cptcn = panel.recuperar_permisos_cptcn(_auth_id)
        If _permisos_cptcn.Contains(nombre_form) = False Then
            MsgBox("No tiene acceso a " & nombre_form)
            Exit Sub
        End If

        Dim tc_inicio As New TabControl
        tc_inicio = seleccionar_tcinicio(spc_gestion_principal)
        Dim newTab As New TabPage
        Dim existe_tab As Integer
        ' A result of 0 means no tab exists yet. Any other value leads to reusing the existing
        ' tab.
        existe_tab = existe_pestaña("Cierre_mensual")
        If existe_tab = 0 Then
            newTab.Name = "0#" & nombre_form
            newTab.Text = nombre_form
            newTab.Tag = Me.Tag
            newTab.Visible = False
            tc_inicio.TabPages.Add(newTab)
            tc_inicio.SelectedIndex = newTab.TabIndex
            Dim form_actualizar_personal_fichaje As New Cierre_mensual
            form_actualizar_personal_fichaje = New Cierre_mensual
            ' A form must stop being top-level before it can be added as a child control; Windows
            ' Forms throws when a top-level form is added to a control.
            form_actualizar_personal_fichaje.TopLevel = False
            form_actualizar_personal_fichaje.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            newTab.Controls.Add(form_actualizar_personal_fichaje)
            ' The session values are set after the form is added but before Show, so they are
            ' already in place when its Load event runs.
            form_actualizar_personal_fichaje._auth_id = _auth_id
            form_actualizar_personal_fichaje._permisos = _permisos
            form_actualizar_personal_fichaje._permisos_cptcn = _permisos_cptcn
            form_actualizar_personal_fichaje.id_asunto_ = id_asunto_
            form_actualizar_personal_fichaje.id_cliente_ = id_cliente_
            form_actualizar_personal_fichaje.Show()
            form_actualizar_personal_fichaje.WindowState = FormWindowState.Maximized
            form_actualizar_personal_fichaje.Focus()
        Else
            ' The existing tab is found by its Text, not by the "0#" Name given when it was
            ' created.
            For Each pestaña As TabPage In tc_inicio.TabPages
                If pestaña.Text = "Cierre_mensual" Then
                    Dim i_ As String = pestaña.TabIndex
                    tc_inicio.SelectedIndex = i_
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Opens Listado as its own top-level window rather than in a tab. It receives _permisos but
    ''' not _permisos_cptcn.
    ''' </summary>
    Public Sub abrir_configurar_listado()
        Dim nombre_form As String = "Listado"

        Dim panel As New Panel_Inicio
        _permisos_cptcn = panel.recuperar_permisos_cptcn(_auth_id)
        If _permisos_cptcn.Contains(nombre_form) = False Then
            MsgBox("No tiene acceso a " & nombre_form)
            Exit Sub
        End If

        Dim form_comision_per As New Listado
        form_comision_per.TopLevel = True
        form_comision_per._auth_id = _auth_id
        form_comision_per._permisos = _permisos
        form_comision_per.id_asunto_ = id_asunto_
        form_comision_per.id_cliente_ = id_cliente_
        form_comision_per.Show()
    End Sub

    ''' <summary>
    ''' Saves, updates or passes mode 2 for an assignment, using the combos, NumericUpDown and
    ''' buttons that share the clicked button's parent panel.
    ''' </summary>
    Public Sub gestionar_listados(sender As Button, ByVal e As System.EventArgs)

        Dim boton As New Button
        boton = sender

        Dim tc_inicio As New TabControl
        tc_inicio = seleccionar_tcinicio(spc_gestion_principal)
        Dim newTab As New TabPage
        newTab = seleccionar_tabpage_activo(tc_inicio)

        Dim conscapt As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        ' The tab Name is converted implicitly to Integer, so a non-numeric name throws
        ' InvalidCastException.
        Dim empleado As Integer = newTab.Name
        ' -1 and "#" mean "not chosen". subperiodo is tested at the subperiod branch, and the
        ' dates in the clamping steps. reserva stays 0 unless the button's name says otherwise.
        Dim listado As Integer = -1
        Dim proceso_seleccion As Integer = -1
        Dim subperiodo As Integer = -1
        Dim turno As Integer = -1
        Dim inicio_obra As String = "#"
        Dim fin_obra As String = "#"
        Dim categoria As Integer = -1
        Dim subcapitulo As Integer = -1
        Dim jornada As Decimal = -1
        Dim vinculacion As Integer = -1
        Dim reserva As Integer = 0
        ' This initial value is always replaced below by 2 (subperiod chosen) or 3 (dates from the
        ' buttons).
        Dim estado_listado As String = 1

        ' Reads the employee's rows that are not soft-deleted and whose end has not passed. The
        ' window sums add a total per employee and per process to every row. Example: rows of 40%
        ' and 30% in process A and 20% in process B give total_jornada 90 on every row, and
        ' total_proc_sel 70 on the A rows and 20 on the B row. The A rows sort first.
        Dim consulta_existe_listado As String = "SELECT l.id_listado, l.id_proceso_seleccion, l.id_turno, l.id_categoria, l.id_subcapitulo, l.porcentaje_jornada, l.inicio, l.fin, 
l.id_vinculacion, l.tipo_periodo, l.reserva, SUM(l.porcentaje_jornada) over w as total_jornada, SUM(l.porcentaje_jornada) over w1 as total_proc_sel 
FROM cptcn_listados as l WHERE l.f_eliminar IS NULL AND l.fin >= NOW() AND l.cod_empleado = " & empleado & " 
window w as (PARTITION BY l.cod_empleado), w1 as (PARTITION BY l.cod_empleado, l.id_proceso_seleccion) ORDER BY total_proc_sel DESC, l.id_proceso_seleccion ASC, l.porcentaje_jornada DESC"
        Dim existe_listado As Boolean
        existe_listado = existe_consulta(consulta_existe_listado)

        Dim tlp_contenedor As New TableLayoutPanel
        tlp_contenedor = boton.Parent
        ' Combos are matched by a fragment of their name. The ElseIf chain means the first
        ' fragment that matches wins, and a combo with empty text leaves its variable at -1. The
        ' fragment "subperido" is used as it stands.
        For Each comb As ComboBox In ObtenerControles(Of ComboBox)(tlp_contenedor)
            If comb.Name.Contains("proceso_seleccion") And comb.Text.Length > 0 Then
                proceso_seleccion = comb.SelectedValue
            ElseIf comb.Name.Contains("turno") And comb.Text.Length > 0 Then
                turno = comb.SelectedValue
            ElseIf comb.Name.Contains("categoria") And comb.Text.Length > 0 Then
                categoria = comb.SelectedValue
            ElseIf comb.Name.Contains("subcapitulo") And comb.Text.Length > 0 Then
                subcapitulo = comb.SelectedValue
            ElseIf comb.Name.Contains("subperido") And comb.Text.Length > 0 Then
                subperiodo = comb.SelectedValue
            ElseIf comb.Name.Contains("vinculacion") And comb.Text.Length > 0 Then
                vinculacion = comb.SelectedValue
            End If
        Next

        ' If several NumericUpDown controls contain "jornada", the last one visited sets the
        ' value.
        For Each numup As NumericUpDown In ObtenerControles(Of NumericUpDown)(tlp_contenedor)
            If numup.Name.Contains("jornada") Then
                jornada = numup.Value
            End If
        Next

        Dim fecha_inicio_proceso As String
        ' Characteristics 1 and 2 of the process are used below as its start and end bounds.
        fecha_inicio_proceso = conscapt.consulta_string("SELECT valor FROM cptcn_datos_caracteristicas_proceso_seleccion WHERE f_eliminar IS NULL AND id_caracteristica = 1 AND id_proceso_seleccion = " & proceso_seleccion, "valor")

        Dim fecha_fin_proceso As String
        fecha_fin_proceso = conscapt.consulta_string("SELECT valor FROM cptcn_datos_caracteristicas_proceso_seleccion WHERE f_eliminar IS NULL AND id_caracteristica = 2 AND id_proceso_seleccion = " & proceso_seleccion, "valor")

        ' A chosen subperiod fixes both dates from its own row. Otherwise the dates come from the
        ' button captions.
        If subperiodo <> -1 Then
            Dim inicio_obra_conscapt As String = conscapt.consulta_string("SELECT f_inicio FROM cptcn_subperiodos WHERE f_eliminar IS NULL AND id_subperiodo = " & subperiodo, "f_inicio")
            Dim fin_obra_conscapt As String = conscapt.consulta_string("SELECT f_fin FROM cptcn_subperiodos WHERE f_eliminar IS NULL AND id_subperiodo = " & subperiodo, "f_fin")

            inicio_obra = inicio_obra_conscapt
            fin_obra = fin_obra_conscapt

            estado_listado = 2
        Else
            For Each boton_obra As Button In ObtenerControles(Of Button)(tlp_contenedor)
                If boton_obra.Name.Contains("inicio_obra") Then
                    If boton_obra.Text.Contains("_") Then
                        ' Takes the second "_"-separated segment of the caption. A caption without
                        ' "_" leaves the date at "#".
                        inicio_obra = boton_obra.Text.Split("_")(1)
                    End If
                ElseIf boton_obra.Name.Contains("fin_obra") Then
                    If boton_obra.Text.Contains("_") Then
                        fin_obra = boton_obra.Text.Split("_")(1)
                    End If
                End If
            Next

            estado_listado = 3
        End If

        ' CDate parses the stored end text, and unparsable text throws. This check runs before
        ' anything is written.
        If Now > CDate(fecha_fin_proceso) Then
            MsgBox("El proceso se encuentra finalizado. Proceso cancelado")
            Exit Sub
        End If

        ' The dates are compared as text, not as dates. An unset or earlier start is replaced by
        ' the process start, and a button caption is rewritten only if it already contains "_".
        If inicio_obra = "#" Or inicio_obra < fecha_inicio_proceso Then
            inicio_obra = fecha_inicio_proceso
            For Each boton_obra As Button In ObtenerControles(Of Button)(tlp_contenedor)
                If boton_obra.Name.Contains("inicio_obra") Then
                    If boton_obra.Text.Contains("_") Then
                        boton_obra.Text = "Inicio_obra_" & inicio_obra
                    End If
                End If
            Next
        End If

        ' Same clamping for the end: an unset or later end becomes the process end.
        If fin_obra = "#" Or fin_obra > fecha_fin_proceso Then
            fin_obra = fecha_fin_proceso
            For Each boton_obra As Button In ObtenerControles(Of Button)(tlp_contenedor)
                If boton_obra.Name.Contains("fin_obra") Then
                    If boton_obra.Text.Contains("_") Then
                        boton_obra.Text = "Fin_obra_" & fin_obra
                    End If
                End If
            Next
        End If

        ' The reserve flag comes from the clicked button's name, not from any control in the
        ' panel.
        If boton.Name.Contains("reserva") Then
            reserva = 1
        End If

        ' With no current rows, the assignment is inserted with no overlap or percentage check.
        If existe_listado = False Then
            insertar_listado(0, listado, empleado, proceso_seleccion, subperiodo, inicio_obra, fin_obra, turno, categoria, subcapitulo, jornada, vinculacion, reserva, estado_listado)
            actualizar_elemento_ficha_individual(12)
        Else
            Dim dt_exist_listados As New DataTable
            ' The same query is run again, this time for its rows.
            dt_exist_listados = conscapt.consulta_datatable(consulta_existe_listado)
            Dim existia As Boolean = True

            Dim htListados As New ArrayList
            ' Each row becomes a Hashtable. total_subcap holds that row's own porcentaje_jornada,
            ' not a sum.
            For Each row In dt_exist_listados.Rows
                Dim hashResul As New Hashtable
                hashResul.Add("id_proceso_seleccion", row("id_proceso_seleccion"))
                hashResul.Add("id_subcapitulo", row("id_subcapitulo"))
                hashResul.Add("total_subcap", row("porcentaje_jornada"))
                hashResul.Add("total_proc_sel", row("total_proc_sel"))
                hashResul.Add("total_jornada", row("total_jornada"))
                hashResul.Add("inicio", row("inicio"))
                hashResul.Add("fin", row("fin"))
                hashResul.Add("reserva", row("reserva"))

                htListados.Add(hashResul)
            Next

            Dim listadosDeterminado As New ArrayList
            Dim hastListadosDeterminado As New Hashtable
            ' Keeps only the rows of the process being saved.
            For Each listad_ht As Hashtable In htListados
                Dim id_proceso_selecc_ As Integer = listad_ht("id_proceso_seleccion")
                If proceso_seleccion = id_proceso_selecc_ Then
                    listadosDeterminado.Add(listad_ht)
                End If
            Next

            Dim a_ListadosPorSubcap As New ArrayList
            ' hastListadosDeterminado ends as the last row matching the subcapitulo. With no match
            ' it stays the empty Hashtable created above.
            For Each listad_ht As Hashtable In listadosDeterminado
                Dim existeSubcap As Integer = listad_ht("id_subcapitulo")
                If subcapitulo = existeSubcap Then
                    hastListadosDeterminado = listad_ht
                    a_ListadosPorSubcap.Add(hastListadosDeterminado)
                End If
            Next

            ' No current row for this process and subcapitulo, so a new row is inserted.
            If a_ListadosPorSubcap.Count = 0 Then
                If coincidir_periodo_listado(dt_exist_listados, inicio_obra, fin_obra) = True Then
                    Dim respuestaNo As MsgBoxResult = MsgBox("El periodo indicado se superpone con el existente en otro proceso ya guardado. Desea continuar? Si acepta se guardará un registro con su autorizacion a superponer periodos", vbYesNo)
                    If respuestaNo = MsgBoxResult.Yes Then
                        ' The answer is logged before any percentage check, so a Yes is recorded
                        ' even when the save is then refused at the 100% check.
                        conscapt.ejecutar_insert("INSERT INTO cptcn_autorizacion_coincidir_periodo (e_crear, f_crear, id_proceso_seleccion, cod_empleado, inicio, fin, respuesta) 
VALUES(" & _auth_id & ", Now(), " & proceso_seleccion & ", " & empleado & ", '" & MySqlHelper.EscapeString(inicio_obra) & "', '" & MySqlHelper.EscapeString(fin_obra) & "', 'Yes')")
                        If listadosDeterminado.Count > 0 Then
                            ' This fills the empty Hashtable. total_proc_sel comes from the first
                            ' row of this process. total_jornada comes from the first row of all,
                            ' which equals every row's value because that window partitions by
                            ' employee only.
                            hastListadosDeterminado("total_proc_sel") = CType(listadosDeterminado(0), Hashtable)("total_proc_sel")
                        End If
                        If htListados.Count > 0 Then
                            hastListadosDeterminado("total_jornada") = CType(htListados(0), Hashtable)("total_jornada")
                        End If
                        ' Only exactly 100 blocks the save. With no rows for this process the key
                        ' is absent, so the value is Nothing and the save proceeds.
                        If hastListadosDeterminado("total_proc_sel") = 100 Then
                            MsgBox("No puede asignar mas del 100% de jornada en el periodo indicado")
                            Exit Sub
                        Else
                            ' Caps the request at the remaining share, without a message. Example:
                            ' total 70 with a request of 50 saves 30.
                            If jornada > (100 - hastListadosDeterminado("total_jornada")) Then
                                jornada = (100 - hastListadosDeterminado("total_jornada"))
                            End If
                            insertar_listado(0, listado, empleado, proceso_seleccion, subperiodo, inicio_obra, fin_obra, turno, categoria, subcapitulo, jornada, vinculacion, reserva, estado_listado)
                            actualizar_elemento_ficha_individual(12)
                        End If
                    Else
                        ' A No answer is logged and nothing is saved.
                        conscapt.ejecutar_insert("INSERT INTO cptcn_autorizacion_coincidir_periodo (e_crear, f_crear, id_proceso_seleccion, cod_empleado, inicio, fin, respuesta) 
VALUES(" & _auth_id & ", Now(), " & proceso_seleccion & ", " & empleado & ", '" & MySqlHelper.EscapeString(inicio_obra) & "', '" & MySqlHelper.EscapeString(fin_obra) & "', 'No')")
                        Exit Sub
                    End If
                Else
                    ' With no overlap, the row is inserted without capping the workday.
                    insertar_listado(0, listado, empleado, proceso_seleccion, subperiodo, inicio_obra, fin_obra, turno, categoria, subcapitulo, jornada, vinculacion, reserva, estado_listado)
                    actualizar_elemento_ficha_individual(12)
                End If

            Else
                ' A zero workday on an existing process and subcapitulo calls insertar_listado in
                ' mode 2 with that row's id.
                If jornada = 0 Then
                    ' Integer.Parse throws if the lookup returns text that is not a number.
                    listado = Integer.Parse(conscapt.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND cod_empleado = " & empleado & " AND id_subcapitulo = " & subcapitulo & " AND id_proceso_seleccion = " & proceso_seleccion, "id_listado"))
                    insertar_listado(2, listado, empleado, proceso_seleccion, subperiodo, inicio_obra, fin_obra, turno, categoria, subcapitulo, jornada, vinculacion, reserva, estado_listado)
                    actualizar_elemento_ficha_individual(12)
                Else
                    ' A non-zero workday updates the existing row in mode 1.
                    Dim coinciden As Boolean = coincidir_periodo_listado(dt_exist_listados, inicio_obra, fin_obra)
                    If coinciden = True Then
                        Dim respuestaSi As MsgBoxResult = MsgBox("El periodo indicado se superpone con el existente en otro proceso ya guardado. Desea continuar? Si acepta se guardará un registro con su autorizacion a superponer periodos", vbYesNo)
                        If respuestaSi = MsgBoxResult.Yes Then
                            conscapt.ejecutar_insert("INSERT INTO cptcn_autorizacion_coincidir_periodo (e_crear, f_crear, id_proceso_seleccion, cod_empleado, inicio, fin, respuesta) 
VALUES(" & _auth_id & ", Now(), " & proceso_seleccion & ", " & empleado & ", '" & MySqlHelper.EscapeString(inicio_obra) & "', '" & MySqlHelper.EscapeString(fin_obra) & "', 'Yes')")

                            ' The row's old share is swapped for the new one: total minus old plus
                            ' new must not pass 100. Example: 80 - 30 + 50 = 100 is saved, but a
                            ' request of 60 gives 110. In that case nothing is saved and no
                            ' message is shown, although the authorization was already logged.
                            If Not hastListadosDeterminado("total_jornada") - hastListadosDeterminado("total_subcap") + jornada > 100 Then
                                listado = Integer.Parse(conscapt.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND cod_empleado = " & empleado & " AND id_subcapitulo = " & subcapitulo & " AND id_proceso_seleccion = " & proceso_seleccion, "id_listado"))
                                ' Mode 1 receives -1 for the process and the subcapitulo instead
                                ' of the chosen values.
                                insertar_listado(1, listado, empleado, -1, subperiodo, inicio_obra, fin_obra, turno, categoria, -1, jornada, vinculacion, reserva, estado_listado)
                                actualizar_elemento_ficha_individual(12)
                            End If
                        Else
                            conscapt.ejecutar_insert("INSERT INTO cptcn_autorizacion_coincidir_periodo (e_crear, f_crear, id_proceso_seleccion, cod_empleado, inicio, fin, respuesta) 
VALUES(" & _auth_id & ", Now(), " & proceso_seleccion & ", " & empleado & ", '" & MySqlHelper.EscapeString(inicio_obra) & "', '" & MySqlHelper.EscapeString(fin_obra) & "', 'No')")
                            Exit Sub
                        End If
                    Else
                        ' With no overlap, the update runs without the 100% check.
                        listado = Integer.Parse(conscapt.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND cod_empleado = " & empleado & " AND id_subcapitulo = " & subcapitulo & " AND id_proceso_seleccion = " & proceso_seleccion, "id_listado"))
                        insertar_listado(1, listado, empleado, -1, subperiodo, inicio_obra, fin_obra, turno, categoria, -1, jornada, vinculacion, reserva, estado_listado)
                        actualizar_elemento_ficha_individual(12)
                    End If
                End If
            End If

        End If

    End Sub
#End Region


End Class
