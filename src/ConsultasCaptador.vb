Imports System.Security.Cryptography
Imports System.ComponentModel
Imports DataGridViewAutoFilter
Imports MySqlConnector
Imports System.Data
Imports System.DirectoryServices.Protocols
Imports Microsoft.VisualBasic.ApplicationServices

Partial Public Class ConsultasCaptador



    ''' <summary>
    ''' Spliced unquoted into the INSERT and UPDATE texts below as the e_crear or e_eliminar value,
    ''' and into every cptcn_log entry, so it has to be text that MySQL reads as a value in that
    ''' position.
    ''' </summary>
    Public _auth_id As String
    Public _permisos As ArrayList
    Public asunto As Integer
    Public id_cliente As Integer
    ''' <summary>
    ''' Each Get method below clears its own table, refills it and returns that same instance, so a
    ''' caller still holding an earlier result sees its rows replaced by the next call.
    ''' </summary>
    Dim todosEmpleados1 As New DataTable
    Dim todosDirectivos As New DataTable
    Dim todosEmpleadosPortugal As New DataTable
    Dim todosEmpleadosListado As New DataTable
    Dim todos_personal_disponible As New DataTable
    Dim todosmenu As New DataTable
    Dim todossubmenu As New DataTable
    ''' <summary>
    ''' GetCaracteristicas and GetCaracteristicas_secundarios both fill this table, so calling
    ''' either one empties and refills the table the other last returned.
    ''' </summary>
    Dim todoscaracteristicas As New DataTable
    Dim datocaracteristica As New DataTable
    Dim datoestado As New DataTable


    Dim TodosAsuntos As New DataTable
    Public orden As Integer = 0
    ''' <summary>
    ''' The parameters arrive as strings and are stored in Integer fields through Visual Basic's
    ''' implicit conversion, so a non-numeric asunto or id_cliente raises an InvalidCastException
    ''' here.
    ''' </summary>
    Public Sub New(asunto As String, _auth_id As String, id_cliente As String)
        Me.asunto = asunto
        Me._auth_id = _auth_id
        Me.id_cliente = id_cliente
    End Sub

    ''' <summary>
    ''' Returns the asunto as nombre and id_asunto as codigo for each row whose estado_asunto_libro
    ''' is one of the three listed values; the OR conditions are the whole WHERE clause.
    ''' </summary>
    Public Function GetAsuntos() As DataTable
        ' Each call uses its own Conexion, opened here and closed in the Finally, so the
        ' connection is released even when Fill throws, and the exception still reaches the
        ' caller.
        Dim cn As New Conexion
        If Not cn.isOpen Then
            cn.abrirConexion()
        End If

        Dim sqlTexto As String = "SELECT asunto AS nombre, id_asunto AS codigo FROM asuntos WHERE 
estado_asunto_libro ='Abierto' or estado_asunto_libro ='Gastos Delegación' or estado_asunto_libro='Gastos Generales'"
        Dim adaptador As New MySqlDataAdapter(sqlTexto, cn.conexion)

        ' Fill appends to whatever rows the table already holds, so without this Clear a second
        ' call would return the previous asuntos plus the new ones.
        TodosAsuntos.Clear()
        Try
            adaptador.Fill(TodosAsuntos)
        Finally
            cn.cerrarConexion()
        End Try

        Return TodosAsuntos
    End Function

    Public Function GetMenus() As DataTable
        Dim cn As New Conexion
        If Not cn.isOpen Then
            cn.abrirConexion()
        End If

        ' The ordinal column alone decides the order of the rows handed back.
        Dim sqlTexto As String = "SELECT * FROM cptcn_menu_principal_form ORDER BY ordinal"
        Dim adaptador As New MySqlDataAdapter(sqlTexto, cn.conexion)

        todosmenu.Clear()
        Try
            adaptador.Fill(todosmenu)
        Finally
            cn.cerrarConexion()
        End Try

        Return todosmenu
    End Function

    Public Function GetSubMenus(ByVal id_menu As Integer) As DataTable
        Dim cn As New Conexion
        If Not cn.isOpen Then
            cn.abrirConexion()
        End If

        ' id_menu is an Integer, so the concatenated text is always a plain number; there is no
        ' ORDER BY, so submenus come back in whatever order MySQL returns them.
        Dim sqlTexto As String = "SELECT * FROM cptcn_menu_submenu_form WHERE id_menu = " & id_menu
        Dim adaptador As New MySqlDataAdapter(sqlTexto, cn.conexion)

        todossubmenu.Clear()
        Try
            adaptador.Fill(todossubmenu)
        Finally
            cn.cerrarConexion()
        End Try

        Return todossubmenu
    End Function

    Public Function GetCaracteristicas(ByVal id_elemento As Integer, ByVal tipo_caracteristica As String) As DataTable
        Dim cn As New Conexion
        If Not cn.isOpen Then
            cn.abrirConexion()
        End If

        ' tipo_caracteristica is pasted inside the parentheses, so the caller passes a
        ' comma-separated list: "2,5" yields IN (2,5), while an empty string yields IN (), which
        ' MySQL rejects, so Fill throws and the Finally still closes the connection.
        Dim sqlTexto As String = "SELECT * FROM cptcn_caracteristicas WHERE id_elemento_general = " & id_elemento & " AND id_tipo_caracteristica IN (" & tipo_caracteristica & ") ORDER BY orden;"
        Dim adaptador As New MySqlDataAdapter(sqlTexto, cn.conexion)

        todoscaracteristicas.Clear()
        Try
            adaptador.Fill(todoscaracteristicas)
        Finally
            cn.cerrarConexion()
        End Try

        Return todoscaracteristicas
    End Function

    Public Function GetCaracteristicas_secundarios(ByVal id_elemento As Integer, ByVal tipo_caracteristica As String) As DataTable
        Dim cn As New Conexion
        If Not cn.isOpen Then
            cn.abrirConexion()
        End If

        ' Same query shape as GetCaracteristicas, but it filters on id_elemento_secundario in
        ' cptcn_caracteristicas_secundarios.
        Dim sqlTexto As String = "SELECT * FROM cptcn_caracteristicas_secundarios WHERE id_elemento_secundario = " & id_elemento & " AND id_tipo_caracteristica IN (" & tipo_caracteristica & ") ORDER BY orden;"
        Dim adaptador As New MySqlDataAdapter(sqlTexto, cn.conexion)

        todoscaracteristicas.Clear()
        Try
            adaptador.Fill(todoscaracteristicas)
        Finally
            cn.cerrarConexion()
        End Try

        Return todoscaracteristicas
    End Function

    Public Function Gettag_texto(ByVal id_elemento As Integer) As String
        ' Stays empty when no row matches id_elemento, so an empty result can mean either no
        ' element or an empty tag.
        Dim tag_texto As String = ""
        Dim cn As New Conexion
        If Not cn.isOpen Then
            cn.abrirConexion()
        End If
        Dim dr As MySqlDataReader

        Dim sqlTexto As String = "SELECT tag_texto FROM cptcn_elementos_generales WHERE id_elemento_general = " & id_elemento
        dr = cn.consulta(sqlTexto)
        Try
            ' When several rows match, each pass overwrites tag_texto, so the last row read wins.
            While dr.Read
                tag_texto = dr("tag_texto")
            End While
        Finally
            dr.Close()
            cn.cerrarConexion()
        End Try

        Return tag_texto
    End Function


    Public Function GetEmpleadosAlta(ByVal fecha As String) As DataTable
        Dim cn As New Conexion
        ' In Visual Basic, comparing a String with Nothing treats Nothing as the empty string, so
        ' both a null list and an empty list add no clause; a list such as "12,40" becomes HAVING
        ' e.cod_empleado NOT IN (12,40).
        Dim bajas As String = bajas_definitivas()
        If bajas = Nothing Then
            bajas = ""
        Else
            bajas = "HAVING e.cod_empleado NOT IN (" & bajas & ")"
        End If
        If Not cn.isOpen Then cn.abrirConexion()

        ' The jr subquery gives one delegation per employee, taken from the first source that has
        ' one: the jr category, then the home delegation, then the open management assignment,
        ' then the latest contract's account. Position likewise comes from the jr category, then
        ' the open fr entry, then the latest contract's oficio and categoria, then e.oficio. The
        ' outer query keeps employees whose company-100 contract range covers @fecha.
        Dim sqlTexto As String =
            "WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
		cc as (SELECT hc.cod_empleado, ccc.id_delegacion FROM historico_contratos as hc LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion 
					LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 
					WHERE hc2.cod_empleado = hc.cod_empleado)),
		hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 
					WHERE ((hc.f_baja > ADDDATE(NOW(),-365*3) or hc.f_baja IS NULL)))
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
UCASE(concat(e.apellidos, ', ', e.nombre)) AS nombre, 
e.cod_empleado as codigo, 
UCASE(jr.puesto) as categoria, 
UCASE(jr.delegacion) as delegacion, 
UCASE(If(hc.f_baja IS NULL, if(hc.f_alta > @fecha, 'Prevision de entrada', If(hc.f_alta <= @fecha,'Alta', 'Sin Histórico')),if(hc.f_baja < @fecha,'En Cartera', 'Alta (con Baja planificada)'))) as estado_empleado,
UCASE(hc.f_baja) as f_baja 
FROM empleados as e 
LEFT JOIN jr on jr.cod_empleado=e.cod_empleado 
INNER JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado AND (@fecha >= hc.f_alta AND (@fecha <= hc.f_baja OR hc.f_baja IS NULL)) 
INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa=100 " & bajas &
            " ORDER BY nombre"

        ' The latest-contract fallback matches only when the employee's overall most recent
        ' contract is also in the hc subquery, which holds company-100 contracts that are open or
        ' ended within 365*3 days; otherwise the position falls through to e.oficio.
        Dim adaptador As New MySqlDataAdapter(sqlTexto, cn.conexion)
        ' @fecha is bound as a string and compared with f_alta and f_baja, so it should be in a
        ' form MySQL reads as a date, such as year-month-day. With f_baja NULL and f_alta on or
        ' before @fecha the state is ALTA; with f_baja on or after @fecha it is ALTA (CON BAJA
        ' PLANIFICADA).
        adaptador.SelectCommand.Parameters.AddWithValue("@fecha", fecha)

        todosEmpleados1.Clear()
        Try
            adaptador.Fill(todosEmpleados1)
        Finally
            cn.cerrarConexion()
        End Try
        GetEmpleadosAlta = todosEmpleados1
    End Function
    ''' <summary>
    ''' Uses the same jr subquery and state labels as GetEmpleadosAlta, but it inner joins
    ''' cptcn_bajasdefinitivas with id_causa = 6, so only employees that have such a row are kept.
    ''' It applies no bajas_definitivas exclusion and orders by codigo.
    ''' </summary>
    Public Function GetDirectivos(ByVal fecha As String) As DataTable
        Dim cn As New Conexion
        If Not cn.isOpen Then cn.abrirConexion()

        Dim sqlTexto As String =
            "WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
		cc as (SELECT hc.cod_empleado, ccc.id_delegacion FROM historico_contratos as hc LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion 
					LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 
					WHERE hc2.cod_empleado = hc.cod_empleado)),
		hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 
					WHERE ((hc.f_baja > ADDDATE(NOW(),-365*3) or hc.f_baja IS NULL)))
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
SELECT DISTINCT UCASE(concat(e.apellidos, ', ', e.nombre)) AS nombre, e.cod_empleado as codigo, UCASE(jr.puesto) as categoria, 
UCASE(jr.delegacion) as delegacion, UCASE(If(hc.f_baja IS NULL, if(hc.f_alta > @fecha, 'Prevision de entrada', If(hc.f_alta <= @fecha,'Alta', 'Sin Histórico')),if(hc.f_baja < @fecha,'En Cartera', 'Alta (con Baja planificada)'))) as estado_empleado,
UCASE(hc.f_baja) as f_baja FROM empleados as e LEFT JOIN jr on jr.cod_empleado=e.cod_empleado INNER JOIN cptcn_bajasdefinitivas as bd on bd.cod_empleado=e.cod_empleado AND id_causa=6 INNER JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado AND (@fecha >= hc.f_alta AND (@fecha <= hc.f_baja OR hc.f_baja IS NULL)) 
INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa=100 ORDER BY codigo"


        Dim adaptador As New MySqlDataAdapter(sqlTexto, cn.conexion)
        adaptador.SelectCommand.Parameters.AddWithValue("@fecha", fecha)

        todosDirectivos.Clear()
        Try
            adaptador.Fill(todosDirectivos)
        Finally
            cn.cerrarConexion()
        End Try
        GetDirectivos = todosDirectivos
    End Function
    ''' <summary>
    ''' Same query and exclusion list as GetEmpleadosAlta, except that the outer contract join
    ''' requires cod_empresa = 110; the jr subquery text is unchanged, so its position fallback
    ''' still reads only company-100 contracts.
    ''' </summary>
    Public Function GetEmpleadosPortugal(ByVal fecha As String) As DataTable
        Dim cn As New Conexion
        Dim bajas As String = bajas_definitivas()
        If bajas = Nothing Then
            bajas = ""
        Else
            bajas = "HAVING e.cod_empleado NOT IN (" & bajas & ")"
        End If
        If Not cn.isOpen Then cn.abrirConexion()
        Dim sqlTexto As String =
            "WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
		cc as (SELECT hc.cod_empleado, ccc.id_delegacion FROM historico_contratos as hc LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion 
					LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 
					WHERE hc2.cod_empleado = hc.cod_empleado)),
		hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 
					WHERE ((hc.f_baja > ADDDATE(NOW(),-365*3) or hc.f_baja IS NULL)))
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
SELECT DISTINCT UCASE(concat(e.apellidos, ', ', e.nombre)) AS nombre, e.cod_empleado as codigo, UCASE(jr.puesto) as categoria,  
UCASE(jr.delegacion) as delegacion, UCASE(If(hc.f_baja IS NULL, if(hc.f_alta > @fecha, 'Prevision de entrada', If(hc.f_alta <= @fecha,'Alta', 'Sin Histórico')),if(hc.f_baja < @fecha,'En Cartera', 'Alta (con Baja planificada)'))) as estado_empleado,
UCASE(hc.f_baja) as f_baja FROM empleados as e LEFT JOIN jr on jr.cod_empleado=e.cod_empleado INNER JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado AND (@fecha >= hc.f_alta AND (@fecha <= hc.f_baja OR hc.f_baja IS NULL)) 
INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa=110 " &
            bajas & " ORDER BY nombre"
        Dim adaptador As New MySqlDataAdapter(sqlTexto, cn.conexion)
        adaptador.SelectCommand.Parameters.AddWithValue("@fecha", fecha)

        todosEmpleadosPortugal.Clear()
        Try
            adaptador.Fill(todosEmpleadosPortugal)
        Finally
            cn.cerrarConexion()
        End Try
        GetEmpleadosPortugal = todosEmpleadosPortugal
    End Function
    ''' <summary>
    ''' Inserts a row for the element type given by id_elemento and returns the id read back through
    ''' cn.ultimo_id; only id_elemento = 1 names a table, and the result is 0 whenever the Try block
    ''' fails before that id is assigned.
    ''' </summary>
    Public Function wm_anadir_elemento(ByVal id_elemento As Integer, ByVal codigo_elemento As String, ByVal id_asunto As Integer) As Integer
        Dim tabla_elemento As String = ""
        Dim campo_elemento As String = ""
        Dim id_nuevo_elemento As Integer
        Dim sql_insert_elemento As String = ""
        Dim cn As New Conexion
        If Not cn.isOpen Then
            cn.abrirConexion()
        End If

        If id_elemento = 1 Then
            tabla_elemento = "cptcn_proceso_seleccion"
            campo_elemento = "cod_proceso_seleccion"
            ' The element code travels as a bound parameter, while _auth_id and id_asunto are
            ' concatenated into the text; f_crear comes from the server's Now().
            sql_insert_elemento = "INSERT INTO " & tabla_elemento & " (" & campo_elemento & ", f_crear, e_crear, id_asunto) VALUES (@codigo_elemento, Now(), " & _auth_id & ", " & id_asunto & ")"
        End If

        Try
            ' For any id_elemento other than 1, both the command text and tabla_elemento are still
            ' empty at this point.
            Dim cmd_insert As New MySqlCommand(sql_insert_elemento, cn.conexion)
            cmd_insert.Parameters.AddWithValue("@codigo_elemento", codigo_elemento)
            cmd_insert.ExecuteNonQuery()
            ' Read while the connection that ran the INSERT is still open; cerrarConexion comes
            ' only after it.
            id_nuevo_elemento = cn.ultimo_id(tabla_elemento)
            cn.cerrarConexion()
        Catch ex As Exception
            cn.cerrarConexion()
            MsgBox("Error numero: " & Err.Number & Err.Description)
            ' The failed SQL and the exception message go to cptcn_log with each single quote
            ' turned into a double quote, so it's becomes it"s and cannot end the literal early;
            ' the message box shows Err.Number and Err.Description joined with no separator.
            Dim insert_log As Integer = ejecutar_insert("INSERT INTO cptcn_log (descripcion, ex, e_crear, f_crear) VALUES ('" & sql_insert_elemento.Replace("'", """") & "', '" & ex.Message.Replace("'", """") & "', " & _auth_id & ", Now())")
        End Try

        Return id_nuevo_elemento
    End Function
    ''' <summary>
    ''' Returns the id_estado column of the row with f_eliminar NULL whose campo_cod equals id_, or
    ''' -1 when no row matches or the query fails; with no declared return type, the Integer comes
    ''' back as Object.
    ''' </summary>
    Function existe_estado(ByVal tabla As String, ByVal id_estado As String, ByVal campo_cod As String, ByVal id_ As Integer)
        Dim id_estado_existe As Integer = -1
        Dim dr As MySqlDataReader
        Dim cn As New Conexion
        Dim sql_consulta As String = ""

        If Not cn.isOpen Then
            cn.abrirConexion()
        End If

        Try
            ' Table and column names are supplied by the caller and concatenated as identifiers,
            ' so they must be exact names that exist in the database.
            sql_consulta = "SELECT " & id_estado & " FROM " & tabla & " WHERE f_eliminar IS NULL AND " & campo_cod & " = " & id_
            dr = cn.consulta(sql_consulta)
            If dr.HasRows = False Then
                dr.Close()
                cn.cerrarConexion()
            Else
                While dr.Read
                    ' With several undeleted rows the loop keeps the last one read, so the caller
                    ' gets a single id.
                    id_estado_existe = dr(id_estado)
                End While
                dr.Close()
                cn.cerrarConexion()
            End If
        Catch ex As Exception
            cn.cerrarConexion()
            MsgBox("Error numero: " & Err.Number & Err.Description)
            Dim insert_log As Integer = ejecutar_insert("INSERT INTO cptcn_log (descripcion, ex, e_crear, f_crear) VALUES ('" & sql_consulta.Replace("'", """") & "', '" & ex.Message.Replace("'", """") & "', " & _auth_id & ", Now())")
        End Try
        Return id_estado_existe
    End Function
    ''' <summary>
    ''' Derives a state number from two dated characteristics of the element and records it: an
    ''' active state row, if present, is marked deleted and replaced by a new row, otherwise a first
    ''' row is inserted. Only id_elemento = 1 sets the table and column names.
    ''' </summary>
    Function wm_anadir_estado(ByVal id_elemento As Integer, ByVal id_ As Integer) As String
        Dim tabla_estado As String = ""
        Dim campo_elemento As String = ""
        Dim campo_estado As String = ""
        Dim id_estado_existe As Integer = -1

        If id_elemento = 1 Then
            tabla_estado = "cptcn_datos_estados_proceso_seleccion"
            campo_elemento = "id_proceso_seleccion"
            campo_estado = "id_estado_proceso_seleccion"
        End If
        Dim cn As New Conexion
        If Not cn.isOpen Then
            cn.abrirConexion()
        End If

        Dim sql_insert_curso As String = ""

        Try
            ' existe_estado opens and closes its own connection, so the lookup sees the data as it
            ' was before any change made through cn below.
            id_estado_existe = existe_estado(tabla_estado, campo_estado, campo_elemento, id_)

            Dim table_datos_carac As New DataTable
            ' Characteristic rows always come from the proceso_seleccion table; only the column in
            ' the WHERE depends on the branch above.
            table_datos_carac = consulta_datatable("SELECT c.* FROM cptcn_datos_caracteristicas_proceso_seleccion as c WHERE c." & campo_elemento & " = " & id_)

            Dim fecha_mayor As DateTime
            Dim fecha_menor As DateTime
            ' id_caracteristica 1 fills fecha_mayor and 2 fills fecha_menor, parsed by
            ' DateTime.Parse under the current culture; a missing row leaves DateTime.MinValue,
            ' and a repeated id keeps the last row's value.
            For Each row In table_datos_carac.Rows
                If row("id_caracteristica") = 1 Then
                    fecha_mayor = DateTime.Parse(row("valor"))
                ElseIf row("id_caracteristica") = 2 Then
                    fecha_menor = DateTime.Parse(row("valor"))
                End If
            Next

            Dim estado As Integer
            ' With fecha_mayor ten days ago, a fecha_menor twenty days ahead gives 2, and three
            ' days ahead gives 3; a future fecha_mayor gives 1 whatever fecha_menor is. When
            ' fecha_menor equals Now plus seven days, neither later test holds and estado keeps
            ' its default 0.
            If Now() < fecha_mayor Then
                estado = 1
            ElseIf Now() >= fecha_mayor And fecha_menor > Now().AddDays(7) Then
                estado = 2
            ElseIf Now().AddDays(7) > fecha_menor Then
                estado = 3
            End If

            ' The UPDATE comes first and stamps the old row as deleted. The INSERT ... SELECT that
            ' follows still finds that row by its state id, because it doesn't filter on
            ' f_eliminar, and the new row it writes sets no f_eliminar.
            If (id_estado_existe <> -1) Then
                sql_insert_curso = "UPDATE " & tabla_estado & " SET f_eliminar = Now(), e_eliminar = " & _auth_id & " WHERE " & campo_estado & " = " & id_estado_existe
                cn.manipuladorDatos(sql_insert_curso)

                ' With estado between 0 and 3, the IIf calls pick the computed estado and Now()
                ' for id_estado_activo and f_estado_activo.
                sql_insert_curso = "INSERT INTO " & tabla_estado & " (" & campo_elemento & ",id_estado_activo, f_estado_activo, f_crear, e_crear) SELECT 
            " & id_ & ", " & IIf(estado = -1, "id_estado_activo", estado) & ", " & IIf(estado = -1, "f_estado_activo", "Now()") & ", Now(), " & _auth_id & " FROM 
            " & tabla_estado & " WHERE " & campo_estado & " = " & id_estado_existe
                cn.manipuladorDatos(sql_insert_curso)
            Else
                ' This is the first state for the element: a single VALUES row with the computed
                ' estado and the server's Now().
                sql_insert_curso = "INSERT INTO " & tabla_estado & " (" & campo_elemento & ",id_estado_activo, f_estado_activo, f_crear, e_crear) VALUES 
            (" & id_ & ", " & IIf(estado = -1, "Null", estado) & ", " & IIf(estado = -1, "Null", "Now()") & ", Now(), " & _auth_id & ")"
                cn.manipuladorDatos(sql_insert_curso)
            End If

            cn.cerrarConexion()
        Catch ex As Exception
            cn.cerrarConexion()
            MsgBox("Error numero: " & Err.Number & Err.Description)
            ' Logs whatever sql_insert_curso held when the failure happened: the UPDATE, one of
            ' the INSERTs, or an empty string if the lookup or the date parsing failed first.
            Dim insert_log As Integer = ejecutar_insert("INSERT INTO cptcn_log (descripcion, ex, e_crear, f_crear) VALUES ('" & sql_insert_curso.Replace("'", """") & "', '" & ex.Message.Replace("'", """") & "', " & _auth_id & ", Now())")
        End Try
    End Function


End Class
