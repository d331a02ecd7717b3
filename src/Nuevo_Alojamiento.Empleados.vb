' Builds the employee-picking panel of Nuevo_Alojamiento and the SQL text that fills it.
' anadir_tlp_empleado lays out a search text box, a hidden list under it, four image buttons and
' four filter buttons. An Empleado instance, built from a query's string results, handles the
' box's text and click events and the list's key events. Each filter handler finds that box and
' list by name in the clicked button's parent panel, replaces them, and binds a fresh Empleado to
' another query. The two query builders return MySQL text for a yyyy-MM-dd date, limited to
' contracts active on that date whose contribution centre has cod_empresa 100.
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Partial Public Class Nuevo_Alojamiento
    Inherits Form


    ''' <summary>
    ''' Returns a new 3-column, 4-row panel for the caller to place. The box and list are first
    ''' filled from consulta_empleados_alta, so the panel opens on the same data that the Alta
    ''' button later reloads.
    ''' </summary>
    Public Function anadir_tlp_empleado(ByVal col As Integer, ByVal fila As Integer) As TableLayoutPanel
        ' co is built from the form's id_asunto_, _auth_id and id_cliente_ fields; it creates the
        ' controls, runs the query and finds buttons for tooltips.
        Dim co As New ConsultasCaptador(CStr(id_asunto_), _auth_id, CStr(id_cliente_))
        Dim tlp As New TableLayoutPanel
        tlp.Location = New Point(1, 1)
        tlp.Name = "tlp_empleado"
        tlp.ColumnCount = 3
        tlp.RowCount = 4
        tlp.AutoSize = True
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        ' Percent styles are relative weights, so four rows of 1/4 each split the height evenly,
        ' 25% per row.
        For z As Integer = 0 To tlp.RowCount - 1
            tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tlp.RowCount))
        Next
        ' The weights 0.75, 0.05 and 0.2 add up to 1. Column 0 (box and list) gets 75% of the
        ' width, column 1 (image buttons) gets 5%, and column 2 (filters) gets 20%.
        For z As Integer = 0 To tlp.ColumnCount - 1
            If z = 2 Then
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.2))
            ElseIf z = 1 Then
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.05))
            Else
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.75))
            End If
        Next
        tlp.Dock = DockStyle.Fill
        Dim empleado As New TextBox
        Dim lista_empleado As New ListBox
        ' The names tb_empleado and lbx_empleado are load-bearing: every filter handler finds
        ' these controls by Name to swap them out.
        empleado = co.nuevo_objeto(2, "tb_empleado", "", "")
        lista_empleado = co.nuevo_objeto(9, "lbx_empleado", "", "")
        ' The list starts hidden, and no code here makes it visible again.
        lista_empleado.Visible = False
        ' The date is spliced into the SQL as yyyy-MM-dd text. That format orders the same way as
        ' the date itself, so the query's comparisons against f_alta and f_baja follow calendar
        ' order.
        Dim query As String = consulta_empleados_alta(Now.ToString("yyyy-MM-dd"))
        Dim datos As List(Of String) = co.consulta_lista_string(query)
        ' The Empleado object holds the result list and is reachable only through the three
        ' handler delegates below, so it lives as long as these controls do.
        Dim empleado_ev As New Empleado(CStr(id_asunto_), _auth_id, datos)
        AddHandler empleado.TextChanged, AddressOf empleado_ev.tb_TextChanged
        AddHandler empleado.Click, AddressOf empleado_ev.input_Click
        AddHandler lista_empleado.KeyUp, AddressOf empleado_ev.lista_autocomplete_KeyUp
        Dim bt_empleados_alta As New Button
        bt_empleados_alta = co.nuevo_objeto(5, "bt_empleados_alta", "Alta", "Ver solo los empleados dados de alta")
        AddHandler bt_empleados_alta.Click, AddressOf bt_empleados_alta_
        Dim bt_todos As New Button
        bt_todos = co.nuevo_objeto(5, "bt_todos", "Todos", "Ver todos los empleados de la base de datos")
        AddHandler bt_todos.Click, AddressOf bt_todos_
        Dim bt_directivos As New Button
        bt_directivos = co.nuevo_objeto(5, "bt_directivos", "Directivos", "Ver solo los Directivos")
        AddHandler bt_directivos.Click, AddressOf bt_directivos_
        Dim bt_empleados_portugal As New Button
        bt_empleados_portugal = co.nuevo_objeto(5, "bt_empleados_portugal", "Portugal", "Ver solo los empleados de Portugal")
        AddHandler bt_empleados_portugal.Click, AddressOf bt_empleados_portugal_
        Dim bt_empleado_si As New Button
        ' The four column-1 buttons have no caption and show an image fetched by resource name.
        ' GetObject returns Nothing for an unknown name, which would leave the button blank.
        bt_empleado_si = co.nuevo_objeto(5, "bt_seleccionar_empleado", "", "Añade el empleado beneficiario de la reserva")
        Dim nom_img = "nuevo_empleado"
        bt_empleado_si.BackgroundImage = My.Resources.ResourceManager.GetObject(nom_img)
        bt_empleado_si.BackgroundImageLayout = ImageLayout.Zoom
        bt_empleado_si.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_empleado_si.Click, AddressOf bt_seleccionar_empleado_
        Dim bt_empleado_solicitante As New Button
        bt_empleado_solicitante = co.nuevo_objeto(5, "bt_solicitante", "", "Añade el solicitante de la reserva, tanto para hoteles como para viajes")
        nom_img = "supervisor"
        bt_empleado_solicitante.BackgroundImage = My.Resources.ResourceManager.GetObject(nom_img)
        bt_empleado_solicitante.BackgroundImageLayout = ImageLayout.Zoom
        bt_empleado_solicitante.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_empleado_solicitante.Click, AddressOf bt_seleccionar_solicitante_
        Dim bt_empleado_multiple As New Button
        bt_empleado_multiple = co.nuevo_objeto(5, "bt_multiple", "", "Añade el empleado beneficiario de la reserva con los mismos atributos para varios empleados (Reserva Multiple)")
        nom_img = "multiple"
        bt_empleado_multiple.BackgroundImage = My.Resources.ResourceManager.GetObject(nom_img)
        bt_empleado_multiple.BackgroundImageLayout = ImageLayout.Zoom
        bt_empleado_multiple.TextImageRelation = TextImageRelation.ImageAboveText
        ' bt_multiple and bt_compartido share one handler, and with plain EventArgs the sender is
        ' the only thing that tells the two clicks apart.
        AddHandler bt_empleado_multiple.Click, AddressOf bt_seleccionar_empleado_multiple_compartido_
        Dim bt_empleado_compartido As New Button
        bt_empleado_compartido = co.nuevo_objeto(5, "bt_compartido", "", "Añade el empleado beneficiario de la reserva con los mismos atributos para varios empleados (Reserva Compartida)")
        nom_img = "compartido"
        bt_empleado_compartido.BackgroundImage = My.Resources.ResourceManager.GetObject(nom_img)
        bt_empleado_compartido.BackgroundImageLayout = ImageLayout.Zoom
        bt_empleado_compartido.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_empleado_compartido.Click, AddressOf bt_seleccionar_empleado_multiple_compartido_
        ' Column 0 holds the box in row 0 and the list spanning rows 1 to 3. Column 1 holds the
        ' image buttons and column 2 the filters, one per row.
        tlp.Controls.Add(empleado, 0, 0)
        tlp.Controls.Add(lista_empleado, 0, 1)
        tlp.SetRowSpan(lista_empleado, 3)
        tlp.Controls.Add(bt_empleados_alta, 2, 0)
        tlp.Controls.Add(bt_todos, 2, 1)
        tlp.Controls.Add(bt_directivos, 2, 2)
        tlp.Controls.Add(bt_empleados_portugal, 2, 3)
        tlp.Controls.Add(bt_empleado_si, 1, 0)
        tlp.Controls.Add(bt_empleado_solicitante, 1, 1)
        tlp.Controls.Add(bt_empleado_multiple, 1, 2)
        tlp.Controls.Add(bt_empleado_compartido, 1, 3)
        ' Tooltip text is read from each button's Tag rather than from its caption. It therefore
        ' shows whatever nuevo_objeto left in Tag.
        Dim toolTip1 As New ToolTip()
        For Each control As Control In co.ObtenerControles(Of Button)(tlp)
            Dim bt As New Button
            bt = CType(control, Button)
            toolTip1.SetToolTip(bt, CStr(bt.Tag))
        Next
        Return tlp
    End Function
    ''' <summary>
    ''' Reloads the picker with employees active today. The clicked button's Parent is cast to
    ''' TableLayoutPanel, so the button must sit directly in the panel built by anadir_tlp_empleado;
    ''' otherwise the cast throws.
    ''' </summary>
    Private Sub bt_empleados_alta_(ByVal sender As Object, ByVal e As EventArgs)
        Dim co As New ConsultasCaptador(CStr(id_asunto_), _auth_id, CStr(id_cliente_))
        Dim bt_anterior As New Button
        bt_anterior = CType(sender, Button)
        Dim tlp_principal As New TableLayoutPanel
        tlp_principal = CType(bt_anterior.Parent, TableLayoutPanel)
        ' Placeholder instances: if no control with the expected name is found, these unused
        ' objects are the ones disposed further down.
        Dim tb_empleado_secundario As New TextBox
        Dim lbx_empleado_secundario As New ListBox
        ' Removing the old box also drops the old Empleado handlers attached to it. Without this,
        ' two handler sets with different data would react to the same box.
        For Each control As Control In co.ObtenerControles(Of TextBox)(tlp_principal)
            If control.Name = "tb_empleado" Then
                tb_empleado_secundario = CType(control, TextBox)
                tlp_principal.Controls.Remove(tb_empleado_secundario)
            End If
        Next
        For Each control As Control In co.ObtenerControles(Of ListBox)(tlp_principal)
            If control.Name = "lbx_empleado" Then
                lbx_empleado_secundario = CType(control, ListBox)
                tlp_principal.Controls.Remove(lbx_empleado_secundario)
            End If
        Next
        Dim tb_empleado As New TextBox
        Dim lbx_empleado As New ListBox
        tb_empleado = co.nuevo_objeto(2, "tb_empleado", "", "")
        lbx_empleado = co.nuevo_objeto(9, "lbx_empleado", "", "")
        lbx_empleado.Visible = False
        ' Disposal happens only after the old controls have left the panel, so the panel never
        ' holds a disposed control.
        tb_empleado_secundario.Dispose()
        lbx_empleado_secundario.Dispose()
        ' The filter choice lives only in which query runs here. The rest of this handler matches
        ' the other three filter handlers step for step.
        Dim query As String = consulta_empleados_alta(Now.ToString("yyyy-MM-dd"))
        Dim datos As List(Of String) = co.consulta_lista_string(query)
        Dim empleado_ev As New Empleado(CStr(id_asunto_), _auth_id, datos)
        AddHandler tb_empleado.TextChanged, AddressOf empleado_ev.tb_TextChanged
        AddHandler tb_empleado.Click, AddressOf empleado_ev.input_Click
        AddHandler lbx_empleado.KeyUp, AddressOf empleado_ev.lista_autocomplete_KeyUp
        ' Re-added at the same cells and row span used in anadir_tlp_empleado, so the layout stays
        ' the same after each filter switch.
        tlp_principal.Controls.Add(tb_empleado, 0, 0)
        tlp_principal.Controls.Add(lbx_empleado, 0, 1)
        tlp_principal.SetRowSpan(lbx_empleado, 3)
    End Sub
    ''' <summary>
    ''' Same swap as bt_empleados_alta_, but the new list comes from consulta_todos_empleados for
    ''' today's date.
    ''' </summary>
    Private Sub bt_todos_(ByVal sender As Object, ByVal e As EventArgs)
        Dim co As New ConsultasCaptador(CStr(id_asunto_), _auth_id, CStr(id_cliente_))
        Dim bt_anterior As New Button
        bt_anterior = CType(sender, Button)
        Dim tlp_principal As New TableLayoutPanel
        tlp_principal = CType(bt_anterior.Parent, TableLayoutPanel)
        Dim tb_empleado_secundario As New TextBox
        Dim lbx_empleado_secundario As New ListBox
        For Each control As Control In co.ObtenerControles(Of TextBox)(tlp_principal)
            If control.Name = "tb_empleado" Then
                tb_empleado_secundario = CType(control, TextBox)
                tlp_principal.Controls.Remove(tb_empleado_secundario)
            End If
        Next
        For Each control As Control In co.ObtenerControles(Of ListBox)(tlp_principal)
            If control.Name = "lbx_empleado" Then
                lbx_empleado_secundario = CType(control, ListBox)
                tlp_principal.Controls.Remove(lbx_empleado_secundario)
            End If
        Next
        Dim tb_empleado As New TextBox
        Dim lbx_empleado As New ListBox
        tb_empleado = co.nuevo_objeto(2, "tb_empleado", "", "")
        lbx_empleado = co.nuevo_objeto(9, "lbx_empleado", "", "")
        lbx_empleado.Visible = False
        tb_empleado_secundario.Dispose()
        lbx_empleado_secundario.Dispose()
        Dim query As String = consulta_todos_empleados(Now.ToString("yyyy-MM-dd"))
        Dim datos As List(Of String) = co.consulta_lista_string(query)
        Dim empleado_ev As New Empleado(CStr(id_asunto_), _auth_id, datos)
        AddHandler tb_empleado.TextChanged, AddressOf empleado_ev.tb_TextChanged
        AddHandler tb_empleado.Click, AddressOf empleado_ev.input_Click
        AddHandler lbx_empleado.KeyUp, AddressOf empleado_ev.lista_autocomplete_KeyUp
        tlp_principal.Controls.Add(tb_empleado, 0, 0)
        tlp_principal.Controls.Add(lbx_empleado, 0, 1)
        tlp_principal.SetRowSpan(lbx_empleado, 3)
    End Sub
    ''' <summary>
    ''' Same swap as bt_empleados_alta_, but the new list comes from consulta_directivos.
    ''' </summary>
    Private Sub bt_directivos_(ByVal sender As Object, ByVal e As EventArgs)
        Dim co As New ConsultasCaptador(CStr(id_asunto_), _auth_id, CStr(id_cliente_))
        Dim bt_anterior As New Button
        bt_anterior = CType(sender, Button)
        Dim tlp_principal As New TableLayoutPanel
        tlp_principal = CType(bt_anterior.Parent, TableLayoutPanel)
        Dim tb_empleado_secundario As New TextBox
        Dim lbx_empleado_secundario As New ListBox
        For Each control As Control In co.ObtenerControles(Of TextBox)(tlp_principal)
            If control.Name = "tb_empleado" Then
                tb_empleado_secundario = CType(control, TextBox)
                tlp_principal.Controls.Remove(tb_empleado_secundario)
            End If
        Next
        For Each control As Control In co.ObtenerControles(Of ListBox)(tlp_principal)
            If control.Name = "lbx_empleado" Then
                lbx_empleado_secundario = CType(control, ListBox)
                tlp_principal.Controls.Remove(lbx_empleado_secundario)
            End If
        Next
        Dim tb_empleado As New TextBox
        Dim lbx_empleado As New ListBox
        tb_empleado = co.nuevo_objeto(2, "tb_empleado", "", "")
        lbx_empleado = co.nuevo_objeto(9, "lbx_empleado", "", "")
        lbx_empleado.Visible = False
        tb_empleado_secundario.Dispose()
        lbx_empleado_secundario.Dispose()
        ' Unlike the Alta filter, this query applies no exclusion taken from co.bajas_definitivas.
        Dim query As String = consulta_directivos(Now.ToString("yyyy-MM-dd"))
        Dim datos As List(Of String) = co.consulta_lista_string(query)
        Dim empleado_ev As New Empleado(CStr(id_asunto_), _auth_id, datos)
        AddHandler tb_empleado.TextChanged, AddressOf empleado_ev.tb_TextChanged
        AddHandler tb_empleado.Click, AddressOf empleado_ev.input_Click
        AddHandler lbx_empleado.KeyUp, AddressOf empleado_ev.lista_autocomplete_KeyUp
        tlp_principal.Controls.Add(tb_empleado, 0, 0)
        tlp_principal.Controls.Add(lbx_empleado, 0, 1)
        tlp_principal.SetRowSpan(lbx_empleado, 3)
    End Sub
    ''' <summary>
    ''' Same swap as bt_empleados_alta_, but the new list comes from consulta_empleados_portugal.
    ''' </summary>
    Private Sub bt_empleados_portugal_(ByVal sender As Object, ByVal e As EventArgs)
        Dim co As New ConsultasCaptador(CStr(id_asunto_), _auth_id, CStr(id_cliente_))
        Dim bt_anterior As New Button
        bt_anterior = CType(sender, Button)
        Dim tlp_principal As New TableLayoutPanel
        tlp_principal = CType(bt_anterior.Parent, TableLayoutPanel)
        Dim tb_empleado_secundario As New TextBox
        Dim lbx_empleado_secundario As New ListBox
        For Each control As Control In co.ObtenerControles(Of TextBox)(tlp_principal)
            If control.Name = "tb_empleado" Then
                tb_empleado_secundario = CType(control, TextBox)
                tlp_principal.Controls.Remove(tb_empleado_secundario)
            End If
        Next
        For Each control As Control In co.ObtenerControles(Of ListBox)(tlp_principal)
            If control.Name = "lbx_empleado" Then
                lbx_empleado_secundario = CType(control, ListBox)
                tlp_principal.Controls.Remove(lbx_empleado_secundario)
            End If
        Next
        Dim tb_empleado As New TextBox
        Dim lbx_empleado As New ListBox
        tb_empleado = co.nuevo_objeto(2, "tb_empleado", "", "")
        lbx_empleado = co.nuevo_objeto(9, "lbx_empleado", "", "")
        lbx_empleado.Visible = False
        tb_empleado_secundario.Dispose()
        lbx_empleado_secundario.Dispose()
        Dim query As String = consulta_empleados_portugal(Now.ToString("yyyy-MM-dd"))
        Dim datos As List(Of String) = co.consulta_lista_string(query)
        Dim empleado_ev As New Empleado(CStr(id_asunto_), _auth_id, datos)
        AddHandler tb_empleado.TextChanged, AddressOf empleado_ev.tb_TextChanged
        AddHandler tb_empleado.Click, AddressOf empleado_ev.input_Click
        AddHandler lbx_empleado.KeyUp, AddressOf empleado_ev.lista_autocomplete_KeyUp
        tlp_principal.Controls.Add(tb_empleado, 0, 0)
        tlp_principal.Controls.Add(lbx_empleado, 0, 1)
        tlp_principal.SetRowSpan(lbx_empleado, 3)
    End Sub


    ''' <summary>
    ''' Builds the query for employees whose company-100 contract is active on fecha. fecha is
    ''' expected as yyyy-MM-dd text and is pasted into the SQL unquoted-escaped, inside single
    ''' quotes.
    ''' </summary>
    Public Function consulta_empleados_alta(ByVal fecha As String) As String
        Dim co As New ConsultasCaptador(CStr(id_asunto_), _auth_id, CStr(id_cliente_))
        ' Whatever bajas_definitivas returns is pasted verbatim inside NOT IN (...), so it has to
        ' be a comma-separated list of SQL values already.
        Dim excluir_bd As String = co.bajas_definitivas()
        ' In VB, comparing a String with = Nothing is also True for an empty string, so both
        ' Nothing and "" drop the exclusion clause entirely.
        If excluir_bd = Nothing Then
            excluir_bd = ""
        Else
            ' Example: a result of 12,34 becomes HAVING e.cod_empleado NOT IN (12,34), which lands
            ' just before ORDER BY nombre.
            excluir_bd = "HAVING e.cod_empleado NOT IN (" & excluir_bd & ")"
        End If
        ' The jr CTE yields one row per employee, grouped by cod_empleado. Its delegacion is the
        ' first non-null of four sources: the jr category delegation, the home delegation, the
        ' open management delegation, then the delegation of the latest contract's contribution
        ' account. Its puesto falls back in turn from the jr post, to the open fr post, to
        ' oficio_gestoria plus categoria_gestoria of the latest company-100 contract, and finally
        ' to e.oficio.
        Dim query As String = "WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
		cc as (SELECT hc.cod_empleado, ccc.id_delegacion FROM historico_contratos as hc LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion 
					LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 
					WHERE hc2.cod_empleado = hc.cod_empleado)),
		hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 
INNER JOIN (SELECT max(f_alta) as ult_alta, cod_empleado FROM historico_contratos GROUP BY cod_empleado) as a on a.cod_empleado=hc.cod_empleado and a.ult_alta=hc.f_alta)
SELECT DISTINCT e.cod_empleado, 
IFNULL(d_jr.delegacion, IFNULL(d_dom.delegacion, IFNULL(d_g.delegacion, d_cc.delegacion))) as delegacion, 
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
UCASE(concat(e.apellidos, ', ', e.nombre)) AS cod, 
e.cod_empleado as id, 
UCASE(jr.puesto) as categoria, 
UCASE(jr.delegacion) as delegacion, 
UCASE(If(hc.f_baja IS NULL, if(hc.f_alta > '" & fecha & "', 'Prevision de entrada', If(hc.f_alta <= '" & fecha & "','Alta', 'Sin Histórico')),if(hc.f_baja < '" & fecha & "','En Cartera', 'Alta (con Baja planificada)'))) as estado_empleado,
UCASE(hc.f_baja) as f_baja 
FROM empleados as e 
LEFT JOIN jr on jr.cod_empleado=e.cod_empleado 
INNER JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado AND ('" & fecha & "' >= hc.f_alta AND ('" & fecha & "' <= hc.f_baja OR hc.f_baja IS NULL)) 
INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa=100 " & excluir_bd & " ORDER BY nombre"
        ' The INNER JOIN keeps only contracts with f_alta on or before fecha and f_baja null or on
        ' or after it. estado_empleado therefore comes out as ALTA when f_baja is null and ALTA
        ' (CON BAJA PLANIFICADA) otherwise. An employee with two such contracts yields two rows,
        ' because DISTINCT removes only identical rows.
        Return query
    End Function
    ''' <summary>
    ''' Uses the same jr CTE and estado expression as consulta_empleados_alta. It keeps only
    ''' employees that have a cptcn_bajasdefinitivas row with id_causa 6, applies no
    ''' bajas_definitivas exclusion, and sorts by id instead of nombre.
    ''' </summary>
    Public Function consulta_directivos(ByVal fecha As String) As String
        ' fecha is pasted into four comparisons in the estado expression and two in the contract
        ' join, so every occurrence must use the same yyyy-MM-dd text.
        Dim query As String = "WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
		cc as (SELECT hc.cod_empleado, ccc.id_delegacion FROM historico_contratos as hc LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion 
					LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 
					WHERE hc2.cod_empleado = hc.cod_empleado)),
		hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 
INNER JOIN (SELECT max(f_alta) as ult_alta, cod_empleado FROM historico_contratos GROUP BY cod_empleado) as a on a.cod_empleado=hc.cod_empleado and a.ult_alta=hc.f_alta)
SELECT DISTINCT e.cod_empleado, 
IFNULL(d_jr.delegacion, IFNULL(d_dom.delegacion, IFNULL(d_g.delegacion, d_cc.delegacion))) as delegacion, 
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
SELECT DISTINCT UCASE(concat(e.apellidos, ', ', e.nombre)) AS cod, e.cod_empleado as id, UCASE(jr.puesto) as categoria, 
UCASE(jr.delegacion) as delegacion, UCASE(If(hc.f_baja IS NULL, if(hc.f_alta > '" & fecha & "', 'Prevision de entrada', If(hc.f_alta <= '" & fecha & "','Alta', 'Sin Histórico')),if(hc.f_baja < '" & fecha & "','En Cartera', 'Alta (con Baja planificada)'))) as estado_empleado,
UCASE(hc.f_baja) as f_baja FROM empleados as e LEFT JOIN jr on jr.cod_empleado=e.cod_empleado INNER JOIN cptcn_bajasdefinitivas as bd on bd.cod_empleado=e.cod_empleado AND id_causa=6 INNER JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado AND ('" & fecha & "' >= hc.f_alta AND ('" & fecha & "' <= hc.f_baja OR hc.f_baja IS NULL)) 
INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa=100 ORDER BY id"
        ' The result columns (cod, id, categoria, delegacion, estado_empleado, f_baja) and their
        ' order match consulta_empleados_alta, so Empleado receives the same shape whichever
        ' filter runs.
        Return query
    End Function
End Class
