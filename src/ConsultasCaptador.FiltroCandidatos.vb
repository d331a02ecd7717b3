' Builds the SQL for two listings on a MySQL database. GetEmpleados_viajes_empresa runs a
' travel-booking query itself, then fills and returns a DataTable that the class holds.
' consulta_filtro_candidatos only returns SQL text for a candidate list. It assembles that text
' from a fixed WITH block, a select list, a FROM source, a set of joins and a trailing HAVING
' fragment. In that method, filtro names the filter groups to apply and aryl holds the chosen
' tokens of every group together, so each Case looks only for its own tokens. The candidate query
' leaves out the employees returned by bajas_definitivas() and reads some stored SQL fragments
' through consulta_string.
Imports System.Data.SqlClient


Partial Public Class ConsultasCaptador


    ''' <summary>
    ''' Returns one row per booking (GROUP BY Numero) from the undeleted rows of
    ''' cptcn_viajes_reservas, newest departure first. Each row is joined with the traveller,
    ''' requester, processor, agency, transport, latest contract and delegation/job data. limite is
    ''' appended verbatim after ORDER BY, so it must be empty or start with a space, as a LIMIT
    ''' clause would.
    ''' </summary>
    Public Function GetEmpleados_viajes_empresa(mes_curso As String, ano_curso As String, limite As String) As DataTable
        Dim bajas_dialog As String = bajas_definitivas()
        Dim mat_curso As String = ""
        ' Both values must be non-empty; if only one is given, the period filter is skipped and
        ' all bookings are returned. Example: for month 3, a booking leaving in month 2 and
        ' returning in month 4 of the same year passes both sides. So does one leaving in month 3
        ' with no return date.
        If mes_curso <> "" And ano_curso <> "" Then
            ' This is inserted right after "WHERE l.f_eliminar IS NULL", so it must begin with
            ' AND. It compares year and month together as one number, and a booking with no return
            ' date passes the return-side test.
            mat_curso = "AND ((YEAR(l.ida)*100 + MONTH(l.ida)) <= (@ano_curso*100 + @mes_curso) ) and (((YEAR(l.vuelta)*100 + MONTH(l.vuelta)) >= (@ano_curso*100 + @mes_curso) ) OR ISNULL(l.vuelta))"

        End If


        ' The connection is opened only if it is not already open, and the Finally below closes it
        ' even when Fill throws.
        Dim conn As New Conexion
        If Not conn.isOpen Then
            conn.abrirConexion()
        End If
        ' Estado is chosen in order. A non-empty f_anular gives ANULADO. A one-way trip ('ida') is
        ' COMPLETADO once its departure has passed. Otherwise a past return gives COMPLETADO, and
        ' a past departure with the return still ahead gives PTE VUELTA; for example, leaving
        ' yesterday and returning next week. Anything else is PROGRAMADO. With vuelta NULL the
        ' return test is NULL, so the departure test decides. In jr, delegation falls back from
        ' the category record to the home delegation, then the open management delegation, then
        ' the latest contract's account delegation.
        Dim query As String = "WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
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
ORDER BY e.cod_empleado), 
hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100  WHERE ((hc.f_baja > ADDDATE(NOW(),-365*3) or hc.f_baja IS NULL))), 
rm as (SELECT rm.id_empleado, max(rm.f_realizacion), p.dias, ADDDATE(max(rm.f_realizacion), p.dias) AS f_vencimiento FROM empleados_uploads_RM AS rm LEFT JOIN periodos_revision_RM AS p ON p.id_periodo_revision_RM = rm.id_periodo_rev GROUP BY rm.id_empleado),
e as (SELECT e.cod_empleado, e.dni_sf as DNI, e.num_seg_soc as SS, e.apellidos, e.nombre AS nombre_pila, concat(e.apellidos, ', ', e.nombre) AS nombre, e.categoria_tipo, e.delegacion_domicilio, e.delegacion_por_defecto, e.tlf_personal_1 FROM empleados as e),
a as (SELECT h.*, p.cod_proceso_seleccion FROM cptcn_hotel_requeridos as h LEFT JOIN cptcn_proceso_seleccion as p on p.id_proceso_seleccion=h.id_proceso_seleccion WHERE h.f_eliminar IS NULL)
SELECT DISTINCT
	UCASE(l.id_viaje_reserva) as Numero,
    UCASE(IF(l.f_anular<>'', 'ANULADO', IF(l.ida_vuelta='ida', IF(Now()>l.ida, 'COMPLETADO', 'PROGRAMADO'), IF(Now()>l.vuelta, 'COMPLETADO', IF(Now()>l.ida, 'PTE VUELTA','PROGRAMADO'))))) as Estado,
    UCASE(s.asunto) as asunto,
    UCASE(l.cod_empleado) as cod_empleado, 
	UCASE(e.DNI) as DNI,
	UCASE(e.nombre) as nombre,
    UCASE(hc.id_contrato) as id_contrato, 
    UCASE(jr.delegacion) as delegacion, 
    UCASE(jr.puesto) as categoria, 
    UCASE(tr.cod_medio_transporte) as medio_transporte,
    UCASE(ag.cod_agencia) as agencia,
    l.ida as ida,
    l.vuelta as vuelta,
    UCASE(l.destino) as destino,
    UCASE(e2.nombre) as empleado_solicita, 
    l.f_solicitud as f_solicitud, 
    UCASE(e1.nombre) as empleado_tramita,
    l.f_crear as fecha_tramita,
    UCASE(replace(replace(l.observaciones,'\r',' '),'\n','')) as observaciones,
    UCASE(cc.cod_proceso_seleccion) as cod_proceso_seleccion,
    l.f_anular as f_anular
FROM
	cptcn_viajes_reservas as l
    LEFT JOIN e ON e.cod_empleado = l.cod_empleado
    LEFT JOIN e as e1 ON e1.cod_empleado = l.e_crear
    LEFT JOIN e as e2 ON e2.cod_empleado = l.solicitante
    LEFT JOIN cptcn_viajes_agencias AS ag ON ag.id_agencia=l.id_agencia
    LEFT JOIN cptcn_viajes_medios_transporte AS tr ON tr.id_medio_transporte=l.id_medio_transporte    
    LEFT JOIN jr on jr.cod_empleado=e.cod_empleado
	LEFT JOIN hc ON hc.cod_empleado = e.cod_empleado and hc.f_alta = (select max(h.f_alta) FROM historico_contratos as h where h.cod_empleado=e.cod_empleado)
	LEFT JOIN rm ON rm.id_empleado = e.cod_empleado and rm.f_vencimiento=(SELECT max(f_vencimiento) FROM empleados_uploads_RM WHERE id_empleado = e.cod_empleado)
	LEFT JOIN a ON a.cod_empleado = e.cod_empleado 
	LEFT JOIN asuntos AS s ON s.id_asunto = l.id_asunto 
    LEFT JOIN (SELECT p.cod_proceso_seleccion, c.id_asunto FROM cptcn_proceso_seleccion as p INNER JOIN CalveTix_contrato_cliente as c on c.id_proceso_seleccion=p.id_proceso_seleccion and c.id_asunto IS NOT NULL) as cc on cc.id_asunto=s.id_asunto
WHERE l.f_eliminar IS NULL " & mat_curso & " GROUP BY Numero ORDER BY l.ida DESC" & limite

        ' Job title in jr falls back from the category's job to the open job history, then payroll
        ' trade plus category (CONCAT is NULL if either is NULL), then the employee's trade. The
        ' hc CTE keeps only cod_empresa 100 contracts that are open or ended within 3*365 days, so
        ' id_contrato is NULL when the latest contract is not among them. Both parameters are
        ' bound even when mat_curso is empty.
        Dim da As New MySqlConnector.MySqlDataAdapter(query, conn.conexion)
        da.SelectCommand.Parameters.AddWithValue("@ano_curso", ano_curso)
        da.SelectCommand.Parameters.AddWithValue("@mes_curso", mes_curso)
        ' The same class-held DataTable is cleared and refilled on every call, so a later call
        ' replaces the rows a caller received earlier.
        todosEmpleadosListado.Clear()
        Try
            da.Fill(todosEmpleadosListado)
        Finally
            conn.cerrarConexion()
        End Try
        Return todosEmpleadosListado
    End Function

    ''' <summary>
    ''' Returns the candidate query text without running it. Example: filtro {2, 7} with aryl
    ''' {"ALTA", "GRAVES"} keeps employees in either Alta state whose worst incident is level 2.
    ''' Each group writes its own fragment variable, so a repeated group number simply overwrites
    ''' that fragment.
    ''' </summary>
    Public Function consulta_filtro_candidatos(filtro As ArrayList, aryl As ArrayList) As String
        Dim sqlDato_f_inicio As String = "funcion que busca la fecha de inicio del asunto"
        Dim sqlDato_f_fin As String = "funcion que busca la fecha de fin del asunto"
        Dim sql As String = "" 'variable por si se necesita un join externo
        Dim sqlwhere As String = ""
        Dim sqlwhere_estado_empleado As String = ""
        Dim sqlwhere_rm As String = ""
        Dim sqlwhere_puntmedia As String = ""
        Dim sqlwhere_incidencias As String = ""

        ' For a String, VB's = Nothing is also true for an empty string, so either case leaves
        ' sqlwhere as a single space. Otherwise the list goes into NOT IN (...) under GROUP BY
        ' codigo HAVING. The AND fragments built below are appended after it, so they act as
        ' HAVING conditions and can use select aliases such as estado_empleado, RM_vencimiento,
        ' punt_media and gravedad.
        Dim empleados_definitivamente_bajas As String = bajas_definitivas()
        If empleados_definitivamente_bajas = Nothing Then
            sqlwhere = " "
        Else
            empleados_definitivamente_bajas = " GROUP BY codigo HAVING codigo NOT IN (" & empleados_definitivamente_bajas & ")"
            sqlwhere = empleados_definitivamente_bajas
        End If

        '=========================EMPEZAR CONSTRUIR SQL======================



        Dim my_sql As String =
"WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
		cc as (SELECT hc.cod_empleado, ccc.id_delegacion FROM historico_contratos as hc LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion 
					LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 
					WHERE hc2.cod_empleado = hc.cod_empleado)),
		hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 INNER JOIN (SELECT max(f_alta) as ult_alta, cod_empleado FROM historico_contratos GROUP BY cod_empleado) as a on a.cod_empleado=hc.cod_empleado and a.ult_alta=hc.f_alta),
        datos as (SELECT e.cod_empleado, e.oficio, UCASE(concat(e.apellidos, ', ', e.nombre)) AS nombre, e.cod_RRHH, e.nacionalidad, e.email_personal, e.tlf_personal_1, e.tlf_personal_2, e.tlf_emergencia, e.avisar_a, e.observaciones, 
REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(e.delegacion_domicilio, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') as delegacion_domicilio, REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(dlg_cc.delegacion, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') As delegacion_cc, 
REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(dlg_g.delegacion, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') As delegacion_gestion, DATE_FORMAT(e.f_rm, '%d/%m/%Y') as f_rm, e.observaciones_laborales, l.num_largo, 
l.num_corto, e.id_email, e_z.email, e.observaciones_empresa, 
If(hc.f_baja IS NULL, if(hc.f_alta > NOW(), 'Prevision de entrada', if(hc.f_alta <= NOW(),'Alta', 'Sin Histórico')),if(hc.f_baja < NOW(),'En Cartera', 'Alta (con Baja planificada)')) as estado_empleado 
FROM empleados AS e LEFT JOIN historico_lineas_empleados AS hl ON e.cod_empleado = hl.id_empleado AND (hl.f_fin IS NULL OR hl.f_fin > NOW()) AND hl.f_inicio <= NOW() LEFT JOIN lineas_telefonicas AS l ON hl.id_linea = l.id_linea 
LEFT JOIN historico_contratos AS hc ON hc.cod_empleado = e.cod_empleado AND hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 WHERE hc2.cod_empleado = e.cod_empleado) LEFT JOIN emails_zimbra AS e_z ON e.id_email = e_z.id_email 
LEFT JOIN centros_cotizacion AS cc On cc.id_centro_cotizacion = hc.id_centro_cotizacion LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cc.id_cuenta_cotizacion LEFT JOIN delegaciones AS dlg_cc ON dlg_cc.id_delegacion = ccc.id_delegacion 
LEFT JOIN empleados_dlg_gestion_ult AS edlg_u ON edlg_u.id_empleado = e.cod_empleado LEFT JOIN empleados_dlg_gestion AS edlg ON edlg.id_empleado_dlg_gestion = edlg_u.ult_id_empleado_dlg_gestion LEFT JOIN delegaciones AS dlg_g ON dlg_g.id_delegacion = edlg.id_delegacion 
GROUP BY e.cod_empleado ORDER BY e.updated_at DESC)
SELECT DISTINCT dt.cod_empleado, 
dt.nombre, 
dt.estado_empleado, 
dt.tlf_personal_1, 
dt.tlf_personal_2, 
dt.tlf_emergencia, 
IFNULL(d_jr.delegacion, IFNULL(d_dom.delegacion, IFNULL(d_g.delegacion, d_cc.delegacion))) as delegacion, 
hc.id_contrato, 
hc.f_alta as f_alta, 
hc.f_baja as f_baja,
ucase(hc.objeto_contrato) as objeto_contrato,  
IFNULL(pm_jr.puesto, IFNULL(pm_fr.puesto, IFNULL(CONCAT(hc.oficio_gestoria,' ', hc.categoria_gestoria), dt.oficio))) as puesto	
FROM   datos as dt 
LEFT JOIN cptcn_categorias_jr AS jr on jr.cod_empleado=dt.cod_empleado AND jr.f_eliminar IS NULL 
LEFT JOIN empleados_dlg_gestion AS g ON g.id_empleado=dt.cod_empleado AND g.f_fin IS NULL 
LEFT JOIN cc ON cc.cod_empleado=dt.cod_empleado 
LEFT JOIN d as d_jr on d_jr.id_delegacion=jr.id_delegacion 
LEFT JOIN d as d_dom on d_dom.delegacion=dt.delegacion_domicilio 
LEFT JOIN d as d_g on d_g.id_delegacion=g.id_delegacion 
LEFT JOIN d as d_cc on d_cc.id_delegacion=cc.id_delegacion 
LEFT JOIN fr_hist_puestos_empleado as fr on fr.id_empleado=dt.cod_empleado AND fr.f_fin IS NULL
LEFT JOIN hc on hc.cod_empleado = dt.cod_empleado and hc.f_alta = (select max(h.f_alta) FROM historico_contratos as h where h.cod_empleado=dt.cod_empleado)
LEFT JOIN excel_puestos_solvirel as pm_jr ON pm_jr.id_puesto=jr.id_puesto
LEFT JOIN excel_puestos_solvirel as pm_fr ON pm_fr.id_puesto=fr.id_puesto 
GROUP BY dt.cod_empleado 
ORDER BY dt.cod_empleado),

rm as (SELECT rm.id_empleado, max(rm.f_realizacion), p.dias, ADDDATE(max(rm.f_realizacion), p.dias) AS f_vencimiento FROM empleados_uploads_RM AS rm LEFT JOIN periodos_revision_RM AS p ON p.id_periodo_revision_RM = rm.id_periodo_rev GROUP BY rm.id_empleado), 

l as (SELECT l.* FROM cptcn_listados as l LEFT JOIN fr_puestos AS pm ON pm.id_puesto=l.id_puesto WHERE f_eliminar IS NULL), 

v as (SELECT id_empleado, id_puesto, puesto_solvirel FROM excel_empleados_categoria_superior), 

p as (SELECT DISTINCT p.cod_empleado, avg(p.valor) over w as punt_media FROM cptcn_puntuaciones as p window w as (PARTITION BY p.cod_empleado)), 

i as (SELECT DISTINCT i.cod_empleado, count(i.cod_empleado) over w as num_incidencias, max(i.id_incidencia_gravedad) over w as gravedad FROM cptcn_incidencias as i window w as (PARTITION BY i.cod_empleado)),

pa as (SELECT l.cod_empleado, GROUP_CONCAT(DISTINCT p.cod_proceso_seleccion) as listado FROM cptcn_listados as l LEFT JOIN cptcn_proceso_seleccion as p on p.id_proceso_seleccion=l.id_proceso_seleccion WHERE l.f_eliminar IS NULL /*AND inicio <= Now() AND fin >= Now()*/ GROUP BY cod_empleado) "
        ' In the WITH block above, jr gives one row per employee with the same delegation and job
        ' fallbacks as the trip query, plus estado_empleado. Without an end date: a future start
        ' gives Prevision de entrada, a past start gives Alta, and no contract at all gives Sin
        ' Histórico. With an end date: a past one gives En Cartera, otherwise Alta (con Baja
        ' planificada). Every join here uses jr.cod_empleado, so group 1 must keep the alias jr.
        Dim joins As String = " LEFT JOIN rm ON rm.id_empleado = jr.cod_empleado and rm.f_vencimiento=(SELECT max(f_vencimiento) FROM empleados_uploads_RM WHERE id_empleado = jr.cod_empleado)
LEFT JOIN l ON l.cod_empleado=jr.cod_empleado 
LEFT JOIN p ON p.cod_empleado=jr.cod_empleado 
LEFT JOIN i ON i.cod_empleado=jr.cod_empleado 
LEFT JOIN pa ON pa.cod_empleado=jr.cod_empleado "
        ' One row per employee. p supplies the average score rounded to 2 decimals, and i supplies
        ' the incident count and highest gravity. rm gives the RM due date, which is the last
        ' completion plus the period's days. listado holds the comma-separated selection-process
        ' codes of undeleted listings, or 0 when there are none.
        Dim [select] As String = " SELECT DISTINCT UCASE(jr.cod_empleado) as codigo, 
jr.nombre, 
UCASE(jr.puesto) as categoria, 
UCASE(jr.delegacion) as delegacion,
UCASE(jr.tlf_personal_1) as tlf_personal_1,
UCASE(jr.tlf_personal_2) as tlf_personal_2,
UCASE(jr.tlf_emergencia) as tlf_emergencia,
ROUND(p.punt_media,2) as punt_media, 
jr.id_contrato, 
jr.f_alta as f_alta, 
jr.f_baja as f_baja, 
jr.estado_empleado, 
rm.f_vencimiento as RM_vencimiento,
jr.objeto_contrato, 
i.num_incidencias, 
i.gravedad, 
IFNULL(pa.listado, 0) as listado "
        ' The default source is the whole jr CTE; group 1 replaces it with a stored subquery.
        sql = " FROM  jr "


        ' Each element is converted to Integer. Cases 4, 6, 8 and 10, and any number without a
        ' Case, add nothing to the query.
        For Each valoruno As Integer In filtro

            Select Case valoruno

                Case 1
                    Dim Query_con_union As String = "SELECT DISTINCT jr.* "
                    Dim union As String = " union all "
                    Dim fin_query_completa As String = ") as jr "

                    Dim filtro_CAND As String = "CAND"
                    Dim filtro_EMPL As String = "EMPL"
                    ' Fragments are read from cptcn_filtros_candidatos_botones by button text and
                    ' closed here with ") as jr ", so each stored fragment opens the derived table
                    ' itself. Only CAND, or only EMPL, uses that single fragment; both, or
                    ' neither, takes the union branch.
                    If aryl.Contains(filtro_CAND) And aryl.Contains(filtro_EMPL) = False Then
                        sql = consulta_string("SELECT sql_parcial FROM cptcn_filtros_candidatos_botones where texto = '" & filtro_CAND & "';", "sql_parcial") & fin_query_completa

                    ElseIf aryl.Contains(filtro_EMPL) And aryl.Contains(filtro_CAND) = False Then
                        sql = consulta_string("SELECT sql_parcial FROM cptcn_filtros_candidatos_botones where texto = '" & filtro_EMPL & "';", "sql_parcial") & fin_query_completa

                    Else
                        ' Trace: fragments "FROM (SELECT ... c1" and "FROM (SELECT ... c2"
                        ' concatenate to "SELECT DISTINCT jr.* FROM (SELECT ... c1 union all FROM
                        ' (SELECT ... c2) as jr ". The Replace calls drop the leading select and
                        ' the inner "FROM (", leaving " FROM (SELECT ... c1 union all SELECT ...
                        ' c2) as jr ". The second Replace matches only when the EMPL fragment
                        ' starts with "FROM (".
                        sql = Query_con_union _
                            & consulta_string("SELECT sql_parcial FROM cptcn_filtros_candidatos_botones where texto = '" & filtro_CAND & "'", "sql_parcial") _
                            & union _
                            & consulta_string("SELECT sql_parcial FROM cptcn_filtros_candidatos_botones where texto = '" & filtro_EMPL & "';", "sql_parcial") & fin_query_completa
                        sql = sql.Replace("SELECT DISTINCT jr.*", "").Replace(" union all FROM (", union)

                    End If

                '==============================filtro alta/en cartera=====================
                Case 2
                    Dim filtro_ALTA As String = "ALTA"
                    Dim filtro_EN_CARTERA As String = "EN_CARTERA"
                    Dim filtro_SIN_HISTORICO As String = "SIN_HISTORICO"

                    ' 'Prevision de entrada' counts under EN_CARTERA, because that branch excludes
                    ' only the two Alta states and Sin Histórico. ALTA with EN_CARTERA excludes
                    ' only Sin Histórico. All three tokens, or none, reach Else and add no
                    ' condition.
                    If aryl.Contains(filtro_ALTA) And aryl.Contains(filtro_EN_CARTERA) = False And aryl.Contains(filtro_SIN_HISTORICO) = False Then

                        sqlwhere_estado_empleado = " AND (estado_empleado = 'Alta' OR estado_empleado = 'Alta (con Baja planificada)') "

                    ElseIf aryl.Contains(filtro_EN_CARTERA) And aryl.Contains(filtro_ALTA) = False And aryl.Contains(filtro_SIN_HISTORICO) = False Then

                        sqlwhere_estado_empleado = " AND estado_empleado <> 'Alta' AND estado_empleado <> 'Alta (con Baja planificada)' AND estado_empleado <> 'Sin Histórico' "

                    ElseIf aryl.Contains(filtro_SIN_HISTORICO) And aryl.Contains(filtro_ALTA) = False And aryl.Contains(filtro_EN_CARTERA) = False Then

                        sqlwhere_estado_empleado = " AND estado_empleado = 'Sin Histórico' "

                    ElseIf aryl.Contains(filtro_ALTA) And aryl.Contains(filtro_EN_CARTERA) And aryl.Contains(filtro_SIN_HISTORICO) = False Then

                        sqlwhere_estado_empleado = " AND estado_empleado <> 'Sin Histórico' "
                    ElseIf aryl.Contains(filtro_ALTA) And aryl.Contains(filtro_SIN_HISTORICO) And aryl.Contains(filtro_EN_CARTERA) = False Then

                        sqlwhere_estado_empleado = " AND ((estado_empleado = 'Alta' OR estado_empleado = 'Alta (con Baja planificada)') OR estado_empleado = 'Sin Histórico') "
                    ElseIf aryl.Contains(filtro_EN_CARTERA) And aryl.Contains(filtro_SIN_HISTORICO) And aryl.Contains(filtro_ALTA) = False Then

                        sqlwhere_estado_empleado = " AND estado_empleado <> 'Alta' AND estado_empleado <> 'Alta (con Baja planificada)' "

                    Else
                        sqlwhere_estado_empleado = ""
                    End If


                Case 3
                    Dim filtro_RM_OK As String = "RM_OK"
                    Dim filtro_RM_PTE As String = "RM_PTE"

                    ' RM_OK and RM_PTE together also add no condition, since between them they
                    ' cover every employee. A NULL due date, meaning no RM record, counts as
                    ' pending.
                    If aryl.Contains(filtro_RM_OK) And aryl.Contains(filtro_RM_PTE) = False Then
                        sqlwhere_rm = " AND RM_vencimiento >= Now() "

                    ElseIf aryl.Contains(filtro_RM_PTE) And aryl.Contains(filtro_RM_OK) = False Then
                        sqlwhere_rm = " AND (RM_vencimiento < Now() or RM_vencimiento IS NULL) "

                    Else
                        'no hay ningún filtro marcado
                        sqlwhere_rm = ""
                    End If


                Case 4

                Case 5

                    ' txt_a keeps the highest numeric item and the condition is reassigned each time, so
                    ' that maximum decides the threshold. With no positive numeric
                    ' item it gives ">= 0", which still removes employees with no scores, because
                    ' their punt_media is NULL. A numeric string is rounded to even when converted
                    ' to Integer: "3.5" becomes 4 and "2.5" becomes 2.
                    Dim txt_a As Integer = 0 'dato recogido en el label
                    ' aryl also holds the text tokens of other groups, which IsNumeric skips. With
                    ' an empty aryl the body never runs, sqlwhere_puntmedia stays empty and no
                    ' score condition is added.
                    For Each valor_a As Object In aryl
                        If IsNumeric(valor_a) Then
                            If valor_a > txt_a Then
                                txt_a = valor_a
                            End If
                        End If
                        sqlwhere_puntmedia = " And punt_media >= " & txt_a
                    Next

                Case 6

                Case 7
                    'incidencias

                    Dim filtro_SIN_INC As String = "SIN_INC"
                    Dim filtro_LEVES As String = "LEVES"
                    Dim filtro_GRAVES As String = "GRAVES"
                    ' gravedad is the highest severity among the employee's incidents, and NULL
                    ' when there are none. So LEVES matches only employees whose every incident is
                    ' level 1.
                    If aryl.Contains(filtro_SIN_INC) Or aryl.Contains(filtro_LEVES) Or aryl.Contains(filtro_GRAVES) Then
                        Dim con_and As String = " AND ("
                        Dim con_txt As String = ""
                        If aryl.Contains(filtro_SIN_INC) Then
                            con_txt = con_txt & " gravedad IS NULL_"
                        End If
                        If aryl.Contains(filtro_LEVES) Then
                            con_txt = con_txt & "gravedad = 1_"
                        End If
                        If aryl.Contains(filtro_GRAVES) Then
                            con_txt = con_txt & " gravedad = 2_"
                        End If
                        ' Each chosen term ends in "_", which becomes " OR ", and Substring then
                        ' cuts the last four characters. Example: SIN_INC plus GRAVES gives "
                        ' gravedad IS NULL OR  gravedad = 2 OR ", which ends up as " AND (
                        ' gravedad IS NULL OR  gravedad = 2)".
                        con_txt = con_txt.Replace("_", " OR ")
                        sqlwhere_incidencias = con_and & con_txt.Substring(0, con_txt.Length() - 4) & ")"

                    Else
                        sqlwhere_incidencias = ""
                    End If

                Case 8

                Case 10

            End Select

        Next
        ' The fragments are appended in this fixed order, whatever order the groups had in filtro.
        sqlwhere = sqlwhere & sqlwhere_estado_empleado & sqlwhere_rm & sqlwhere_puntmedia & sqlwhere_incidencias

        ' The final text is the WITH block, then the select list, the FROM source, the joins, and
        ' the grouping with its filters.
        sql = my_sql & [select] & sql & joins & sqlwhere

        Return sql

    End Function

End Class
