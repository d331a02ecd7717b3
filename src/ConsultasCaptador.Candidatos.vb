Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Class ConsultasCaptador

    ''' <summary>
    ''' Returns the candidate query as text and does not run it. It gives one row per candidate from
    ''' jr, with average score, medical-check expiry, incident count and listing codes.
    ''' </summary>
    Function consulta_candidatos() As String
        Dim cmd_text = "funcion que busca la fecha de inicio del asunto"
        Dim fecha_fin_asunto = "funcion que busca la fecha de fin del asunto"

        ' Reused: it first holds only the FROM clause and is then overwritten with the whole
        ' query, and that whole query is what the function returns.
        Dim cmd_mostrar_candidatos As String = ""
        ' Overwritten in both branches below, so when it is read it is either a single space or
        ' the GROUP BY/HAVING clause, never the empty starting value.
        Dim cmd_bajas As String = ""
        ' cmd_visible, cmd_zona, cmd_centro and cmd_cateogirias are not assigned again in this
        ' method, so they add nothing when cmd_where_candidatos is put together, and that text
        ' ends up equal to cmd_bajas.
        Dim cmd_visible As String = ""
        Dim cmd_zona As String = ""
        Dim cmd_centro As String = ""
        Dim cmd_cateogirias As String = ""


        Dim cmd_where_candidatos As String = ""

        ' bajas_definitivas() runs on every build and its text goes into the SQL unchanged, so the
        ' exclusion follows whatever it returns at that moment.
        Dim consulta_bajas_definitivas As String = bajas_definitivas()
        ' Assigned and read only inside the Else branch.
        Dim cmd_bajas_definitivas As String
        ' In Visual Basic, comparing a String with = Nothing is true both for Nothing and for an
        ' empty string, so either result skips the exclusion. cmd_bajas then becomes one space, no
        ' GROUP BY is added, and no employee is filtered out.
        If consulta_bajas_definitivas = Nothing Then
            cmd_bajas = " "
        Else
            ' HAVING is used rather than WHERE because codigo is a select-list alias, which MySQL
            ' accepts in GROUP BY and HAVING but not in WHERE. The GROUP BY also leaves one row
            ' per employee code. The text from bajas_definitivas() lands inside NOT IN (...), so
            ' it must be valid there as a subquery or a list of codes.
            cmd_bajas_definitivas = " GROUP BY codigo HAVING codigo NOT IN (" & consulta_bajas_definitivas & ")"
            ' GROUP BY codigo leaves one row per employee even when l, with one row per live
            ' listing, repeats a candidate. Without this clause those copies differ in no selected
            ' column, because no l column is selected, so SELECT DISTINCT alone removes them.
            cmd_bajas = cmd_bajas_definitivas
        End If

        ' Every CTE sits in this one WITH clause, and the nested WITH and the WINDOW clauses need
        ' MySQL 8 or later. jr gives one row per employee. Its delegation falls back from the jr
        ' category row, to the home delegation matched by name, to the open management row, to the
        ' contribution account of the latest contract. Its job falls back from the jr job, to the
        ' open job-history row, to the trade and category of the latest contract at cod_empresa
        ' 100, to oficio.
        Dim cmd_where_candidatos_delegaciones_asunto As String = "WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
		cc as (SELECT hc.cod_empleado, ccc.id_delegacion FROM historico_contratos as hc LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion 
					LEFT JOIN cuentas_cotizacion as ccc on ccc.id_cuenta_cotizacion=cc.id_cuenta_cotizacion WHERE hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 
					WHERE hc2.cod_empleado = hc.cod_empleado)),
		hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 INNER JOIN (SELECT max(f_alta) as ult_alta, cod_empleado FROM historico_contratos GROUP BY cod_empleado) as a on a.cod_empleado=hc.cod_empleado and a.ult_alta=hc.f_alta /*WHERE ((hc.f_baja > ADDDATE(NOW(),-365*6) or hc.f_baja IS NULL))*/),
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


        ' LEFT JOINs keep candidates with no medical check, score, incident or listing. Their
        ' columns come back NULL, so num_incidencias is NULL rather than 0.
        Dim consulta_delegaciones_asunto_join As String = " LEFT JOIN rm ON rm.id_empleado = jr.cod_empleado and rm.f_vencimiento=(SELECT max(f_vencimiento) FROM empleados_uploads_RM WHERE id_empleado = jr.cod_empleado)
LEFT JOIN l ON l.cod_empleado=jr.cod_empleado 
LEFT JOIN p ON p.cod_empleado=jr.cod_empleado 
LEFT JOIN i ON i.cod_empleado=jr.cod_empleado 
LEFT JOIN pa ON pa.cod_empleado=jr.cod_empleado  "

        ' codigo is the alias that cmd_bajas groups and filters on, so renaming it breaks that
        ' clause. listado is 0, not NULL, when the employee has no live listing.
        Dim cmd_select As String = " SELECT DISTINCT jr.nombre, UCASE(jr.cod_empleado) as codigo, 
UCASE(jr.puesto) as categoria, 
UCASE(jr.delegacion) as delegacion,
jr.id_contrato, 
jr.f_alta as f_alta, 
jr.f_baja as f_baja,
ROUND(p.punt_media,2) as punt_media, 
rm.f_vencimiento as RM_vencimiento, 
jr.estado_empleado, 
i.num_incidencias, 
IFNULL(pa.listado, 0) as listado "


        ' jr drives the query, so every result row starts from a datos employee. estado_empleado
        ' works as follows. With no leaving date, a start date still ahead gives 'Prevision de
        ' entrada' and a past start gives 'Alta'. With no contract at all, f_alta is NULL, both
        ' comparisons are not true, and the result is 'Sin Histórico'. A past leaving date gives
        ' 'En Cartera', and a future one gives 'Alta (con Baja planificada)'.
        cmd_mostrar_candidatos = "FROM  jr "
        ' rm adds the period's dias to each employee's latest f_realizacion, so a check with dias
        ' = 365 expires 365 days after it was done. The join keeps that rm row only when its
        ' f_vencimiento equals the highest f_vencimiento stored in empleados_uploads_RM for the
        ' same employee, so without that match RM_vencimiento is NULL.
        cmd_where_candidatos = cmd_bajas & cmd_visible & cmd_zona & cmd_centro & cmd_cateogirias
        ' The order is fixed: WITH block, SELECT, FROM jr, the joins that refer to jr, then the
        ' GROUP BY/HAVING text, which must come last.
        cmd_mostrar_candidatos = cmd_where_candidatos_delegaciones_asunto & cmd_select & cmd_mostrar_candidatos & consulta_delegaciones_asunto_join & cmd_where_candidatos

        ' p averages each employee's scores over a window, and DISTINCT then leaves one row per
        ' employee. For example, scores 3, 4 and 4 give 3.666…, which ROUND(…,2) returns as 3.67.
        ' i counts incidents the same way and keeps the highest id_incidencia_gravedad. pa joins
        ' the distinct process codes of the employee's live listings with commas, so codes A and B
        ' become 'A,B'.
        Return cmd_mostrar_candidatos
    End Function

    ''' <summary>
    ''' Builds one employee's export row for a process and structure. All three arguments are
    ''' Integer, so each spliced value is only an optional minus sign and digits.
    ''' </summary>
    Function consulta_listado_excel_fila_empleado(cod_empleado As Integer, id_proceso_seleccion As Integer, id_estructura As Integer) As String
        ' The string holds two statements. SET fills the session variable @id_asunto from the
        ' process, and htl reads it, so both statements must run in that order on one connection.
        ' If no live process has this id, the variable is NULL and htl matches nothing. Every
        ' other value spliced in is one of the three Integer arguments. v picks the job from the
        ' jr category, then the superior category, else ''. jr here keeps only cod_empresa 100
        ' contracts with no leaving date or one within the last 365*3 days.
        Dim cmd_empleado As String = "SET @id_asunto:=(SELECT id_asunto FROM cptcn_proceso_seleccion where f_eliminar IS NULL AND id_proceso_seleccion = " & id_proceso_seleccion & ");
WITH v AS (WITH v AS ( SELECT id_empleado, id_puesto, puesto_solvirel AS puesto FROM excel_empleados_categoria_superior WHERE id_empleado = " & cod_empleado & " ), c AS ( SELECT c.cod_empleado, c.id_puesto, p.puesto 
FROM cptcn_categorias_jr AS c LEFT JOIN fr_puestos AS p ON p.id_puesto = c.id_puesto WHERE c.f_eliminar IS NULL AND c.cod_empleado = " & cod_empleado & " ) SELECT e.cod_empleado,  IFNULL(c.puesto, IFNULL( v.puesto, '' )) 
AS puesto FROM empleados as e LEFT JOIN c ON c.cod_empleado = e.cod_empleado LEFT JOIN v ON v.id_empleado = e.cod_empleado WHERE e.cod_empleado = " & cod_empleado & "), 
pt as (SELECT DISTINCT p.cod_empleado, avg(p.valor) over w as punt_media FROM cptcn_puntuaciones as p WHERE p.cod_empleado = " & cod_empleado & " window w as (PARTITION BY p.cod_empleado)), 
hc as (SELECT hc.* FROM historico_contratos as hc INNER JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion and cc.cod_empresa = 100 
INNER JOIN (SELECT max(f_alta) as ult_alta, cod_empleado FROM historico_contratos GROUP BY cod_empleado) as a on a.cod_empleado=hc.cod_empleado and a.ult_alta=hc.f_alta), 
htl as (SELECT hr.cod_empleado, hr.id_asunto, CONCAT(h.cod_hotel, '_', hr.checkin, '_', hr.checkout) as reserva_hotel FROM cptcn_hotel_reservas as hr LEFT JOIN cptcn_proceso_seleccion as p on p.id_asunto=hr.id_asunto LEFT JOIN cptcn_hoteles as h on h.id_hotel=hr.id_hotel AND h.f_eliminar IS NULL WHERE hr.f_eliminar IS NULL AND hr.cod_empleado=" & cod_empleado & " AND hr.id_asunto=@id_asunto GROUP BY hr.cod_empleado, hr.checkin, hr.checkout),
cs as (SELECT l.cod_empleado as cod_empleado, e.nombre_completo as casero FROM(SELECT LEFT(casero, INSTR(casero,'#')-1) as cod_empleado FROM cptcn_listados as l WHERE l.f_eliminar IS NULL AND l.casero LIKE (concat('%#'," & id_proceso_seleccion & ",'#s%'))) as l LEFT JOIN empleados as e on e.cod_empleado=l.cod_empleado),
cd as (SELECT l.cod_empleado as cod_empleado, e.nombre_completo as conductor FROM(SELECT LEFT(conductor, INSTR(conductor,'#')-1) as cod_empleado FROM cptcn_listados as l WHERE l.f_eliminar IS NULL AND l.conductor LIKE (concat('%#'," & id_proceso_seleccion & ",'#s%'))) as l LEFT JOIN empleados as e on e.cod_empleado=l.cod_empleado),
jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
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
e as (SELECT e.cod_empleado, e.cod_RRHH, REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(UCASE(e.apellidos), 'Á', 'A'), 'É','E'), 'Í', 'I'), 'Ó', 'O'), 'Ú','U') as apellidos, 
REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(UCASE(e.nombre), 'Á', 'A'), 'É','E'), 'Í', 'I'), 'Ó', 'O'), 'Ú','U') as nombre, e.nacionalidad,	e.permiso_residencia, e.sexo, e.id_estado_civil, 
e_c.estado_civil, e.num_seg_soc, e.dni, e.dni_num, e.dni_sf, DATE_FORMAT(e.f_caducidad_dni, '%d/%m/%Y') as f_caducidad_dni, DATE_FORMAT(e.f_nacimiento, '%d/%m/%Y') as f_nacimiento, 
e.email_personal, e.tlf_personal_1, e.tlf_personal_2, e.tlf_emergencia, e.avisar_a, e.relacion_aa, e.id_tipo_via, t_v.tipo_via, e.dir_calle, e.dir_num, e.dir_piso, e.dir_pta, e.dir_bloque, 
e.dir_pais_residencia, e.dir_CP, REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(e.dir_municipio, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') as dir_municipio, 
REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(e.dir_localidad, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') as dir_localidad, 
REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(e.dir_provincia, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') as dir_provincia, e.observaciones, e.cc_banco, e.cc_iban, e.cc_entidad, 
e.cc_oficina, e.cc_dc, e.cc_cuenta, REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(e.delegacion_domicilio, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') as delegacion_domicilio, 
REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(dlg_cc.delegacion, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') As delegacion_cc, 
REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(dlg_g.delegacion, 'á', 'a'), 'é','e'), 'í', 'i'), 'ó', 'o'), 'ú','u') As delegacion_gestion, DATE_FORMAT(e.f_rm, '%d/%m/%Y') as f_rm, 
e.periodicidad_rm, e.tipo_rm, e.e_m, e.recomendado,
est.id_estudio, e.estudio, 
e.observaciones_laborales, l.num_largo, l.num_corto,
e.id_email, e_z.email, e.observaciones_empresa, If(hc.f_baja IS NULL, if(hc.f_alta > NOW(), 'Prevision de entrada', if(hc.f_alta <= NOW(),'Alta', 'Sin Histórico')),if(hc.f_baja < NOW(),'En Cartera', 'Alta (con Baja planificada)')) as estado_empleado, emp_cc.empresa, DATE_FORMAT(hc.f_alta,'%d/%m/%Y') as f_alta, DATE_FORMAT(hc.f_baja,'%d/%m/%Y') as f_baja, oe.origen, GROUP_CONCAT(DISTINCT estu.estudio) AS estudios_todos, puestos.categoria_n, puestos.oficio_n, puestos.profesion_n, puestos.especialidad_n, puestos.puesto_solvirel, DATE_FORMAT(e.updated_at, '%Y/%m/%d %T') as updated_at, DATE_FORMAT(e.created_at, '%Y/%m/%d %T') as created_at, emp_mod.nombre_completo AS cod_empleado_mod, emp_cre.nombre_completo AS cod_empleado_creacion, hc.f_alta AS f_contrato, hc.id_contrato, 1 AS tengo_permiso FROM empleados AS e LEFT JOIN historico_lineas_empleados AS hl ON e.cod_empleado = hl.id_empleado AND (hl.f_fin IS NULL OR hl.f_fin > NOW()) AND hl.f_inicio <= NOW() LEFT JOIN lineas_telefonicas AS l ON hl.id_linea = l.id_linea LEFT JOIN historico_contratos AS hc ON hc.cod_empleado = e.cod_empleado AND hc.f_alta = (SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 WHERE hc2.cod_empleado = e.cod_empleado) LEFT JOIN empleados AS emp_mod ON e.cod_empleado_mod = emp_mod.cod_empleado LEFT JOIN empleados AS emp_cre ON e.cod_empleado_creacion = emp_cre.cod_empleado LEFT JOIN origenes_empleados AS oe ON oe.id_origen = e.id_origen LEFT JOIN tipo_vias AS t_v ON e.id_tipo_via = t_v.id_tipo_via LEFT JOIN estados_civiles AS e_c ON e.id_estado_civil = e_c.id_estado_civil LEFT JOIN emails_zimbra AS e_z ON e.id_email = e_z.id_email LEFT JOIN estudios AS est ON est.id_estudio = e.id_estudio LEFT JOIN empleados_uploads_estudios AS rel_e_e ON rel_e_e.id_empleado = e.cod_empleado LEFT JOIN estudios AS estu ON estu.id_estudio = rel_e_e.id_estudio LEFT JOIN centros_cotizacion AS cc On cc.id_centro_cotizacion = hc.id_centro_cotizacion LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cc.id_cuenta_cotizacion LEFT JOIN empresas AS emp_cc ON emp_cc.id_empresa = ccc.id_empresa LEFT JOIN delegaciones AS dlg_cc ON dlg_cc.id_delegacion = ccc.id_delegacion LEFT JOIN empleados_dlg_gestion_ult AS edlg_u ON edlg_u.id_empleado = e.cod_empleado LEFT JOIN empleados_dlg_gestion AS edlg ON edlg.id_empleado_dlg_gestion = edlg_u.ult_id_empleado_dlg_gestion LEFT JOIN delegaciones AS dlg_g ON dlg_g.id_delegacion = edlg.id_delegacion LEFT JOIN excel_empleados_categoria_superior AS puestos ON e.cod_empleado = puestos.id_empleado
WHERE e.cod_empleado = " & cod_empleado & "
GROUP BY e.cod_empleado
ORDER BY e.updated_at DESC),
ol as (SELECT GROUP_CONCAT(DISTINCT p.cod_proceso_seleccion, ' - ') as listados, l.cod_empleado FROM cptcn_listados as l
LEFT JOIN cptcn_proceso_seleccion as p on p.id_proceso_seleccion=l.id_proceso_seleccion AND p.id_proceso_seleccion IN (SELECT z.id_proceso_seleccion FROM (SELECT p.id_proceso_seleccion, 
IF(c.id_caracteristica=1,c.valor, null) as inicio, IF(c.id_caracteristica=2,c.valor, null) as fin FROM cptcn_proceso_seleccion as p LEFT JOIN cptcn_datos_caracteristicas_proceso_seleccion as c ON c.id_proceso_seleccion=p.id_proceso_seleccion WHERE p.visible = '1' AND c.id_proceso_seleccion <> " & id_proceso_seleccion & " AND c.id_caracteristica IN (1,2) and c.f_eliminar IS NULL) as z  WHERE (z.inicio >= DATE_ADD(now(),INTERVAL -60 DAY) OR z.inicio IS NULL) AND (z.fin <= DATE_ADD(now(),INTERVAL +60 DAY) OR z.fin IS NULL) GROUP BY z.id_proceso_seleccion)
WHERE l.cod_empleado = " & cod_empleado & " AND l.baja = '0')
SELECT 
UCASE(l.cod_empleado) as COD_RRHH,
UCASE(e.dni_sf) as DNI,
UCASE(e.num_seg_soc) as SS,
UCASE(c.descripcion) as CATEGORIA,
UCASE(e.apellidos) as APELLIDO,
UCASE(e.nombre) as NOMBRE1,
UCASE(CONCAT(e.apellidos, ', ', e.nombre)) as NOMBRE,
UCASE(if(NOT ISNULL(sc.cod_subcapitulo), sc.cod_subcapitulo, eel.cod_elemento_estructura_listado)) as ZONA,
UCASE(t.cod_turno) as TURNO,
UCASE(jr.puesto) as PUESTO,
UCASE(jr.delegacion) as DELEGACION,
UCASE(IF(NOT ISNULL(e.num_largo), e.num_largo, if(NOT ISNULL(e.tlf_personal_1), e.tlf_personal_1, e.tlf_personal_2))) as TELEFONO,
UCASE(e.id_contrato) as CONTRATO, 
UCASE(e.estado_empleado) as ESTADO, 
UCASE(if(NOT ISNULL(l.confirmado),l.confirmado, '')) as CONFIRMADO, 
UCASE(if(l.incorporado=1, 'incorporado', l.inicio)) as FECHA_INCORP,
UCASE(l.observaciones_listado) as OBSERVACIONES, 
UCASE(l.fin) as ULTIMO_DIA_PROYECTO,
UCASE(l.baja) as BAJA,
UCASE(l.reserva) as RESERVA,
UCASE(ol.listados) as LISTADO_COINCIDENTE,
UCASE(c.imprimir_negrita) as IMPRIMIR_NEGRITA,
UCASE(pt.punt_media) as PUNT_MEDIA,
UCASE(cd.conductor) as VEHICULOS,
UCASE(cs.casero) as ALOJAMIENTO,
UCASE(htl.reserva_hotel) as RESERVA_HOTEL, 
UCASE(l.visible_excel) as VISIBLE_EXCEL
FROM cptcn_listados as l 
INNER JOIN e on e.cod_empleado=l.cod_empleado
LEFT JOIN jr on jr.cod_empleado=e.cod_empleado
LEFT JOIN pt on pt.cod_empleado=e.cod_empleado
LEFT JOIN cptcn_subcapitulos as sc on sc.id_subcapitulo=l.id_subcapitulo
LEFT JOIN cptcn_categorias as c on c.id_categoria=l.id_categoria
LEFT JOIN cptcn_turnos as t on t.id_turno=l.id_turno
LEFT JOIN cptcn_2_elementos_estructura_listado as eel on eel.id_elemento_estructura_listado=l.id_elemento_estructura_listado
LEFT JOIN v ON v.cod_empleado=l.cod_empleado
LEFT JOIN ol ON ol.cod_empleado=e.cod_empleado
LEFT JOIN cs ON cs.cod_empleado=l.cod_empleado
LEFT JOIN cd ON cd.cod_empleado=l.cod_empleado
LEFT JOIN htl ON htl.cod_empleado=l.cod_empleado
WHERE l.id_proceso_seleccion = " & id_proceso_seleccion & " AND l.cod_empleado = " & cod_empleado & " AND l.id_estructura = " & id_estructura & " AND l.f_eliminar IS NULL GROUP BY l.cod_empleado"
        ' The query returns at most one row, because its WHERE fixes process, employee and
        ' structure and it groups by l.cod_empleado. The INNER JOIN to e gives no row when the
        ' employee has no empleados record. FECHA_INCORP shows 'incorporado' when incorporado is 1
        ' and otherwise the listing's inicio. TELEFONO falls back from the long line number to the
        ' first, then the second, personal phone. ZONA falls back from the subchapter code to the
        ' structure element code.
        cmd_empleado = cmd_empleado.Replace("poner_cod_empleado", cod_empleado).Replace("poner_proceso", id_proceso_seleccion).Replace("poner_estructura", id_estructura)

        ' cs and cd keep listings whose casero or conductor text contains '#<process>#s' and take
        ' the text before the first '#'. With process 45, the value '123#45#s' yields '123', which
        ' joins only to the listing of employee 123. ol collects this employee's other non-leaving
        ' listings in visible processes. A process counts when any of its start or end
        ' characteristic rows lies within 60 days back or ahead, or has no date. Each code is
        ' followed by ' - '.
        Return cmd_empleado
    End Function


    ''' <summary>
    ''' Returns the same 27 column names, in the same order, as
    ''' consulta_listado_excel_fila_empleado. Keep the two lists matching.
    ''' </summary>
    Function consulta_listado_excel_fila_empleado_vacio(turno As String, categoria As String, zona As String, nombre As String) As String
        ' Backslashes are doubled because MySQL reads them as escapes inside quoted strings, so an
        ' input ending in '\' would otherwise swallow the closing quote. Single quotes are doubled
        ' so they stay part of the value. A Nothing or empty argument gives an empty string in
        ' that column, not NULL. CONFIRMADO is '' to mirror the employee row, which also shows ''
        ' when confirmado is NULL.
        Dim sqlConsulta As String = "SELECT 
NULL as COD_RRHH,
NULL as DNI,
NULL as SS,
UCASE('" & Replace(Replace(categoria, "\", "\\"), "'", "''") & "') as CATEGORIA,
NULL as APELLIDO,
NULL as NOMBRE1,
UCASE('" & Replace(Replace(nombre, "\", "\\"), "'", "''") & "') as NOMBRE,
UCASE('" & Replace(Replace(zona, "\", "\\"), "'", "''") & "') as ZONA,
UCASE('" & Replace(Replace(turno, "\", "\\"), "'", "''") & "') as TURNO,
NULL as PUESTO,
NULL as DELEGACION,
NULL as TELEFONO,
NULL as CONTRATO, 
NULL as ESTADO,
'' as CONFIRMADO, 
NULL as FECHA_INCORP,
NULL as OBSERVACIONES, 
NULL as ULTIMO_DIA_PROYECTO,
0 as BAJA,
0 as RESERVA, 
NULL as LISTADO_COINCIDENTE,
0 as IMPRIMIR_NEGRITA,
NULL as PUNT_MEDIA,
NULL as VEHICULOS,
NULL as ALOJAMIENTO,
NULL as RESERVA_HOTEL, 
'0' as VISIBLE_EXCEL"
        ' The SELECT has no FROM, so it always yields exactly one row. BAJA, RESERVA and
        ' IMPRIMIR_NEGRITA come back as the number 0, while the employee row passes its values
        ' through UCASE and returns text.
        Return sqlConsulta
    End Function

End Class
