' Loads the individual listing record for one employee and lets the user set a start date for
' several employees at once. On load it checks the user's permission for "Ficha listado" and fills
' the lookup combos from the database. It then applies the preset values held in hsh, fills the
' casero and conductor combos for the resulting process, and copies the stored cptcn_listados row
' into the controls. The process and branch handlers are detached while their combos are filled
' and reattached before the presets are applied, so setting a process reloads the subchapters. The
' start-date button writes the chosen date to the listing row of each checked employee node in the
' calling form's tree for the current process.
Imports MySqlConnector
Imports Renci.SshNet
Imports System.Data.SqlClient
Imports System.DirectoryServices.ActiveDirectory
Imports DataGridViewAutoFilter

Partial Public Class Listado
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The order of steps matters: combos are filled first, then presets are applied, which may set
    ''' id_proceso_seleccion. The casero and conductor combos come next because their queries use
    ''' that id, and the stored listing row is read last so its values land on combos that are
    ''' already filled.
    ''' </summary>
    Private Sub Listado_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim nombre As String = "Ficha listado"
        Dim panel As New Panel_Inicio
        _permisos_cptcn = panel.recuperar_permisos_cptcn(_auth_id)
        If _permisos_cptcn.Contains(nombre) Then
            Dim consultas_captador As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
            ' With these handlers detached, filling cb_proceso_seleccion and cb_rama cannot
            ' trigger the subchapter reload or the branch handler before every combo has its data.
            RemoveHandler cb_proceso_seleccion.SelectedIndexChanged, AddressOf cb_proceso_seleccion_SelectedIndexChanged
            RemoveHandler cb_rama.SelectedIndexChanged, AddressOf cb_rama_SelectedIndexChanged

            ' The form is identified by the employee: Name is the employee's name, Tag is the
            ' code, and the caption reads like "name (123)".
            Me.Name = empleado
            Me.Text = empleado & " (" & cod_empleado & ")"
            Me.Tag = cod_empleado
            'iniciar combos
            Dim dtb_proceso_seleccion As New DataTable
            dtb_proceso_seleccion = consultas_captador.consulta_datatable("SELECT id_proceso_seleccion as codigo, cod_proceso_seleccion as nombre FROM cptcn_proceso_seleccion WHERE visible = '1' AND f_eliminar IS NULL")
            cargar_combobox(cb_proceso_seleccion, dtb_proceso_seleccion)

            Dim dtb_tipo_estructura As New DataTable
            dtb_tipo_estructura = consultas_captador.consulta_datatable("SELECT id_elemento_estructura_listado as codigo, cod_elemento_estructura_listado as nombre FROM cptcn_2_elementos_estructura_listado WHERE f_eliminar IS NULL")
            cargar_combobox(cb_estructura, dtb_tipo_estructura)

            Dim dtb_categoria As New DataTable
            dtb_categoria = consultas_captador.consulta_datatable("SELECT id_categoria as codigo, descripcion as nombre FROM cptcn_categorias WHERE f_eliminar IS NULL")
            cargar_combobox(cb_categoria, dtb_categoria)

            Dim dtb_turnos As New DataTable
            dtb_turnos = consultas_captador.consulta_datatable("SELECT id_turno as codigo, cod_turno as nombre FROM cptcn_turnos WHERE f_eliminar IS NULL")
            cargar_combobox(cb_turno, dtb_turnos)

            Dim dtb_ramas As New DataTable
            ' Only distinct rama names are selected, with no code column, so this combo is filled
            ' by name alone and is later set through its Text.
            dtb_ramas = consultas_captador.consulta_datatable("SELECT DISTINCT v.rama as nombre FROM excel_puestos_solvirel as v LEFT JOIN fr_ramas as r on r.rama=v.rama;")
            cargar_combobox_solonombre(cb_rama, dtb_ramas)

            Dim dtb_delegaciones As New DataTable
            ' Lists only delegations of companies 1 and 3 whose type is not 'Eliminada', with the
            ' names upper-cased.
            dtb_delegaciones = consultas_captador.consulta_datatable("SELECT DISTINCT id_delegacion as codigo, ucase(delegacion) as nombre FROM delegaciones WHERE id_empresa IN(1,3) AND cod_tipo NOT IN('Eliminada');")
            cargar_combobox(cb_delegacion, dtb_delegaciones)

            AddHandler cb_proceso_seleccion.SelectedIndexChanged, AddressOf cb_proceso_seleccion_SelectedIndexChanged
            AddHandler cb_rama.SelectedIndexChanged, AddressOf cb_rama_SelectedIndexChanged

            'Aplicar proceso de seleccion/estructura/categoria/turno
            Dim array_campos_vacios As New ArrayList
            ' Every key in hsh is recorded in array_campos_vacios, whatever its value, so that
            ' combos whose key is absent can be cleared after the loop.
            For Each xx As DictionaryEntry In hsh
                array_campos_vacios.Add(xx.Key)
                ' A value of zero or less is skipped, and the combo keeps whatever selection it
                ' already had.
                If Not xx.Value <= 0 Then
                    ' Setting the process fires its handler again (re-added above), and that
                    ' handler reloads cb_subcapitulo. The subcapitulo value is applied again right
                    ' after the process, since Hashtable enumeration order is not fixed.
                    If xx.Key = "proceso_seleccion" Then
                        cb_proceso_seleccion.SelectedValue = xx.Value
                        If hsh.ContainsKey("subcapitulo") AndAlso Not hsh("subcapitulo") <= 0 Then cb_subcapitulo.SelectedValue = hsh("subcapitulo")
                        ' id_proceso_seleccion changes only when the preset process is positive.
                        ' Otherwise it keeps its earlier value, and that value feeds the casero
                        ' and conductor queries below.
                        id_proceso_seleccion = xx.Value
                    ElseIf xx.Key = "elemento_estructura_listado" Then
                        cb_estructura.SelectedValue = xx.Value
                    ElseIf xx.Key = "subcapitulo" Then
                        cb_subcapitulo.SelectedValue = xx.Value
                    ElseIf xx.Key = "categoria" Then
                        cb_categoria.SelectedValue = xx.Value
                    ElseIf xx.Key = "turno" Then
                        cb_turno.SelectedValue = xx.Value
                    End If
                End If
            Next
            'Cargar combo_casero y conductor
            RemoveHandler cb_casero.SelectedIndexChanged, AddressOf cb_casero_SelectedIndexChanged
            ' Both handlers stay detached while the combos are filled and their text is reset, so
            ' neither handler fires during loading.
            RemoveHandler cb_conductor.SelectedIndexChanged, AddressOf cb_conductor_SelectedIndexChanged
            Dim dtb_cod_casero As New DataTable
            ' Lists employees whose casero value contains "#<process id>#s". With process 12 this
            ' is LIKE '%#12#s%', so "112#s" does not match.
            dtb_cod_casero = consultas_captador.consulta_datatable("SELECT DISTINCT l.cod_empleado as codigo, e.nombre_completo as nombre FROM cptcn_listados as l LEFT JOIN empleados as e on e.cod_empleado=l.cod_empleado 
WHERE l.f_eliminar IS NULL AND l.casero LIKE '%#" & id_proceso_seleccion & "#s%';")
            cargar_combobox(cb_casero, dtb_cod_casero)
            ' The displayed text is cleared so that no employee appears selected until the stored
            ' listing row picks one.
            cb_casero.ResetText()

            Dim dtb_cod_conductor As New DataTable
            dtb_cod_conductor = consultas_captador.consulta_datatable("SELECT DISTINCT l.cod_empleado as codigo, e.nombre_completo as nombre FROM cptcn_listados as l LEFT JOIN empleados as e on e.cod_empleado=l.cod_empleado 
WHERE l.f_eliminar IS NULL AND l.conductor LIKE '%#" & id_proceso_seleccion & "#s%';")
            cargar_combobox(cb_conductor, dtb_cod_conductor)
            cb_conductor.ResetText()
            AddHandler cb_casero.SelectedIndexChanged, AddressOf cb_casero_SelectedIndexChanged
            AddHandler cb_conductor.SelectedIndexChanged, AddressOf cb_conductor_SelectedIndexChanged

            ' A combo is cleared only when its key is missing from hsh. A key that is present with
            ' a value of zero or less does not clear its combo here.
            If Not array_campos_vacios.Contains("elemento_estructura_listado") Then
                cb_estructura.SelectedIndex = -1
            End If
            If Not array_campos_vacios.Contains("subcapitulo") Then
                cb_subcapitulo.SelectedIndex = -1
            End If
            If Not array_campos_vacios.Contains("categoria") Then
                cb_categoria.SelectedIndex = -1
            End If
            If Not array_campos_vacios.Contains("turno") Then
                cb_turno.SelectedIndex = -1
            End If
            'cargar valores de la ficha individual
            lb_puesto_gestoria.Text = "Puesto_solvirel: " & consultas_captador.consulta_string("SELECT concat(puesto_solvirel, ' (', id_puesto, ')') as puesto_solvirel FROM excel_empleados_categoria_superior WHERE id_empleado = " & cod_empleado, "puesto_solvirel")
            ' The position stored on the listing takes priority. The position shown in the label
            ' is used only when the listing has no id_puesto.
            Dim id_puesto_listado As String = consultas_captador.consulta_string("SELECT id_puesto FROM cptcn_listados WHERE id_listado = " & id_listado, "id_puesto")
            If id_puesto_listado <> "" Then
                Dim rama As String = consultas_captador.consulta_string("SELECT rama FROM excel_puestos_solvirel WHERE id_puesto = " & id_puesto_listado, "rama")
                Dim especialidad As String = consultas_captador.consulta_string("SELECT especialidad FROM excel_puestos_solvirel WHERE id_puesto = " & id_puesto_listado, "especialidad")
                ' cb_rama's handler is attached again at this point, so a change of selection
                ' caused by setting its Text can raise cb_rama_SelectedIndexChanged before
                ' especialidad and puesto are set.
                cb_rama.Text = rama
                cb_especialidad.Text = especialidad
                cb_puesto.SelectedValue = id_puesto_listado
            Else
                ' When the query returns nothing, the label holds only the prefix. Otherwise it
                ' reads like "Puesto_solvirel: name (34)", and the id inside the brackets is used.
                If lb_puesto_gestoria.Text <> "Puesto_solvirel: " Then
                    Dim id_puesto_ As Integer = id_dato(lb_puesto_gestoria.Text)
                    Dim rama As String = consultas_captador.consulta_string("SELECT rama FROM excel_puestos_solvirel WHERE id_puesto = " & id_puesto_, "rama")
                    Dim especialidad As String = consultas_captador.consulta_string("SELECT especialidad FROM excel_puestos_solvirel WHERE id_puesto = " & id_puesto_, "especialidad")
                    cb_rama.Text = rama
                    cb_especialidad.Text = especialidad
                    cb_puesto.SelectedValue = id_puesto_
                End If

            End If
            lb_confirmado.Text = consultas_captador.consulta_string("SELECT confirmado FROM cptcn_listados WHERE id_listado = " & id_listado, "confirmado")
            ' An empty result is shown as "Sin Información" rather than left blank.
            lb_confirmado.Text = IIf(lb_confirmado.Text = "", "Sin Información", lb_confirmado.Text)
            Dim dt_listado As New DataTable
            dt_listado = consultas_captador.consulta_datatable("SELECT * FROM cptcn_listados WHERE id_listado = " & id_listado)
            ' The query filters on a single id_listado. If it returns more than one row, each
            ' later row overwrites the controls set by the previous one.
            For Each fila_ As DataRow In dt_listado.Rows
                ' A visible_excel of 0 stores Tag 0 with image "mono_ve", and a value of 1 stores
                ' Tag 1 with "mono_no_ve". Any other value leaves the button unchanged.
                If fila_("visible_excel") = 0 Then
                    bt_visible_excel.Tag = 0
                    Dim desc_profesion As String = "mono_ve"
                    bt_visible_excel.BackgroundImage = My.Resources.ResourceManager.GetObject(desc_profesion)
                    bt_visible_excel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
                ElseIf fila_("visible_excel") = 1 Then
                    bt_visible_excel.Tag = 1
                    Dim desc_profesion As String = "mono_no_ve"
                    bt_visible_excel.BackgroundImage = My.Resources.ResourceManager.GetObject(desc_profesion)
                    bt_visible_excel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
                End If
                ' Null dates leave the pickers in their current state. A non-null inicio is parsed
                ' from its value, while fin is assigned directly.
                If Not IsDBNull(fila_("inicio")) Then
                    dtp_inicio.Format = DateTimePickerFormat.[Short]
                    dtp_inicio.Value = Date.Parse(fila_("inicio"))
                End If
                If Not IsDBNull(fila_("fin")) Then
                    dtp_fin.Format = DateTimePickerFormat.[Short]
                    dtp_fin.Value = fila_("fin")
                End If
                If Not IsDBNull(fila_("observaciones_listado")) Then
                    tb_observaciones_listado.Text = fila_("observaciones_listado")
                End If
                If Not IsDBNull(fila_("zona")) Then
                    tb_zona.Text = fila_("zona")
                End If
                ' The last character decides yes or no, and the code is the text before the first
                ' '#'. For example, "345#12#s" ends in "s", so the yes button is checked, and 345
                ' is selected in cb_casero.
                If Not IsDBNull(fila_("casero")) Then
                    If fila_("casero").ToString().Substring(fila_("casero").ToString().Length - 1, 1) = "s" Then
                        rb_casero_si.BackColor = Color.PaleGreen
                        rb_casero_si.Checked = True
                        rb_casero_no.BackColor = SystemColors.Control
                    Else
                        rb_casero_no.BackColor = Color.PaleGreen
                        rb_casero_no.Checked = True
                        rb_casero_si.BackColor = SystemColors.Control
                    End If
                    Dim codigo_casero As Integer = Integer.Parse(fila_("casero").ToString().Split("#")(0))
                    cb_casero.SelectedValue = codigo_casero
                End If
                If Not IsDBNull(fila_("conductor")) Then
                    If fila_("conductor").ToString().Substring(fila_("conductor").ToString().Length - 1, 1) = "s" Then
                        rb_conductor_si.BackColor = Color.PaleGreen
                        rb_conductor_si.Checked = True
                        rb_conductor_no.BackColor = SystemColors.Control
                        ' The vehicle button turns green whenever conductor is non-null, with
                        ' either flag. It returns to the control color only when conductor is
                        ' null.
                        bt_vehiculo.BackColor = Color.PaleGreen
                    Else
                        rb_conductor_no.BackColor = Color.PaleGreen
                        rb_conductor_no.Checked = True
                        rb_conductor_si.BackColor = SystemColors.Control
                        bt_vehiculo.BackColor = Color.PaleGreen
                    End If
                    Dim codigo_conductor As Integer = Integer.Parse(fila_("conductor").ToString().Split("#")(0))
                    ' The driver's code is shown in a label and is not selected in cb_conductor.
                    lb_conductor.Text = codigo_conductor
                Else
                    bt_vehiculo.BackColor = SystemColors.Control
                End If
                ' A non-null incorporado turns the button green and changes its text so that it
                ' offers to remove the mark.
                If Not IsDBNull(fila_("incorporado")) Then
                    bt_incorporado.BackColor = Color.PaleGreen
                    bt_incorporado.Text = "Quitar Incorporado"
                End If
            Next

            ' The first non-null source wins: the cptcn_categorias_jr delegation, then the home
            ' delegation, then the management delegation with no end date, and finally the
            ' delegation of the contribution account for the employee's latest contract by f_alta.
            Dim id_delegacion_actual As String = consultas_captador.consulta_string("WITH cc as (SELECT hc.cod_empleado, ccc.id_delegacion 
FROM historico_contratos as hc LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion 
LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha 
FROM historico_contratos AS hc2 WHERE hc2.cod_empleado = hc.cod_empleado)) 
SELECT DISTINCT e.cod_empleado, 
IFNULL(jr.id_delegacion, IFNULL(e.id_delegacion_domicilio, IFNULL(g.id_delegacion, cc.id_delegacion))) as id_delegacion	
FROM  empleados as e 
LEFT JOIN cptcn_categorias_jr AS jr on jr.cod_empleado=e.cod_empleado AND jr.f_eliminar IS NULL 
LEFT JOIN empleados_dlg_gestion AS g ON g.id_empleado=e.cod_empleado AND g.f_fin IS NULL LEFT JOIN cc ON cc.cod_empleado=e.cod_empleado
WHERE e.cod_empleado = " & cod_empleado, "id_delegacion")
            If id_delegacion_actual <> "" Then
                cb_delegacion.SelectedValue = id_delegacion_actual
            Else
                ' With no delegation found, the user is warned and cb_delegacion keeps its current
                ' selection.
                MsgBox("Empleado sin delegación asignada")
            End If
            ' Fills dtg_procesos_activos with the individual-record element whose id is 12.
            actualizar_elemento_ficha_individual(12)
        Else
            MsgBox("No tiene acceso a " & nombre)
        End If

    End Sub

    ''' <summary>
    ''' Runs on every change of process, including the one caused by the preset in Load. It reloads
    ''' cb_subcapitulo with the subchapters of the selected process.
    ''' </summary>
    Private Sub cb_proceso_seleccion_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_proceso_seleccion.SelectedIndexChanged
        Dim consultas_captador As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dtb_subcapitulo As New DataTable
        dtb_subcapitulo = consultas_captador.consulta_datatable("SELECT id_subcapitulo as codigo, cod_subcapitulo as nombre FROM cptcn_subcapitulos WHERE id_proceso_seleccion = " & cb_proceso_seleccion.SelectedValue & " AND f_eliminar IS NULL")
        cargar_combobox(cb_subcapitulo, dtb_subcapitulo)
    End Sub


    ''' <summary>
    ''' Reads the stored SQL text for the element. If several rows match, the last one wins, and if
    ''' none match the query text stays empty. Every occurrence of "replace" in that text is then
    ''' replaced by cod_empleado, so "... WHERE cod_empleado = replace" runs as "... = 123", and the
    ''' result is bound to the grid through a BindingSource.
    ''' </summary>
    Public Sub actualizar_elemento_ficha_individual(id_elemento_ficha_individual As Integer)
        Dim conn As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim dtb_elemento_ficha As New DataTable
        dtb_elemento_ficha = conn.consulta_datatable("SELECT * FROM cptcn_elementos_ficha_individual WHERE id_elemento_ficha_individual = " & id_elemento_ficha_individual)
        Dim cod_elemento_ficha_individual As String = ""
        Dim consulta As String = ""
        For Each fila_ As DataRow In dtb_elemento_ficha.Rows
            cod_elemento_ficha_individual = fila_("cod_elemento_ficha_individual")
            consulta = fila_("consulta")
        Next
        Dim dtb_elemento_fi As New DataTable
        dtb_elemento_fi = conn.consulta_datatable(consulta.ToString().Replace("replace", cod_empleado))
        Dim binding As New BindingSource
        binding.DataSource = dtb_elemento_fi
        dtg_procesos_activos.DataSource = binding
    End Sub

#Region "funciones fecha"
    ''' <summary>
    ''' A left click sets today's date in short format. A right click blanks the picker: a custom
    ''' format of a single space shows no text, and the value is set to MinDate, which bt_inicio
    ''' treats as having no start date.
    ''' </summary>
    Private Sub dtp_MouseDown(sender As Object, e As MouseEventArgs) Handles dtp_inicio.MouseDown, dtp_fin.MouseDown
        Dim dtp As DateTimePicker = DirectCast(sender, DateTimePicker)
        Select Case e.Button
            Case MouseButtons.Left
                dtp.Format = DateTimePickerFormat.[Short]
                dtp.Value = Date.Today
            Case MouseButtons.Right

                dtp.Format = DateTimePickerFormat.Custom
                dtp.CustomFormat = " "
                dtp.Value = dtp.MinDate
                MsgBox("fecha puesta a nulo")
        End Select
    End Sub
#End Region

#Region "funciones boton"
    Private Sub bt_inicio_Click(sender As Object, e As EventArgs) Handles bt_inicio.Click
        'añadir fecha de inicio a todos los empleados seleccionados
        Dim consultas_captador As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' A start equal to the picker's MinDate is stored as an empty string by the check just
        ' below. Otherwise it is sent as "yyyy-MM-dd".
        Dim inicio As String = IIf(dtp_inicio.Text = "", dtp_inicio.MinDate, dtp_inicio.Value.ToString("yyyy-MM-dd"))
        Dim dt As New DataTable
        ' A one-row table holding the start date, the acting user (e_crear) and the current time
        ' (f_crear) is the payload written to each selected listing row.
        dt.Columns.Add("inicio")
        dt.Columns.Add("e_crear")
        dt.Columns.Add("f_crear")
        If inicio = dtp_inicio.MinDate Then inicio = ""
        dt.Rows.Add(inicio, _auth_id, Now)
        'seleccionar arbol actual
        Dim treeview_actual As New TreeView
        ' Picks the calling form's TreeView whose Name equals the current process id. If none
        ' matches, treeview_actual stays an empty new tree.
        For Each c As Control In Me.ObtenerControles(Of TreeView)(formllamador)
            If c.Name = id_proceso_seleccion Then
                treeview_actual = DirectCast(c, TreeView)
                Exit For
            End If
        Next
        Dim contador_exito As Integer = 0
        Dim nodo_raiz_ As TreeNode
        For Each n As TreeNode In treeview_actual.Nodes
            ' The root is the top-level node tagged 0. If more than one node has that tag, the
            ' last one is used.
            If n.Tag = 0 Then
                nodo_raiz_ = n
            End If
        Next
        ' All nodes under the root are flattened into one list, and only the checked ones are
        ' kept. The process stops early when nothing is checked.
        Dim lista_hijos As List(Of TreeNode) = SeleccionPersonal.FlattenBreadth(nodo_raiz_)
        Dim lista_checkeados As New List(Of TreeNode)
        Dim checkeado_ As Boolean = False
        For Each n As TreeNode In lista_hijos
            If n.Checked Then
                checkeado_ = True
                lista_checkeados.Add(n)
            End If
        Next
        If checkeado_ = False Then
            MsgBox("Selecciona un empleado al menos")
            Exit Sub
        End If
        For Each n As TreeNode In lista_checkeados
            ' Only checked nodes tagged "1000" are written. The node's Name is the structure id
            ' used to find its live listing row for this process.
            If n.Tag = "1000" Then
                'update bbdd lista excel
                Dim id_listado_nodo As String = consultas_captador.consulta_string("SELECT id_listado FROM cptcn_listados WHERE id_proceso_seleccion = " & id_proceso_seleccion & " AND id_estructura = " & n.Name & " AND f_eliminar IS NULL", "id_listado")
                ' The id found, which may be empty, is passed to update_insert_select_tabla, and
                ' the id it returns replaces it.
                id_listado_nodo = consultas_captador.update_insert_select_tabla(dt, "cptcn_listados", "id_listado", id_listado_nodo)
                ' A returned id of 0 counts as failure and is not added to the count of
                ' successes.
                If id_listado_nodo <> 0 Then
                    contador_exito = contador_exito + 1
                End If
            End If
        Next
        ' The message reports how many rows were written. A count of zero is shown as a general
        ' error.
        If contador_exito > 0 Then
            MsgBox("Se ha añadido fecha inicio en el listado a " & contador_exito & " empleados")
        Else
            MsgBox("Error en el proceso")
        End If
    End Sub

#End Region


End Class
