' Builds the hotel panel and hotel list of the Nuevo_Alojamiento form, and returns SQL text for
' two employee lookups without running it. Both query builders read an exclusion list from
' ConsultasCaptador.bajas_definitivas and splice it into a HAVING clause. anadir_tlp_hoteles
' returns a table of controls whose handlers live in this class. bt_lista_de_hoteles_ places a
' hotel-list group box at cell (0,6) of tlp_nuevo_alojamiento, and bt_cerrar_hoteles_ removes it
' by that same position through borrar_gb_posicion. The search handlers find their grid by walking
' the control tree, then rebind it to the DataTable from GetFiltroDatagrid.
Imports System.Data.OleDb
Imports DataGridViewAutoFilter
Imports System.Text.RegularExpressions
Imports MySqlConnector

Partial Public Class Nuevo_Alojamiento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns SQL listing employees whose contract at centres with cod_empresa 110 covers fecha.
    ''' Each row carries a name, code, position, delegation, status and leave date.
    ''' </summary>
    Public Function consulta_empleados_portugal(fecha As String) As String

        ' fecha goes into the SQL inside single quotes, so it is escaped first. A Nothing fecha is
        ' left as is, and & turns it into an empty string.
        If fecha IsNot Nothing Then
            fecha = MySqlHelper.EscapeString(fecha)
        End If

        Dim consultasCaptador_portugal = New ConsultasCaptador(id_asunto_, Me._auth_id, Me.id_cliente_)

        Dim arraylist_bajas_para_excluir As String
        arraylist_bajas_para_excluir = consultasCaptador_portugal.bajas_definitivas

        ' In Visual Basic, comparing a String with Nothing by = is also true for "". So both a
        ' missing list and an empty list drop the HAVING clause altogether.
        If arraylist_bajas_para_excluir = Nothing Then
            arraylist_bajas_para_excluir = ""
        Else
            ' The list text goes into NOT IN unquoted, so it must already be valid SQL list text.
            ' For example, 12,40 gives HAVING e.cod_empleado NOT IN (12,40).
            arraylist_bajas_para_excluir = "HAVING e.cod_empleado NOT IN (" & arraylist_bajas_para_excluir & ")"
        End If

        ' The jr CTE picks one delegation per employee by fallback order: the jr category, then
        ' the home delegation, then the open management delegation, then the delegation of the
        ' account behind the latest contract. The position follows the same pattern: jr, then fr,
        ' then oficio plus categoria of the latest cod_empresa 100 contract, then e.oficio. MySQL
        ' CONCAT returns NULL if either part is NULL, which makes that step fall through to
        ' e.oficio. fecha is compared with date columns as a literal, so it should be in a form
        ' MySQL reads as a date, such as yyyy-MM-dd. The join keeps only contracts with f_alta <=
        ' fecha and an open f_baja or one on or after fecha. So estado_empleado can only come out
        ' as Alta (open contract) or Alta (con Baja planificada).
        Dim consulta_empleados = "WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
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
UCASE(hc.f_baja) as f_baja FROM empleados as e LEFT JOIN jr on jr.cod_empleado=e.cod_empleado INNER JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado AND ('" & fecha & "' >= hc.f_alta AND ('" & fecha & "' <= hc.f_baja OR hc.f_baja IS NULL)) 
INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa=110 " & arraylist_bajas_para_excluir & " ORDER BY cod"

        consulta_empleados_portugal = consulta_empleados
        Return consulta_empleados_portugal
    End Function

    ''' <summary>
    ''' Returns SQL for every employee whose latest contract at cod_empresa 100 either is open or
    ''' ended within the last 365*3 = 1095 days. Status is judged against today's date rather than a
    ''' parameter.
    ''' </summary>
    Public Function consulta_todos_empleados(fecha As String) As String

        Dim consultasCaptador_portugal = New ConsultasCaptador(id_asunto_, Me._auth_id, Me.id_cliente_)

        Dim arraylist_bajas_para_excluir As String
        arraylist_bajas_para_excluir = consultasCaptador_portugal.bajas_definitivas

        ' The outer SELECT exposes the aliases cod, id, estado_empleado, categoria and delegacion.
        ' These are the same names used by consulta_empleados_portugal, which also returns f_baja.
        ' The inner hc CTE keeps only cod_empresa 100 contracts inside the 1095-day window. Its
        ' join then requires the overall latest f_alta for the employee, and the HAVING clause
        ' repeats the window test on the result.
        Dim consulta_empleados As String = "SELECT
UCASE(a.nombre) as cod,
UCASE(a.codigo) as id,
UCASE(a.estado_empleado) as estado_empleado,
UCASE(a.categoria) as categoria, 
UCASE(a.delegacion) as delegacion
FROM
(
WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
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
ORDER BY e.cod_empleado), 
hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100  WHERE ((hc.f_baja > ADDDATE(NOW(),-365*3) or hc.f_baja IS NULL)))
SELECT DISTINCT
concat(e.apellidos, ', ', e.nombre) AS nombre, 
z.cod_empleado as codigo, e.delegacion_domicilio, e.delegacion_por_defecto, 
If(hc.f_baja IS NULL, if(hc.f_alta > date(Now()), 'Prevision de entrada', If(hc.f_alta <= date(Now()),'Alta', 'Sin Histórico')), if(hc.f_baja < date(Now()), 'En Cartera', 'Alta (con Baja planificada)')) as estado_empleado ,
hc.f_alta as f_alta, 
hc.f_baja as f_baja,
UCASE(jr.puesto) as categoria, 
UCASE(jr.delegacion) as delegacion
FROM (SELECT b.* FROM (SELECT DISTINCT e.cod_empleado FROM empleados as e) as b
 ) as z 
 LEFT JOIN empleados AS e ON e.cod_empleado = z.cod_empleado 
LEFT JOIN jr on jr.cod_empleado=e.cod_empleado
LEFT JOIN hc ON hc.cod_empleado = z.cod_empleado and hc.f_alta = (select max(f_alta) FROM historico_contratos where cod_empleado=z.cod_empleado)
GROUP BY codigo HAVING cod_empleado NOT IN (" & arraylist_bajas_para_excluir & ") AND ((hc.f_baja > ADDDATE(NOW(),-365*3) or hc.f_baja IS NULL))
) as a"

        consulta_todos_empleados = consulta_empleados
        Return consulta_todos_empleados
    End Function


    ''' <summary>
    ''' Builds a 3-column, 4-row panel holding the hotel text box, its hidden autocomplete list and
    ''' five buttons, and returns it to the caller for placement.
    ''' </summary>
    Public Function anadir_tlp_hoteles(col As Integer, fila As Integer) As TableLayoutPanel

        Dim sql As String

        Dim consultasCaptador_reservas = New ConsultasCaptador(id_asunto_, Me._auth_id, Me.id_cliente_)


        Dim tbl_hotel = New TableLayoutPanel
        tbl_hotel.Location = New Point(1, 1)
        tbl_hotel.Name = "tlp_hoteles"
        tbl_hotel.ColumnCount = 3
        tbl_hotel.RowCount = 4
        tbl_hotel.AutoSize = True
        tbl_hotel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink


        ' Each of the four rows gets weight 1/4 = 0.25. Percent styles act as relative weights, so
        ' the rows share the height equally.
        For j As Integer = 0 To tbl_hotel.RowCount - 1
            tbl_hotel.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tbl_hotel.RowCount))
        Next
        ' The columns get weights 0.75, 0.05 and 0.2, so column 0, which holds the text box and
        ' list, takes three quarters of the width.
        For i As Integer = 0 To tbl_hotel.ColumnCount - 1
            If i = 2 Then
                tbl_hotel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.2))
            ElseIf i = 1 Then
                tbl_hotel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.05))
            Else
                tbl_hotel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.75))
            End If
        Next

        tbl_hotel.Dock = DockStyle.Fill

        Dim tb_hotel As New TextBox
        Dim lbx_hotel As New ListBox

        ' nuevo_objeto returns a control chosen by its first argument. Here 2 is stored as a
        ' TextBox, 9 as a ListBox and 5 as a Button.
        tb_hotel = consultasCaptador_reservas.nuevo_objeto(2, "tb_hotel", "", "") 'creamos el nuevo textbox

        lbx_hotel = consultasCaptador_reservas.nuevo_objeto(9, "lbx_hotel", "", "") 'creamos el nuevo listbox
        lbx_hotel.Visible = False 'hay que poner que se vea cuando se estblezca el texto del contro al que va asociado


        ' Loads the hotels that are not deleted, ordered by code. The list becomes the
        ' autocomplete source for the text box.
        sql = "SELECT id_hotel as id, cod_hotel as cod, direccion, poblacion, codigo_postal, provincia, comunidad_autonoma, pais, destino, e_mail, telefono, contacto, observaciones, coordenadas 
FROM cptcn_hoteles WHERE f_eliminar IS NULL ORDER BY cod_hotel ASC"

        Dim listado_hoteles As List(Of String)
        listado_hoteles = consultasCaptador_reservas.consulta_lista_string(sql)

        ' This Empleado instance holds the hotel list and receives the text box and list box
        ' events. The handlers added below keep it alive while those controls exist.
        Dim clase_empleado = New Empleado(id_asunto_, _auth_id, listado_hoteles)

        AddHandler tb_hotel.TextChanged, AddressOf clase_empleado.tb_TextChanged
        AddHandler tb_hotel.Click, AddressOf clase_empleado.input_Click
        AddHandler lbx_hotel.KeyUp, AddressOf clase_empleado.lista_autocomplete_KeyUp

        'boton_seleccionar_hotel
        Dim bt_seleccionar_hotel As New Button
        bt_seleccionar_hotel = consultasCaptador_reservas.nuevo_objeto(5, "bt_seleccionar_hotel", "", "Activa el hotel seleccionado")
        Dim nombre_image_resource As String = "hotel"

        ' The image is looked up by resource name. If the resource is missing, GetObject returns
        ' Nothing and the button shows no background image.
        bt_seleccionar_hotel.BackgroundImage = CType(My.Resources.Resources.ResourceManager.GetObject(nombre_image_resource), Image)
        bt_seleccionar_hotel.BackgroundImageLayout = ImageLayout.Zoom
        bt_seleccionar_hotel.TextImageRelation = TextImageRelation.ImageAboveText

        AddHandler bt_seleccionar_hotel.Click, AddressOf bt_seleccionar_hotel_

        'boton_hojas_datos_hotel
        Dim bt_datos_hotel As New Button
        bt_datos_hotel = consultasCaptador_reservas.nuevo_objeto(5, "bt_ver_datos_hotel", "", "Vemos los datos del hotel seleccionado")
        nombre_image_resource = "ojo"

        bt_datos_hotel.BackgroundImage = CType(My.Resources.Resources.ResourceManager.GetObject(nombre_image_resource), Image)
        bt_datos_hotel.BackgroundImageLayout = ImageLayout.Zoom
        bt_datos_hotel.TextImageRelation = TextImageRelation.ImageAboveText

        AddHandler bt_datos_hotel.Click, AddressOf bt_datos_hotel_


        'abrir_buscador_hoteles
        Dim bt_listado_hoteles As New Button
        bt_listado_hoteles = consultasCaptador_reservas.nuevo_objeto(5, "bt_ver_hoteles_dtg", "Hoteles", "Nos abre el listado de todos los hoteles")

        AddHandler bt_listado_hoteles.Click, AddressOf bt_lista_de_hoteles_

        'boton_crear_hotel
        Dim bt_nuevo_hotel As New Button
        bt_nuevo_hotel = consultasCaptador_reservas.nuevo_objeto(5, "bt_nuevo_hotel", "Nuevo Hotel", "Dar de alta un nuevo hotel")

        AddHandler bt_nuevo_hotel.Click, AddressOf bt_nuevo_hotel_

        'listado_reservas
        Dim bt_listado_reservas As New Button
        bt_listado_reservas = consultasCaptador_reservas.nuevo_objeto(5, "bt_listado_reservas", "Reservas", "Abre el listado de todas las reservas realizadas")
        AddHandler bt_listado_reservas.Click, AddressOf bt_lista_de_reservas_

        'AÑADIMOS LOS BOTONES AL TABLELAYOUT
        tbl_hotel.Controls.Add(tb_hotel, 0, 0)
        ' The list box sits under the text box and spans rows 1 to 3 of column 0. The buttons fill
        ' rows 0 and 1 of column 1 and rows 0 to 2 of column 2.
        tbl_hotel.Controls.Add(lbx_hotel, 0, 1)
        tbl_hotel.SetRowSpan(lbx_hotel, 3)
        tbl_hotel.Controls.Add(bt_seleccionar_hotel, 1, 0)
        tbl_hotel.Controls.Add(bt_datos_hotel, 1, 1)
        tbl_hotel.Controls.Add(bt_listado_hoteles, 2, 0)
        tbl_hotel.Controls.Add(bt_nuevo_hotel, 2, 1)
        tbl_hotel.Controls.Add(bt_listado_reservas, 2, 2)

        Dim toolTip1 As New ToolTip
        ' One ToolTip serves every button in the panel, and each button's Tag supplies its text.
        For Each control_bt As Button In consultasCaptador_reservas.ObtenerControles(Of Button)(tbl_hotel)
            Dim bt_control As New Button
            bt_control = control_bt
            toolTip1.SetToolTip(bt_control, bt_control.Tag)
        Next

        Return tbl_hotel
    End Function

    ''' <summary>
    ''' Shows the hotel list in a group box at cell (0,6) of the main table. Whatever box already
    ''' sits there is removed first, so repeated clicks do not stack boxes.
    ''' </summary>
    Private Sub bt_lista_de_hoteles_(sender As Object, e As EventArgs)

        Dim consultasCaptador_reservas = New ConsultasCaptador(id_asunto_, Me._auth_id, Me.id_cliente_)

        Dim booleano_res As Boolean = False
        booleano_res = borrar_gb_posicion(0, 6)

        Dim gb_listado_hoteles = New GroupBox()
        gb_listado_hoteles = crear_gb("gb_listado_hoteles", "Lista de Hoteles", "1")

        Dim tbl_hoteles_lista = New TableLayoutPanel
        tbl_hoteles_lista.Location = New Point(1, 1)
        tbl_hoteles_lista.Name = "tlp_hoteles"
        tbl_hoteles_lista.ColumnCount = 4
        ' Ten rows of equal weight. Columns 0 and 1 get 0.46 each and columns 2 and 3 get 0.04
        ' each, giving the two narrow button columns.
        tbl_hoteles_lista.RowCount = 10
        tbl_hoteles_lista.AutoSize = True
        tbl_hoteles_lista.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink

        For j As Integer = 0 To tbl_hoteles_lista.RowCount - 1
            tbl_hoteles_lista.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tbl_hoteles_lista.RowCount))
        Next
        For i As Integer = 0 To tbl_hoteles_lista.ColumnCount - 1
            If i > 1 Then
                tbl_hoteles_lista.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.04))
            Else
                tbl_hoteles_lista.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.46))
            End If

        Next

        tbl_hoteles_lista.Dock = DockStyle.Fill

        Dim dtg_hoteles = New DataGridView
        ' Uses the same columns as the autocomplete query, but ordered by id rather than by hotel
        ' code.
        dtg_hoteles = dgv_relacion_hoteles("SELECT id_hotel as id, cod_hotel as cod, direccion, poblacion, codigo_postal, provincia, comunidad_autonoma, pais, destino, e_mail, telefono, contacto, observaciones, coordenadas 
FROM cptcn_hoteles WHERE f_eliminar IS NULL ORDER BY id ASC", "dtg_relacion_hoteles")

        Dim bt_cerrar_hoteles As New Button
        bt_cerrar_hoteles = consultasCaptador_reservas.nuevo_objeto(5, "bt_cerrar", "", "Cerrar listado")
        Dim nombre_image_resource As String = "x_cerrar"
        bt_cerrar_hoteles.BackgroundImage = CType(My.Resources.Resources.ResourceManager.GetObject(nombre_image_resource), System.Drawing.Image)
        bt_cerrar_hoteles.BackgroundImageLayout = ImageLayout.Zoom
        bt_cerrar_hoteles.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_cerrar_hoteles.Click, AddressOf bt_cerrar_hoteles_

        'tb_buscar
        Dim tb_buscar As New TextBox
        ' limpiar_datos_buscador finds this box by the name tb_buscar, and typing in it refilters
        ' the grid through tb_buscar_hoteles_por_texto.
        tb_buscar = consultasCaptador_reservas.nuevo_objeto(2, "tb_buscar", "", "")
        tb_buscar.Padding = New Padding(0)
        AddHandler tb_buscar.TextChanged, AddressOf tb_buscar_hoteles_por_texto

        'limpiar_datos_buscador
        Dim bt_limpiar_buscador As New Button
        bt_limpiar_buscador = consultasCaptador_reservas.nuevo_objeto(5, "bt_limpiar_buscador", "", "Borra el cuadro de texto de buscar cursos")
        bt_limpiar_buscador.Padding = New Padding(0)
        nombre_image_resource = "limpiar"
        bt_limpiar_buscador.BackgroundImage = CType(My.Resources.Resources.ResourceManager.GetObject(nombre_image_resource), System.Drawing.Image)

        bt_limpiar_buscador.BackgroundImageLayout = ImageLayout.Zoom
        bt_limpiar_buscador.TextImageRelation = TextImageRelation.ImageAboveText
        AddHandler bt_limpiar_buscador.Click, AddressOf limpiar_datos_buscador


        ''''''''''AÑADIMOS LOS COMPONENTES ANTERIORES 
        tbl_hoteles_lista.Controls.Add(dtg_hoteles, 0, 1)
        tbl_hoteles_lista.SetColumnSpan(dtg_hoteles, 4)
        tbl_hoteles_lista.SetRowSpan(dtg_hoteles, 9)

        tbl_hoteles_lista.Controls.Add(tb_buscar, 1, 0)
        tbl_hoteles_lista.Controls.Add(bt_limpiar_buscador, 2, 0)
        tbl_hoteles_lista.Controls.Add(bt_cerrar_hoteles, 3, 0)

        ' tb_buscar_hoteles_por_texto later finds this box by the name gb_listado_hoteles, which
        ' is passed to crear_gb above.
        gb_listado_hoteles.Controls.Add(tbl_hoteles_lista) 'añadimos la tabla al groupbox


        ' Only the group box's direct children get the font set here. Controls nested inside the
        ' table inherit it unless they set their own Font.
        For Each Ctl As Control In gb_listado_hoteles.Controls
            Ctl.Font = New Font("arial", 10, FontStyle.Regular)
        Next


        ''''''''''''''''''''''AÑADIMOS LOS CONTROLES CREADOS AL PANED PRINCIPAL
        tlp_nuevo_alojamiento.Controls.Add(gb_listado_hoteles, 0, 6)
        tlp_nuevo_alojamiento.SetRowSpan(gb_listado_hoteles, 6)
        tlp_nuevo_alojamiento.SetColumnSpan(gb_listado_hoteles, 6)
        Dim toolTip1 As New ToolTip
        For Each control_bt As Button In consultasCaptador_reservas.ObtenerControles(Of Button)(gb_listado_hoteles)
            Dim bt_control As New Button
            bt_control = control_bt
            toolTip1.SetToolTip(bt_control, bt_control.Tag)
        Next
    End Sub
    'evento de boton_cerrar_hoteles
    Private Sub bt_cerrar_hoteles_(sender As Object, e As EventArgs)
        ' Removes the hotel list box that bt_lista_de_hoteles_ placed at (0,6).
        Dim booleano_res As Boolean = False
        booleano_res = borrar_gb_posicion(0, 6)
    End Sub


    ''' <summary>
    ''' Removes each group box whose top-left cell in tlp_nuevo_alojamiento is (col, fila). A
    ''' spanned box reports its top-left cell. Controls.Remove detaches the box, which is then
    ''' disposed.
    ''' </summary>
    Public Function borrar_gb_posicion(col As Integer, fila As Integer) As Boolean

        Dim consultasCaptador = New ConsultasCaptador(id_asunto_, Me._auth_id, Me.id_cliente_)

        Dim gb_resultado = New GroupBox()
        For Each Ctl As Control In consultasCaptador.ObtenerControles(Of GroupBox)(tlp_nuevo_alojamiento)

            gb_resultado = Ctl
            ' Both the column and the row must match, so a box at (0,7) or (1,6) is left in place
            ' when called with (0,6).
            If tlp_nuevo_alojamiento.GetPositionFromControl(gb_resultado).Column = col And tlp_nuevo_alojamiento.GetPositionFromControl(gb_resultado).Row = fila Then
                tlp_nuevo_alojamiento.Controls.Remove(gb_resultado)
                ' Disposing the group box also disposes the controls it contains, such as the
                ' table, grid and buttons.
                gb_resultado.Dispose()
            End If

        Next
    End Function

    ''' <summary>
    ''' Empties the group box that contains the clicked button, but leaves the box itself in the
    ''' layout.
    ''' </summary>
    Private Sub bt_borrar_control_gb_(sender As Object, e As EventArgs)
        Dim consultasCaptador = New ConsultasCaptador(id_asunto_, Me._auth_id, Me.id_cliente_)
        Dim bt_seleccionado As New Button
        bt_seleccionado = sender
        Dim gb_a_borrar As New GroupBox
        gb_a_borrar = consultasCaptador.gb_padre(bt_seleccionado)

        ' The loop runs backwards because each Remove shifts the indices of the controls after it.
        ' Removed controls are detached only, not disposed.
        For i As Integer = gb_a_borrar.Controls.Count - 1 To 0 Step -1
            Dim Ctl As Control = gb_a_borrar.Controls(i)
            gb_a_borrar.Controls.Remove(Ctl)
        Next

    End Sub

    ''' <summary>
    ''' Clears the search box that sits in the same group box as the clicked button.
    ''' </summary>
    Public Sub limpiar_datos_buscador(sender As Object, e As EventArgs)
        Dim consultasCaptador = New ConsultasCaptador(id_asunto_, Me._auth_id, Me.id_cliente_)

        Dim bt_limpiar_buscador As New Button
        bt_limpiar_buscador = sender
        Dim tb_buscar As New TextBox
        Dim gb_padre As New GroupBox
        gb_padre = consultasCaptador.gb_padre(bt_limpiar_buscador)

        For Each Ctl As Control In consultasCaptador.ObtenerControles(Of TextBox)(gb_padre)
            If Ctl.Name = "tb_buscar" Then
                tb_buscar = Ctl
                ' ResetText empties the box. This raises TextChanged when the box held text, so
                ' the grid is refiltered with an empty search.
                tb_buscar.ResetText()
            End If

        Next

    End Sub
    ''' <summary>
    ''' Refilters the hotel grid from the search box text, finding the grid by the group box name
    ''' gb_listado_hoteles.
    ''' </summary>
    Private Sub tb_buscar_hoteles_por_texto(sender As Object, e As EventArgs)
        Dim consultasCaptador = New ConsultasCaptador(id_asunto_, Me._auth_id, Me.id_cliente_)
        Try
            Dim gb_formulario As New GroupBox
            ' If no group box has that name, the search continues on a new unattached group box
            ' and grid, so nothing visible changes.
            For Each ctl As Control In consultasCaptador.ObtenerControles(Of GroupBox)(tlp_nuevo_alojamiento)
                If ctl.Name = "gb_listado_hoteles" Then
                    gb_formulario = ctl
                End If
            Next
            Dim dtg_hoteles As New DataGridView
            ' If the box holds more than one grid, the last one enumerated receives the filtered
            ' data.
            For Each ctl As Control In consultasCaptador.ObtenerControles(Of DataGridView)(gb_formulario)
                dtg_hoteles = ctl
            Next

            Dim tb_buscar As New TextBox
            tb_buscar = sender
            Dim dt As New DataTable
            dt = GetFiltroDatagrid(tb_buscar)
            Dim dataBindsource As New BindingSource
            dataBindsource.DataSource = dt

            ' A new BindingSource replaces the grid's previous data source on every keystroke.
            dtg_hoteles.DataSource = dataBindsource
        Catch ex As Exception
            MsgBox("No se puede realizar la búsqueda por: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Works like the hotel search, but finds its group box by walking up from the text box. It
    ''' therefore fits any group box that holds a search box and a grid.
    ''' </summary>
    Private Sub tb_buscar_reservas_por_texto(sender As Object, e As EventArgs)
        Dim consultasCaptador = New ConsultasCaptador(id_asunto_, Me._auth_id, Me.id_cliente_)

        Try
            Dim tb_buscar As New TextBox
            tb_buscar = sender
            Dim gb_candidatos As New GroupBox

            gb_candidatos = consultasCaptador.gb_padre(tb_buscar)
            Dim dtg As New DataGridView
            For Each ctl As Control In consultasCaptador.ObtenerControles(Of DataGridView)(gb_candidatos)
                dtg = ctl
            Next

            Dim dt As New DataTable
            dt = GetFiltroDatagrid(tb_buscar)
            Dim dataBindsource As New BindingSource
            dataBindsource.DataSource = dt

            dtg.DataSource = dataBindsource
        Catch ex As Exception
            MsgBox("No se puede realizar la búsqueda por: " & ex.Message)
        End Try
    End Sub

End Class
