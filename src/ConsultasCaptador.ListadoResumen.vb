Imports MySqlConnector
Partial Public Class ConsultasCaptador
    ''' <summary>
    ''' Builds the summary pivot script for one selection process, and the variant depends on d_i.
    ''' "d" gives one row per shift and area, "i" gives one row per shift for entries with no
    ''' subcapitulo, and "t" gives one row per area under a fixed 'Dia-Noche' shift label. Any other
    ''' d_i returns an empty string.
    ''' </summary>
    Public Function consulta_listado_excel_completo_resumen(id_proceso_seleccion As Integer, d_i As String) As String
        ' The category columns are fetched with the same d_i, so the pivot columns come from the
        ' same id_subcapitulo split (NOT NULL for d and t, NULL for i) that the main WHERE clause
        ' applies.
        Dim consulta_categorias As String = consulta_categorias_resumen(id_proceso_seleccion, d_i)
        Dim sql As String = ""

        Select Case d_i
            Case "d"
                ' The script holds two statements: it first stores the process id in the session
                ' variable @id_proceso_seleccion, which the WHERE clause and its subquery then
                ' reuse. The employee count per agrupacion, shift and category adds one for every
                ' row with a NULL cod_empleado to the number of distinct non-null codes; codes 5,
                ' 5 and NULL give 1 + 1 = 2. Area codes are cut to their first 10 characters. WITH
                ' ROLLUP adds a subtotal row per shift, with AREA NULL, and a grand total row,
                ' with both NULL.
                sql = "SET @id_proceso_seleccion := " & id_proceso_seleccion & "; " & vbCrLf &
"SELECT" & vbCrLf &
"a.cod_turno as `TURNO`," & vbCrLf &
"a.cod_subcapitulo AS `AREA` " & consulta_categorias & " FROM" & vbCrLf &
"(SELECT cuenta.*, SUBSTR(s.cod_subcapitulo FROM 1 FOR 10) as cod_subcapitulo FROM (SELECT " & vbCrLf &
"tt.cod_turno," & vbCrLf &
"sum(IF(ISNULL(l.cod_empleado), 1, 0)) + COUNT(DISTINCT l.Cod_empleado) as cta_empleados," & vbCrLf &
"sc.id_agrupacion," & vbCrLf &
"ct.descripcion," & vbCrLf &
"ct.id_categoria" & vbCrLf &
"FROM cptcn_listados as l" & vbCrLf &
"LEFT JOIN cptcn_nodo_estructura as e on e.id_estructura=l.id_estructura" & vbCrLf &
"LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo" & vbCrLf &
"LEFT JOIN cptcn_subcapitulos as sc on sc.id_subcapitulo=l.id_subcapitulo" & vbCrLf &
"LEFT JOIN cptcn_categorias as ct on ct.id_categoria=l.id_categoria" & vbCrLf &
"LEFT JOIN cptcn_turnos as tt on tt.id_turno=l.id_turno" & vbCrLf &
"WHERE l.id_proceso_seleccion = @id_proceso_seleccion AND l.f_eliminar IS NULL AND (l.confirmado IS NULL or l.confirmado='Confirmado' or l.confirmado='Pendiente') AND l.id_estructura IN (SELECT id_estructura FROM cptcn_nodo_estructura WHERE id_proceso_seleccion = @id_proceso_seleccion AND f_eliminar IS NULL) AND l.id_subcapitulo IS NOT NULL " & vbCrLf &
"GROUP BY sc.id_agrupacion, l.id_turno, l.id_categoria) as cuenta LEFT JOIN cptcn_subcapitulos as s on s.id_subcapitulo=cuenta.id_agrupacion) as a" & vbCrLf &
"GROUP BY a.cod_turno, a.cod_subcapitulo WITH ROLLUP;"
            ' Only rows with id_subcapitulo IS NULL are kept, and the inner grouping is by shift
            ' and category alone. The outer query outputs TURNO plus the category columns, with a
            ' rollup total row where TURNO is NULL.
            Case "i"
                sql = "SET @id_proceso_seleccion := " & id_proceso_seleccion & ";
        SELECT
        a.cod_turno as `TURNO` " & consulta_categorias & " FROM
        (SELECT cuenta.*, s.cod_subcapitulo FROM (SELECT 
        tt.cod_turno,
        sum(IF(ISNULL(l.cod_empleado), 1, 0)) + COUNT(DISTINCT l.Cod_empleado) as cta_empleados,
        sc.id_agrupacion,
        ct.descripcion,
        ct.id_categoria
        FROM cptcn_listados as l
        LEFT JOIN cptcn_nodo_estructura as e on e.id_estructura=l.id_estructura
        LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo
        LEFT JOIN cptcn_subcapitulos as sc on sc.id_subcapitulo=l.id_subcapitulo
        LEFT JOIN cptcn_categorias as ct on ct.id_categoria=l.id_categoria
        LEFT JOIN cptcn_turnos as tt on tt.id_turno=l.id_turno
        WHERE l.id_proceso_seleccion = @id_proceso_seleccion AND l.f_eliminar IS NULL AND (l.confirmado IS NULL or l.confirmado='Confirmado' or l.confirmado='Pendiente') AND l.id_estructura IN (SELECT id_estructura FROM cptcn_nodo_estructura WHERE id_proceso_seleccion = @id_proceso_seleccion AND f_eliminar IS NULL) AND l.id_subcapitulo IS NULL
        GROUP BY l.id_turno, l.id_categoria) as cuenta LEFT JOIN cptcn_subcapitulos as s on s.id_subcapitulo=cuenta.id_agrupacion) as a
        GROUP BY a.cod_turno WITH ROLLUP"
            ' The turnos table is not joined, and every row gets the literal 'Dia-Noche'. The
            ' inner grouping includes l.id_estructura, so one employee listed under two structures
            ' in the same agrupacion and category is counted once per structure. The outer rollup
            ' adds a final total row with AREA NULL.
            Case "t"
                sql = "SET @id_proceso_seleccion := " & id_proceso_seleccion & "; " & vbCrLf &
"SELECT" & vbCrLf &
"'Dia-Noche' as `TURNO`," & vbCrLf &
"a.cod_subcapitulo AS `AREA` " & consulta_categorias & " FROM" & vbCrLf &
"(SELECT cuenta.*, SUBSTR(s.cod_subcapitulo FROM 1 FOR 10) as cod_subcapitulo FROM (SELECT " & vbCrLf &
"sum(IF(ISNULL(l.cod_empleado), 1, 0)) + COUNT(DISTINCT l.Cod_empleado) as cta_empleados," & vbCrLf &
"sc.id_agrupacion," & vbCrLf &
"ct.descripcion," & vbCrLf &
"ct.id_categoria" & vbCrLf &
"FROM cptcn_listados as l" & vbCrLf &
"LEFT JOIN cptcn_nodo_estructura as e on e.id_estructura=l.id_estructura" & vbCrLf &
"LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo" & vbCrLf &
"LEFT JOIN cptcn_subcapitulos as sc on sc.id_subcapitulo=l.id_subcapitulo" & vbCrLf &
"LEFT JOIN cptcn_categorias as ct on ct.id_categoria=l.id_categoria" & vbCrLf &
"WHERE l.id_proceso_seleccion = @id_proceso_seleccion AND l.f_eliminar IS NULL AND (l.confirmado IS NULL or l.confirmado='Confirmado' or l.confirmado='Pendiente') AND l.id_estructura IN (SELECT id_estructura FROM cptcn_nodo_estructura WHERE id_proceso_seleccion = @id_proceso_seleccion AND f_eliminar IS NULL) AND l.id_subcapitulo IS NOT NULL" & vbCrLf &
"GROUP BY sc.id_agrupacion, l.id_categoria, l.id_estructura) as cuenta LEFT JOIN cptcn_subcapitulos as s on s.id_subcapitulo=cuenta.id_agrupacion) as a" & vbCrLf &
"GROUP BY a.cod_subcapitulo WITH ROLLUP;"
        End Select

        Return sql
    End Function
    ''' <summary>
    ''' Returns the SELECT fragment of pivot columns, with one SUM(CASE ...) per distinct category
    ''' description, aliased with that description. It returns an empty string when no category is
    ''' found or d_i is unknown, and the caller's SELECT then keeps only its fixed columns.
    ''' </summary>
    Public Function consulta_categorias_resumen(id_proceso_seleccion As Integer, d_i As String) As String
        Dim consulta_string As String = ""

        Dim dt_categorias As New DataTable

        ' Categories come from every non-deleted listing row of the process, whatever its
        ' confirmado value, while the main query filters on confirmado. A category can therefore
        ' appear as a column whose sums are all zero.
        Select Case d_i
            Case "d", "t"
                dt_categorias = consulta_datatable("SELECT DISTINCT ct.descripcion FROM cptcn_listados as l " & vbCrLf &
"LEFT JOIN cptcn_categorias as ct on ct.id_categoria=l.id_categoria" & vbCrLf &
"WHERE l.f_eliminar IS NULL AND l.id_subcapitulo IS NOT NULL AND l.id_proceso_seleccion = " & id_proceso_seleccion & " ORDER BY ct.orden DESC;")
            Case "i"
                dt_categorias = consulta_datatable("SELECT DISTINCT ct.descripcion FROM cptcn_listados as l " & vbCrLf &
"LEFT JOIN cptcn_categorias as ct on ct.id_categoria=l.id_categoria" & vbCrLf &
"WHERE l.f_eliminar IS NULL AND l.id_subcapitulo IS NULL AND l.id_proceso_seleccion = " & id_proceso_seleccion & " ORDER BY ct.orden DESC;")
        End Select
        ' Each fragment is prepended, so the DESC order of ct.orden comes out as ascending column
        ' order. For example, "B" (orden 2) and then "A" (orden 1) yield the A column first and
        ' then B. Backslashes and quotes are doubled only inside the string literal; the
        ' backquoted alias uses the raw description.
        If dt_categorias.Rows.Count <> 0 Then
            For Each row As Object In dt_categorias.Rows
                Dim descripcion_sql As String = row("descripcion").ToString().Replace("\", "\\").Replace("'", "''")
                consulta_string = "SUM( CASE WHEN a.descripcion = '" & descripcion_sql & "' THEN a.cta_empleados ELSE 0 END ) AS `" & row("descripcion") & "`, " & consulta_string
            Next
            ' Drops the trailing ", " and adds a leading one, so the fragment can follow the last
            ' fixed column directly.
            consulta_string = ", " & consulta_string.Substring(0, consulta_string.Length - 2)
        End If

        Return consulta_string
    End Function

    ''' <summary>
    ''' Builds the per-employee training-status query for a process. With no required courses it
    ''' returns a query that lists only the distinct employee codes. Otherwise it joins one CTE per
    ''' required course, which adds one status column per course.
    ''' </summary>
    Public Function consulta_cursos(id_proceso_seleccion As Integer, id_asunto As Integer) As String
        Dim consulta_string As String
        Dim dt_cursos As DataTable = tabla_con_datos_curso_por_proceso(id_proceso_seleccion)

        If dt_cursos.Rows.Count = 0 Then
            consulta_string =
                "WITH " & vbCrLf &
                "c AS (" & vbTab & "SELECT u.id_empleado, u.id_curso, MAX(u.f_realizacion) as f_realizacion, IFNULL( v.int_dias, 50000 ) as int_dias, DATE_FORMAT( ADDDATE(  Max(u.f_realizacion), IFNULL( v.int_dias, 50000 )), '%Y-%m-%d' ) AS vencimiento" &
                " FROM empleados_uploads_cursos AS u" &
                " LEFT JOIN cursos AS c ON c.id_curso = u.id_curso" &
                " LEFT JOIN periodos_validez AS v ON v.id_periodo_validez = c.id_periodo_validez" &
                " WHERE u.id_upload IS NOT NULL AND u.id_curso = 0" &
                " GROUP BY u.id_empleado, u.id_curso" &
                " ), " & vbCrLf &
                "p AS (SELECT p.id_proceso_seleccion, GROUP_CONCAT(DATE_FORMAT(IF(c.id_caracteristica =1, c.valor, ''), '%Y-%m-%d')) as inicio, GROUP_CONCAT(DATE_FORMAT(IF(c.id_caracteristica =2, c.valor, ''), '%Y-%m-%d')) as fin FROM cptcn_proceso_seleccion as p" &
                " LEFT JOIN cptcn_datos_caracteristicas_proceso_seleccion as c on c.id_proceso_seleccion=p.id_proceso_seleccion" &
                " WHERE p.id_proceso_seleccion = " & id_proceso_seleccion & " AND c.f_eliminar IS NULL)" & vbCrLf &
                "SELECT DISTINCT" & vbTab & "l.cod_empleado as trabajador FROM cptcn_listados AS l" &
                " LEFT JOIN c ON c.id_empleado = l.cod_empleado" &
                " LEFT JOIN p on p.id_proceso_seleccion=l.id_proceso_seleccion" &
                " WHERE l.id_proceso_seleccion = " & id_proceso_seleccion & " AND l.f_eliminar IS NULL ORDER BY l.cod_empleado"
        Else
            'arl con los id_curso y los nombres de los cursos
            Dim arl_cursos As New ArrayList
            ' Each course row becomes a Hashtable keyed by column name. The three builder
            ' functions below walk this list in the same order and number their CTEs tabla_10,
            ' tabla_11 and so on. For that reason the list must not change between the three
            ' calls.
            For Each row As Object In dt_cursos.Rows
                Dim c As New Hashtable
                c.Add("id_curso", row("id_curso"))
                c.Add("curso", row("curso"))
                c.Add("nombre_mostrar", row("nombre_mostrar"))
                c.Add("concatenar", row("concatenar"))
                c.Add("cod_formacion_configuracion_generica", row("cod_formacion_configuracion_generica"))
                arl_cursos.Add(c)
            Next

            ' Each CTE holds the literal placeholder XXX where the process id goes, and it is
            ' replaced here after the CTE text is built.
            Dim tablas_cursos_en_listado As String = Me.tablas_cursos_en_listado(arl_cursos).Replace("XXX", id_proceso_seleccion)
            Dim columnas_cursos_en_listado As String = Me.columnas_cursos_en_listado(arl_cursos)
            Dim leftjoin_cursos_en_listado As String = Me.leftjoin_cursos_en_listado(arl_cursos)

            consulta_string =
                "WITH " & vbCrLf & " " & tablas_cursos_en_listado & " SELECT l.cod_empleado as trabajador, " & columnas_cursos_en_listado & " FROM cptcn_listados as l " & leftjoin_cursos_en_listado & " WHERE l.id_proceso_seleccion = " & id_proceso_seleccion & " and l.f_eliminar IS NULL"
        End If
        Return consulta_string
    End Function
    ''' <summary>
    ''' Joins every concatenar value with ", ", drops the final separator, and then collapses ",,"
    ''' and ", )" left by empty or list-shaped values. An empty list makes Substring receive a
    ''' length of -2 and throw.
    ''' </summary>
    Public Function lista_cursos_filtrar(arl As ArrayList) As String
        Dim consulta_string As String = ""
        For Each ht As Hashtable In arl
            Dim critero_join As String = ""
            critero_join = ht("concatenar")
            consulta_string = consulta_string & critero_join & ", "
        Next
        consulta_string = consulta_string.Substring(0, consulta_string.Length - 2).Replace(",,", ",").Replace(", )", ")")
        Return consulta_string
    End Function
    ''' <summary>
    ''' Lists the required courses of a process, one row per id_curso because of the GROUP BY, in
    ''' training-type order. nombre_mostrar falls back to the course name and concatenar falls back
    ''' to the course id, so every course has a compatibility key. On a query error
    ''' consulta_datatable logs it and the caller gets an empty table.
    ''' </summary>
    Public Function tabla_con_datos_curso_por_proceso(id_proceso_seleccion As Integer) As DataTable
        Dim dt As DataTable = consulta_datatable("SELECT
	cs.id_curso,
	cs.curso,
	cg.cod_formacion_configuracion_generica,
	IFNULL( cs.nombre_mostrar, cs.curso ) AS nombre_mostrar,
	IFNULL( cc.concatenar, cs.id_curso ) AS concatenar
FROM
	cptcn_formacion_requerida AS c
	LEFT JOIN cptcn_formacion_configuracion_generica_cursos AS g ON g.id_formacion_configuracion_generica_curso = c.id_formacion_configuracion_generica_curso AND g.f_eliminar IS NULL 
	LEFT JOIN cursos AS cs ON cs.id_curso = g.id_curso
	LEFT JOIN cptcn_formacion_cursos_compatibles AS cc ON cc.id_curso = cs.id_curso 
	LEFT JOIN cptcn_formacion_configuracion_generica AS cg ON cg.id_formacion_configuracion_generica=g.id_formacion_configuracion_generica
	LEFT JOIN cptcn_tipos_formacion AS tf ON tf.id_tipo_formacion=c.id_tipo_formacion
WHERE 
	c.id_proceso_seleccion = " & id_proceso_seleccion & " 
	AND c.f_eliminar IS NULL
	GROUP BY cs.id_curso
	ORDER BY tf.orden;")
        Return dt
    End Function
    ''' <summary>
    ''' Produces one CTE per course, named tabla_N with N starting at 10. Inside it, l holds the
    ''' process's non-deleted employees (XXX is replaced by the caller), and uf holds each
    ''' employee's latest completion and expiry within the compatibility group equal to this
    ''' course's concatenar. Expiry is completion plus the validity days, or plus 50000 days when
    ''' the course has no validity period. Uploads with id_estado 2 are excluded.
    ''' </summary>
    Public Function tablas_cursos_en_listado(arl As ArrayList) As String
        Dim sql_tablas As String = ""
        Dim cursos_compatibles As String = ""
        Dim i As Integer = 10
        For Each ht As Hashtable In arl
            cursos_compatibles = ht("concatenar")

            ' The status reads the session variables @inicio and @fin, which this string does not
            ' set. It is OK when expiry falls more than 30 days after @fin, and PENDIENTE when it
            ' falls before @inicio minus 30 days. SIN DATOS means there is no record, and RENOVAR
            ' covers anything in between. A missing expiry is replaced by a fixed early date, so
            ' it reaches SIN DATOS only after failing the first two tests. nombre_mostrar goes
            ' into the backquoted alias unescaped.
            Dim sql As String = "tabla_" & i & " AS ( WITH u as (WITH l as ( SELECT l.cod_empleado FROM cptcn_listados AS l 
WHERE l.id_proceso_seleccion = XXX AND l.f_eliminar IS NULL ORDER BY l.cod_empleado ASC ), 
	uf as (  SELECT u.id_empleado, max( u.f_realizacion ) AS f_realizacion, max( ADDDATE( u.f_realizacion, 
IFNULL( v.int_dias, 50000 )) ) AS f_vencimiento, IF ( FIND_IN_SET( u.id_curso, cc.concatenar ), 
cc.concatenar, u.id_curso ) AS cursos_compatibles FROM empleados_uploads_cursos AS u 
LEFT JOIN uploads as p on p.id_upload=u.id_upload
LEFT JOIN cptcn_formacion_cursos_compatibles AS cc ON cc.id_curso = u.id_curso 
LEFT JOIN cursos AS c ON c.id_curso = u.id_curso LEFT JOIN periodos_validez AS v ON v.id_periodo_validez = c.id_periodo_validez 
WHERE u.id_upload IS NOT NULL AND p.id_estado !=2 GROUP BY u.id_empleado, cursos_compatibles HAVING cursos_compatibles = '" & Replace(Replace(cursos_compatibles, "\", "\\"), "'", "''") & "' ),
	u as (SELECT u.id_empleado FROM empleados_uploads_cursos AS u WHERE u.id_upload IS NOT NULL )
	SELECT l.cod_empleado, uf.cursos_compatibles, max( uf.f_realizacion ) AS f_realizacion, uf.f_vencimiento
	FROM l 
	LEFT JOIN uf ON uf.id_empleado =l.cod_empleado	
	LEFT JOIN u ON u.id_empleado =l.cod_empleado	
	GROUP BY l.cod_empleado) SELECT u.cod_empleado AS trabajador, IF ( DATEDIFF(IFNULL(u.f_vencimiento,'1999-12-31'), 
ADDDATE( @fin, 30 ))> 0, CONCAT_WS(' ', 'OK', DATE_FORMAT(IFNULL(u.f_vencimiento,''),'%d-%m-%Y')), 
IF ( DATEDIFF( IFNULL(u.f_vencimiento,'1999-12-31'), ADDDATE( @inicio,- 30 ))< 0, CONCAT_WS(' ', 'PENDIENTE', 
DATE_FORMAT(IFNULL(u.f_vencimiento,''),'%d-%m-%Y')), IF(ISNULL(u.f_vencimiento), 'SIN DATOS', 
CONCAT_WS(' ', 'RENOVAR', DATE_FORMAT( u.f_vencimiento, '%d-%m-%Y' ))))) AS `" & ht("nombre_mostrar") & "` FROM u )"
            sql_tablas = sql_tablas & sql & ", "
            i = i + 1
        Next
        ' Removes the last ", " separator; an empty list would throw here.
        sql_tablas = sql_tablas.Substring(0, sql_tablas.Length - 2)
        Return sql_tablas
    End Function
    ''' <summary>
    ''' Selects each course's status column as tabla_N.`nombre_mostrar`, using the same numbering
    ''' from 10 as tablas_cursos_en_listado.
    ''' </summary>
    Public Function columnas_cursos_en_listado(arl As ArrayList) As String
        Dim cadena As String = ""
        Dim i As Integer = 10
        For Each ht As Hashtable In arl
            Dim sql_col As String = "tabla_" & i & ".`" & ht("nombre_mostrar") & "`"
            cadena = cadena & sql_col & ", "
            i = i + 1
        Next
        cadena = cadena.Substring(0, cadena.Length - 2)
        Return cadena
    End Function
    ''' <summary>
    ''' Adds one LEFT JOIN per course CTE on trabajador = l.cod_empleado, so an employee missing
    ''' from a CTE still appears with a NULL status.
    ''' </summary>
    Public Function leftjoin_cursos_en_listado(arl As ArrayList) As String
        Dim sql_join As String = ""
        Dim i As Integer = 10
        For Each ht As Hashtable In arl
            Dim sql As String = "LEFT JOIN tabla_" & i & " on tabla_" & i & ".trabajador = l.cod_empleado"
            sql_join = sql_join & sql & " "
            i = i + 1
        Next
        ' Strips the single trailing space left by the loop.
        sql_join = sql_join.Substring(0, sql_join.Length - 1)
        Return sql_join
    End Function
    ''' <summary>
    ''' Opens a new Conexion for each call and fills a DataTable. On failure the error is logged and
    ''' the table is returned as filled so far, usually empty. The connection is closed in every
    ''' case.
    ''' </summary>
    Public Function consulta_datatable(sql As String) As DataTable
        Dim dt As New DataTable
        Dim cnn As New Conexion
        Try
            If Not cnn.isOpen Then cnn.abrirConexion()
            Dim da As New MySqlDataAdapter(sql, cnn.conexion)
            da.Fill(dt)
        Catch ex As Exception
            registrar_error(sql, ex)
        Finally
            cnn.cerrarConexion()
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Reads the rows with the connection's own reader and returns the value of column campo from
    ''' the last row where it is non-null. It returns an empty string when there are no rows, every
    ''' value is NULL, or the query fails.
    ''' </summary>
    Public Function consulta_string(sql As String, campo As String) As String
        Dim dt As String = ""
        Dim cnn As New Conexion
        Try
            If Not cnn.isOpen Then cnn.abrirConexion()
            Dim msda As New MySqlDataAdapter(sql, cnn.conexion)
            Dim DrEmp As MySqlDataReader = cnn.consulta(sql)
            If Not DrEmp.HasRows Then
                DrEmp.Close()
            Else
                While DrEmp.Read
                    If Not IsDBNull(DrEmp(campo)) Then
                        dt = DrEmp(campo)
                    End If
                End While
                DrEmp.Close()
            End If
        Catch ex As Exception
            registrar_error(sql, ex)
        Finally
            cnn.cerrarConexion()
        End Try
        Return dt
    End Function
    ''' <summary>
    ''' Sends the statement together with SELECT LAST_INSERT_ID() in the same batch, so the id comes
    ''' from the same connection that did the insert.
    ''' </summary>
    Public Function ejecutar_insert(sql As String) As Integer
        Dim id As Integer

        Dim cnn As New Conexion
        Try
            If Not cnn.isOpen Then cnn.abrirConexion()
            sql = sql & "; SELECT LAST_INSERT_ID()"
            Dim msda As New MySqlDataAdapter(sql, cnn.conexion)
            Dim DrEmp As MySqlDataReader = cnn.consulta(sql)
            If Not DrEmp.HasRows Then
                DrEmp.Close()
                ' -1 means the batch returned no rows. If an exception is thrown, id keeps its
                ' Integer default of 0.
                id = -1
            Else
                While DrEmp.Read
                    If Not IsDBNull(DrEmp("LAST_INSERT_ID()")) Then
                        id = DrEmp("LAST_INSERT_ID()")
                    End If
                End While
                DrEmp.Close()
            End If
        Catch ex As Exception
            ' Failures of statements that insert into cptcn_log are not passed to registrar_error,
            ' so a failing log write does not produce another log write.
            If sql Is Nothing OrElse Not sql.StartsWith("INSERT INTO cptcn_log") Then
                registrar_error(sql, ex)
            End If

        Finally
            cnn.cerrarConexion()
        End Try

        Return id
    End Function
    ''' <summary>
    ''' The result is 1 whether or not the statement succeeds. A failure shows up only as a row
    ''' written by registrar_error.
    ''' </summary>
    Public Function ejecutar_update(sql As String) As Integer
        Dim cnn As New Conexion
        Try
            If Not cnn.isOpen Then cnn.abrirConexion()
            cnn.manipuladorDatos(sql)
        Catch ex As Exception
            registrar_error(sql, ex)
        Finally
            cnn.cerrarConexion()
        End Try
        Return 1
    End Function

    ''' <summary>
    ''' Writes the failing SQL and the exception message to cptcn_log with parameters, after
    ''' replacing single quotes with double quotes in both. Every exception raised while logging is
    ''' swallowed, so a logging failure never reaches the caller.
    ''' </summary>
    Private Sub registrar_error(sql As String, ex As Exception)
        Dim cnn As New Conexion
        Try
            If Not cnn.isOpen Then cnn.abrirConexion()
            Using cmd As New MySqlCommand("INSERT INTO cptcn_log (descripcion, ex, e_crear, f_crear) VALUES (@descripcion, @ex, @e_crear, Now())", cnn.conexion)
                cmd.Parameters.AddWithValue("@descripcion", If(sql, String.Empty).Replace("'", """"))
                cmd.Parameters.AddWithValue("@ex", If(ex.Message, String.Empty).Replace("'", """"))
                ' e_crear gets DBNull when _auth_id converts to Nothing.
                cmd.Parameters.AddWithValue("@e_crear", If(CObj(Me._auth_id), DBNull.Value))
                cmd.ExecuteNonQuery()
            End Using
        Catch
        Finally
            cnn.cerrarConexion()
        End Try
    End Sub

    ''' <summary>
    ''' Turns one row into an INSERT on the given table. The column/value entries come back from
    ''' valores_after as Hashtables with the keys "campo", "new" and "cambio". It returns the new
    ''' id, or -1 if building or running the insert throws.
    ''' </summary>
    Public Function insert_tabla(dt As DataTable, tabla As String) As Integer
        Dim oldTable As New Hashtable
        Dim row_new As New Hashtable
        Dim returnValues As New Hashtable
        Dim returnvalor As New List(Of Hashtable)
        oldTable = data_type_schema(tabla)
        returnValues = valores_news(dt)
        returnvalor = valores_after(oldTable, row_new, returnValues, "insert")
        Dim sql As String = Nothing
        Dim columnas As String = Nothing
        Dim valores As String = Nothing
        Dim hay_datos_listado As Boolean = False
        Dim id As Integer = -1
        ' Scans every entry for a "cambio" value of "True"; one such entry is enough to go ahead
        ' with the insert.
        For i As Integer = 0 To returnvalor.Count - 1
            Dim aqui As New Hashtable
            aqui = returnvalor(i)
            For Each elemento As Object In aqui
                Dim valor As DictionaryEntry = elemento
                If valor.Key = "cambio" Then
                    If valor.Value = "True" Then
                        hay_datos_listado = True
                    End If
                End If
            Next
        Next

        'Si la fila no tiene datos con información para insertar, no se inserta
        If hay_datos_listado = False Then
            ' With no changed entry, nothing is inserted and the function returns its Integer
            ' default of 0.
            Exit Function
        End If
        For i As Integer = 0 To returnvalor.Count - 1
            Dim aqui As New Hashtable
            aqui = returnvalor(i)
            Dim campo As String = Nothing
            Dim newVal As String = Nothing

            For Each elemento As Object In aqui
                Dim valor As DictionaryEntry = elemento
                If valor.Key = "campo" Then
                    campo = valor.Value
                ElseIf valor.Key = "new" Then
                    newVal = valor.Value
                End If
            Next
            ' Columns and values are both prepended, so their order is reversed relative to
            ' returnvalor but they stay aligned pair by pair. Each "new" value is placed verbatim
            ' in VALUES, so it must already be a complete SQL literal.
            columnas = campo & ", " & columnas
            valores = newVal & ", " & valores
        Next
        ' Trims the trailing ", " from both lists. Because the earlier check found at least one
        ' entry, both lists are non-empty here.
        columnas = columnas.Substring(0, columnas.Length - 2)
        valores = valores.Substring(0, valores.Length - 2)

        Try
            sql = "INSERT INTO " & tabla & " (" & columnas & ") VALUES (" & valores & ")"
            id = ejecutar_insert(sql)
        Catch ex As Exception
            ' A failure shows a message box and is also logged before -1 is returned.
            MsgBox("Excepcion: " & ex.Message)
            registrar_error(sql, ex)
            id = -1
        End Try
        Return id
    End Function
End Class
