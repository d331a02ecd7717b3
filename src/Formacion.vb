''' <summary>
''' Builds a training-management screen entirely in code inside tlp_formacion, once the user's
''' permission has been checked. The screen has a header with the selection-process combo, a row of
''' three grids (all courses, generic configurations, and the chosen configuration's courses) with
''' their toolbars, and a grid summarising the training required by the selected process. Handlers
''' find their controls again by walking the control tree with ObtenerControles and matching the
''' Name given at build time, so those names are the state the methods share. Each action re-reads
''' permissions, writes to MySQL through short-lived Conexion objects using soft deletes on
''' f_eliminar, and then replaces the affected dgv_paginado with a newly queried one.
''' </summary>
Public Class Formacion
    ''' <summary>
    ''' User id used for the permission lookups. It is also written unquoted into e_crear and
    ''' e_eliminar of every insert and soft delete, so it has to hold numeric text or those
    ''' statements fail.
    ''' </summary>
    Public _auth_id As String
    Public _permisos As ArrayList
    ''' <summary>
    ''' Permission names of the current user. Every handler reloads this list from Panel_Inicio just
    ''' before its check, so the check uses the permissions as they are at click time, not as they
    ''' were when the form opened.
    ''' </summary>
    Public _permisos_cptcn As ArrayList
    ''' <summary>
    ''' id_asunto_ and id_cliente_ are only passed on, to ConsultasCaptador and to the child forms
    ''' opened from this one.
    ''' </summary>
    Public id_asunto_ As Integer
    Public id_cliente_ As Integer
    ''' <summary>
    ''' Set by Formacion_Load through crear_directorio, with a trailing backslash. It stays empty
    ''' when the permission check fails.
    ''' </summary>
    Public _ruta_formacion As String = ""
    ''' <summary>
    ''' Builds the layout only when the user holds the Formacion permission; otherwise the form
    ''' stays without its panels. The calls keep a fixed order because later builders search
    ''' tlp_formacion for panels added earlier. The required-training panel looks for the process
    ''' combo in the header, and the breakdown toolbar reads the first configuration name from
    ''' ver_conf_generica. Moving those builders earlier would leave the combo unread or the title
    ''' without a name.
    ''' </summary>
    Private Sub Formacion_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim permiso As String = "Formacion"
        Dim paneliniciogen As New Panel_Inicio
        _permisos_cptcn = paneliniciogen.recuperar_permisos_cptcn(_auth_id)

        ' Contains is an exact, case-sensitive match on the permission text, as in every other
        ' handler of this form.
        If Not _permisos_cptcn.Contains(permiso) Then
            MsgBox("No tiene acceso a " & permiso)
        Else

            'Añadir barra de encabezado del tlp_formacion
            Dim tlp_encabezado As New TableLayoutPanel
            ' The header sits at column 0 of row 0. The two configuration toolbars take columns 1
            ' and 2 of the same row, above the configuration and breakdown grids of row 1.
            tlp_encabezado = anadir_tlp_formacion_barra_encabezado(tlp_formacion, 8, 1)
            Me.tlp_formacion.Controls.Add(tlp_encabezado, 0, 0)

            'Añadir panel para visualizar tabla de configuraciones genericas
            Dim tlp_ver_conf_generica As New TableLayoutPanel
            tlp_ver_conf_generica = anadir_tlp_formacion_ver_configuracion_generica(tlp_formacion, 3, 2)
            Me.tlp_formacion.Controls.Add(tlp_ver_conf_generica, 0, 1)
            tlp_formacion.SetColumnSpan(tlp_ver_conf_generica, 3)

            'Añadir panel para botonera de configuraciones genericas
            Dim tlp_botonera_configuracion_generica As New TableLayoutPanel
            tlp_botonera_configuracion_generica = anadir_tlp_botonera_configuracion_generica(tlp_formacion, 3, 1)
            Me.tlp_formacion.Controls.Add(tlp_botonera_configuracion_generica, 1, 0)

            'Añadir panel para botonera del desglose de configuraciones genericas
            Dim tlp_botonera_desglose_generica As New TableLayoutPanel
            tlp_botonera_desglose_generica = anadir_tlp_botonera_desglose_configuracion_generica(tlp_formacion, 3, 1)
            Me.tlp_formacion.Controls.Add(tlp_botonera_desglose_generica, 2, 0)

            'Añadir panel para visualizar formacion requerida
            Dim tlp_formacion_requerida As New TableLayoutPanel
            ' Row 3 holds the required-training grid and row 2 its toolbar, each spanning the
            ' three columns. The toolbar is built after this panel but is placed above it.
            tlp_formacion_requerida = anadir_tlp_formacion_formacion_requerida(tlp_formacion, 2, 1)
            Me.tlp_formacion.Controls.Add(tlp_formacion_requerida, 0, 3)
            tlp_formacion.SetColumnSpan(tlp_formacion_requerida, 3)

            'Añadir panel para botonera de la formacion requerida
            Dim tlp_botonera_formacion_requerida As New TableLayoutPanel
            tlp_botonera_formacion_requerida = anadir_tlp_botonera_formacion_requerida(tlp_formacion, 11, 1)
            Me.tlp_formacion.Controls.Add(tlp_botonera_formacion_requerida, 0, 2)
            tlp_formacion.SetColumnSpan(tlp_botonera_formacion_requerida, 3)

            ' Runs on every opening, so the folder is recreated if it was removed. CreateDirectory
            ' also creates any missing parent folders.
            _ruta_formacion = crear_directorio("C:\Solvirel_SeleccionPersonal\Formacion")
        End If
    End Sub
    ''' <summary>
    ''' Creates the folder only when it is missing and returns the path with a trailing backslash,
    ''' so a file name can be appended directly. For example, a ruta ending in \Formacion comes back
    ''' ending in \Formacion\.
    ''' </summary>
    Private Function crear_directorio(ruta As String) As String
        If IO.Directory.Exists(ruta) = False Then
            IO.Directory.CreateDirectory(ruta)
        End If
        Return ruta & "\"
    End Function
    ''' <summary>
    ''' Lists visible, non-deleted generic configurations with the count of their active courses.
    ''' The deletion filter on the course links sits in the LEFT JOIN's ON clause, not in WHERE.
    ''' Because of that, a configuration whose links are all deleted still appears, with
    ''' total_cursos 0, since COUNT skips the NULL id_curso. Other methods read cells by the aliases
    ''' id and nombre, so renaming them breaks those lookups.
    ''' </summary>
    Public Function consulta_conf_generica() As String
        Dim consulta As String = "SELECT c.id_formacion_configuracion_generica as id, c.cod_formacion_configuracion_generica as nombre, COUNT(g.id_curso) as total_cursos FROM cptcn_formacion_configuracion_generica as c 
LEFT JOIN cptcn_formacion_configuracion_generica_cursos as g on g.id_formacion_configuracion_generica=c.id_formacion_configuracion_generica and g.f_eliminar IS NULL 
WHERE c.f_eliminar IS NULL AND c.visible = '1' GROUP BY c.id_formacion_configuracion_generica"
        Return consulta
    End Function
    ''' <summary>
    ''' Courses linked to one configuration, labelled delegation-client-course, with 'Común'
    ''' standing in for a missing delegation or client. The conditions on g in WHERE discard rows
    ''' without an active link, so only linked courses remain, and an id of -1 yields an empty
    ''' table. HAVING drops rows whose label came out NULL. CONCAT returns NULL if any part is NULL,
    ''' which happens when the course has a delegation that the join filtered out by id_empresa, or
    ''' when curso itself is NULL.
    ''' </summary>
    Public Function consulta_desglose_conf_generica(ByVal id_configuracion_generica As Integer) As String
        Dim consulta As String = "SELECT c.id_curso, c.horas_duracion as Horas, CONCAT(IF(ISNULL(c.id_delegacion),'Común',d.delegacion), '-',IF(ISNULL(cl.cliente),'Común',cl.cliente), '-', c.curso) as curso, IF(ISNULL(c.nombre_mostrar), c.curso, c.nombre_mostrar) as mostrar_como  
FROM cursos AS c LEFT JOIN delegaciones as d ON d.id_delegacion=c.id_delegacion AND d.id_empresa IN (1, 3) LEFT JOIN clientes as cl ON cl.id_cliente=c.id_cliente LEFT JOIN cptcn_formacion_configuracion_generica_cursos as g on g.id_curso=c.id_curso WHERE g.f_eliminar IS NULL AND g.id_formacion_configuracion_generica = " & id_configuracion_generica & " HAVING curso IS NOT NULL ORDER BY id_tipo_curso DESC"
        Return consulta
    End Function
    ''' <summary>
    ''' Returns a MySQL script, not a single query, that summarises for each course required in the
    ''' process how many listed employees need it and how their latest certificates stand. tmp_u
    ''' keeps, per listed employee and per group of compatible courses, the latest expiry, computed
    ''' as completion date plus the course's validity days (50000 when it has none). An upload of
    ''' course 7 whose compatibility list is '5,7' is grouped as '5,7', while a course without a
    ''' list stays alone under its own id.
    ''' </summary>
    Public Function consulta_formacion_requerida(ByVal id_proceso_seleccion As Integer, ByVal id_asunto As Integer) As String
        Dim nueva As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim solo_cursos_requeridos As String = nueva.consulta_cursos(id_proceso_seleccion, id_asunto)

        ' Both ids are concatenated into the script as numbers. @inicio and @fin come from the
        ' first non-deleted process characteristic with id_caracteristica 1 and 2 respectively,
        ' formatted as yyyy-mm-dd. Each temporary table is dropped before it is created, so the
        ' script can run again on the same session. Temporary tables and @ variables live on one
        ' MySQL connection, so the whole text must go through a single call that accepts several
        ' statements, as consulta_datatable does.
        Dim consulta As String = "SET @id_proceso_seleccion := " & id_proceso_seleccion & ";
SET @id_asunto := " & id_asunto & ";

SET @inicio := (
    SELECT DATE_FORMAT(c.valor, '%Y-%m-%d')
    FROM cptcn_datos_caracteristicas_proceso_seleccion AS c
    WHERE c.id_proceso_seleccion = @id_proceso_seleccion
      AND c.id_caracteristica = 1
      AND c.f_eliminar IS NULL
    LIMIT 1
);

SET @fin := (
    SELECT DATE_FORMAT(c.valor, '%Y-%m-%d')
    FROM cptcn_datos_caracteristicas_proceso_seleccion AS c
    WHERE c.id_proceso_seleccion = @id_proceso_seleccion
      AND c.id_caracteristica = 2
      AND c.f_eliminar IS NULL
    LIMIT 1
);
DROP TEMPORARY TABLE IF EXISTS tmp_u;

CREATE TEMPORARY TABLE tmp_u AS
SELECT u.id_empleado,
       uf.cursos_compatibles,
       MAX(uf.f_realizacion) AS f_realizacion,
       uf.f_vencimiento
FROM empleados_uploads_cursos AS u
LEFT JOIN (
    SELECT u.id_empleado,
           MAX(u.f_realizacion) AS f_realizacion,
           MAX(ADDDATE(u.f_realizacion, IFNULL(v.int_dias, 50000))) AS f_vencimiento,
           IF(FIND_IN_SET(u.id_curso, cc.concatenar), cc.concatenar, u.id_curso) AS cursos_compatibles
    FROM empleados_uploads_cursos AS u
    LEFT JOIN cptcn_formacion_cursos_compatibles AS cc 
           ON cc.id_curso = u.id_curso
    LEFT JOIN cursos AS c ON c.id_curso = u.id_curso
    LEFT JOIN periodos_validez AS v ON v.id_periodo_validez = c.id_periodo_validez
    WHERE u.id_upload IS NOT NULL
    GROUP BY u.id_empleado, cursos_compatibles
) AS uf 
    ON uf.id_empleado = u.id_empleado
WHERE u.id_upload IS NOT NULL
  AND u.id_empleado IN (
      SELECT l.cod_empleado
      FROM cptcn_listados AS l
      WHERE l.id_proceso_seleccion = @id_proceso_seleccion
        AND l.f_eliminar IS NULL
  )
GROUP BY u.id_empleado, uf.cursos_compatibles;

DROP TEMPORARY TABLE IF EXISTS tmp_categoria;

CREATE TEMPORARY TABLE tmp_categoria AS
SELECT fr.id_formacion_requerida AS id,
       MAX(a.id_formacion_configuracion_generica) AS id_formacion_configuracion_generica,
       GROUP_CONCAT(DISTINCT a.id_categoria) AS categoria,
       GROUP_CONCAT(DISTINCT ct.descripcion) AS aplica_a
FROM cptcn_formacion_requerida AS fr
LEFT JOIN cptcn_formacion_aplica_a AS a 
       ON a.id_formacion_requerida = fr.id_formacion_requerida 
      AND a.f_eliminar IS NULL
LEFT JOIN cptcn_categorias AS ct 
       ON ct.id_categoria = a.id_categoria
WHERE fr.id_proceso_seleccion = @id_proceso_seleccion
  AND fr.f_eliminar IS NULL
GROUP BY fr.id_formacion_requerida;

DROP TEMPORARY TABLE IF EXISTS tmp_cursos;

CREATE TEMPORARY TABLE tmp_cursos AS
SELECT fr.id_proceso_seleccion,
       cg.id_formacion_configuracion_generica,
       fr.id_formacion_requerida,
       c.id_curso,
       c.curso,
       CONCAT_WS(',', c.id_curso, cc.cursos_compatibles) AS cursos_compatibles,
       c.id_periodo_validez,
       IFNULL(v.int_dias, 50000) AS int_dias,
       l.cod_empleado,
       l.id_categoria AS categoria_empleado,
       r.id_rol_asignado AS rol_empleado,
       c.horas_duracion AS Horas,
       IFNULL(c.nombre_mostrar, c.curso) AS mostrar_como
FROM cursos AS c
LEFT JOIN cptcn_formacion_configuracion_generica_cursos AS cg 
       ON cg.id_curso = c.id_curso 
      AND cg.f_eliminar IS NULL
LEFT JOIN cptcn_formacion_requerida AS fr 
       ON fr.id_formacion_configuracion_generica_curso = cg.id_formacion_configuracion_generica_curso 
      AND fr.f_eliminar IS NULL
LEFT JOIN periodos_validez AS v 
       ON v.id_periodo_validez = c.id_periodo_validez
LEFT JOIN (
    SELECT c.id_curso, GROUP_CONCAT(c.id_compatible) AS cursos_compatibles
    FROM cptcn_formacion_cursos_compatibles AS c
    GROUP BY c.id_curso
) AS cc ON cc.id_curso = c.id_curso
LEFT JOIN cptcn_listados AS l 
       ON l.id_proceso_seleccion = fr.id_proceso_seleccion
      AND l.f_eliminar IS NULL
LEFT JOIN (SELECT cod_empleado, MAX(id_rol_asignado) AS id_rol_asignado FROM cptcn_formacion_rol_asignado GROUP BY cod_empleado) AS r 
       ON r.cod_empleado = l.cod_empleado
WHERE fr.id_proceso_seleccion = @id_proceso_seleccion;

SELECT
    c.id_formacion_requerida AS id,
    c.id_curso,
    c.id_formacion_configuracion_generica AS conf_generica,
    c.curso,
    c.Horas,
    c.mostrar_como,
    SUM(
        IF(
            FIND_IN_SET(c.categoria_empleado, tc.categoria)
            OR c.rol_empleado IS NOT NULL,
            1, 0
        )
    ) AS total_requeridos,
    SUM(IF(DATEDIFF(IFNULL(u.f_vencimiento,'1999-12-31'), ADDDATE(@fin, 30)) > 0, 1, 0)) AS OK,
    SUM(IF(DATEDIFF(IFNULL(u.f_vencimiento,'1999-12-31'), ADDDATE(@inicio, -30)) < 0, 1, 0)) AS PENDIENTE,
    SUM(
        IF(
            DATEDIFF(IFNULL(u.f_vencimiento,'1999-12-31'), ADDDATE(@fin, 30)) <= 0
            AND DATEDIFF(IFNULL(u.f_vencimiento,'1999-12-31'), ADDDATE(@inicio, -30)) >= 0,
            1, 0
        )
    ) AS RENOVAR,
    tc.aplica_a
FROM tmp_cursos AS c
LEFT JOIN tmp_u AS u 
       ON u.id_empleado = c.cod_empleado
      AND FIND_IN_SET(c.id_curso, u.cursos_compatibles)
LEFT JOIN tmp_categoria AS tc 
       ON tc.id = c.id_formacion_requerida
GROUP BY c.id_curso;
"

        ' The final SELECT yields one row per course. tmp_cursos pairs each required course of the
        ' process with every listed employee, and tmp_u is matched when the course id is in the
        ' employee's compatibility group. With @fin at day D, an expiry on D+31 counts as OK and
        ' one on D+30 as RENOVAR, because a DATEDIFF of 0 is not > 0. With @inicio at day I, an
        ' expiry on I-31 counts as PENDIENTE and one on I-30 as RENOVAR. A missing certificate is
        ' compared as '1999-12-31'. If @fin is NULL, every comparison using it is NULL and OK and
        ' RENOVAR stay 0.
        Return consulta
    End Function

    Public Function definir_cursos_compatibles(ByVal id_proceso_seleccion As Integer) As String
        Dim nueva As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim consulta As String = ""
        Dim var_cursos As New ArrayList
        Dim tabla_curso As DataTable = nueva.tabla_con_datos_curso_por_proceso(id_proceso_seleccion)
        For Each fila In tabla_curso.Rows
            Dim linea_curso As New Hashtable
            linea_curso.Add("id_curso", fila("id_curso"))
            linea_curso.Add("curso", fila("curso"))
            linea_curso.Add("nombre_mostrar", fila("nombre_mostrar"))
            linea_curso.Add("concatenar", fila("concatenar"))
            var_cursos.Add(linea_curso)
        Next
        Return consulta
    End Function

    ''' <summary>
    ''' Builds the header panel named encabezado, the name the handlers search for to reach
    ''' cb_proceso. Of its eight columns, 3 and 5 get 2/(8+2) = 0.2 and the others 1/8 = 0.125. VB's
    ''' / yields a Double, so these fractions are not truncated to 0. Percent styles are shares
    ''' relative to each other, so the total of 1.15 simply spreads the width in those proportions.
    ''' </summary>
    Public Function anadir_tlp_formacion_barra_encabezado(obj As TableLayoutPanel, col As Integer, fila As Integer) As TableLayoutPanel
        Dim nuevo_tlp As New TableLayoutPanel
        nuevo_tlp.Location = New Point(1, 1)
        nuevo_tlp.Name = "encabezado"
        nuevo_tlp.ColumnCount = col
        nuevo_tlp.RowCount = fila
        nuevo_tlp.AutoSize = True
        nuevo_tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        For i As Integer = 0 To nuevo_tlp.ColumnCount - 1
            If i = 3 Or i = 5 Then
                nuevo_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 2 / (nuevo_tlp.ColumnCount + 2)))
            Else
                nuevo_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / nuevo_tlp.ColumnCount))
            End If
        Next
        For i As Integer = 0 To nuevo_tlp.RowCount - 1
            nuevo_tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / nuevo_tlp.RowCount))
        Next
        nuevo_tlp.Dock = DockStyle.Fill

        Dim lb_asunto As New Label
        Dim lb_proceso As New Label
        Dim lb_cliente As New Label
        lb_asunto = nuevo_objeto(4, "lb_asunto", "Asunto", "")
        lb_proceso = nuevo_objeto(4, "lb_proceso", "Proceso Sel", "")
        lb_cliente = nuevo_objeto(4, "lb_cliente", "Cliente", "")

        Dim cb_asunto As New ComboBox
        Dim cb_proceso As New ComboBox
        Dim cb_cliente As New ComboBox
        ' nuevo_objeto stores the query in the combo's Tag, and cargar_combobox reads it back from
        ' there. The columns are aliased nombre and codigo because those are the names the binding
        ' uses.
        cb_asunto = nuevo_objeto(1, "cb_asunto", "", "SELECT asunto AS nombre, id_asunto AS codigo FROM asuntos WHERE estado_asunto_libro ='Abierto' or estado_asunto_libro ='Gastos Delegación' or estado_asunto_libro='Gastos Generales'")
        cargar_combobox(cb_asunto, cb_asunto.Tag)
        cb_proceso = nuevo_objeto(1, "cb_proceso", "", "SELECT cod_proceso_seleccion as nombre, id_proceso_seleccion as codigo FROM cptcn_proceso_seleccion WHERE f_eliminar IS NULL AND visible = '1'")
        cargar_combobox(cb_proceso, cb_proceso.Tag)
        ' The handler is attached only after the combo has been filled. Binding the data source
        ' moves the selection, and attaching earlier would rebuild the required-training grid
        ' while the form is still being built.
        AddHandler cb_proceso.SelectedIndexChanged, AddressOf selectedindexchange_combo_proceso_seleccion
        cb_cliente = nuevo_objeto(1, "cb_cliente", "", "SELECT cliente as nombre, id_cliente as codigo FROM clientes")
        cargar_combobox(cb_cliente, cb_cliente.Tag)

        ' The label at column 1 and the combo spanning columns 2 to 6 leave column 0 for bt_cursos
        ' and column 7 for bt_rol.
        nuevo_tlp.Controls.Add(lb_proceso, 1, 0)
        nuevo_tlp.Controls.Add(cb_proceso, 2, 0)
        nuevo_tlp.SetColumnSpan(cb_proceso, 5)

        Dim bt_cursos As New Button
        bt_cursos = nuevo_objeto(5, "bt_cursos", "Cursos", "")
        nuevo_tlp.Controls.Add(bt_cursos, 0, 0)

        Dim bt_asignar_rol As New Button
        bt_asignar_rol = nuevo_objeto(5, "bt_rol", "Asignar Rol", "")
        AddHandler bt_asignar_rol.Click, AddressOf abrir_asignar_rol
        nuevo_tlp.Controls.Add(bt_asignar_rol, 7, 0)

        Return nuevo_tlp
    End Function
    ''' <summary>
    ''' Builds the ver_conf_generica panel with three grids side by side, each spanning both rows:
    ''' all courses in column 0, configurations in column 1 and the breakdown in column 2. Their
    ''' column widths are 0.4, 0.2 and 0.4. Other handlers rebuild the two right-hand grids at these
    ''' same cells.
    ''' </summary>
    Public Function anadir_tlp_formacion_ver_configuracion_generica(obj As TableLayoutPanel, col As Integer, fila As Integer) As TableLayoutPanel
        Dim nuevo_tlp As New TableLayoutPanel
        nuevo_tlp.Location = New Point(1, 1)
        nuevo_tlp.Name = "ver_conf_generica"
        nuevo_tlp.ColumnCount = col
        nuevo_tlp.RowCount = fila
        nuevo_tlp.AutoSize = True
        nuevo_tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        For i As Integer = 0 To nuevo_tlp.ColumnCount - 1
            If i = 1 Then
                nuevo_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.2))
            Else
                nuevo_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.4))
            End If
        Next
        For i As Integer = 0 To nuevo_tlp.RowCount - 1
            If i = 0 Then
                nuevo_tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 0.1))
            Else
                nuevo_tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 0.9))
            End If
        Next
        nuevo_tlp.Dock = DockStyle.Fill

        Dim consulta As String = consulta_conf_generica()
        ' The rows of this grid drive the rest of the screen. Its first row picks the breakdown
        ' shown at start, and its selected row is the configuration that the add and remove
        ' handlers act on.
        Dim paginador_config_generica As New dgv_paginado(consulta_datatable(consulta), 5, 0)
        paginador_config_generica.Name = "configuracion_generica"
        paginador_config_generica.Dock = DockStyle.Fill
        paginador_config_generica.Location = New Point(0, 1)

        nuevo_tlp.Controls.Add(paginador_config_generica, 1, 0)
        nuevo_tlp.SetColumnSpan(paginador_config_generica, 1)
        nuevo_tlp.SetRowSpan(paginador_config_generica, 2)

        Dim dtg_config_generica As DataGridView
        dtg_config_generica = seleccionar_datagrid_en_dgv_paginado(paginador_config_generica)
        ' Case 1 of formato_dtg attaches dobleclick_configuracion_generica to this grid. Every
        ' later rebuild of this grid, in desglosar_configuracion_generica and
        ' anadir_configuracion_generica, repeats the call, because a new grid would otherwise lose
        ' the double-click.
        formato_dtg(1, dtg_config_generica)
        ' Starts at -1, so an empty configuration list gives an empty breakdown. Otherwise cell 0
        ' of the first row, the id column of consulta_conf_generica, selects the configuration
        ' broken down at start.
        Dim id_configuracion_generica As Integer = -1
        For Each c As Control In Me.ObtenerControles(Of DataGridView)(paginador_config_generica)
            Dim dtg_conf_gen As New DataGridView
            dtg_conf_gen = c
            If dtg_conf_gen.RowCount > 0 Then
                id_configuracion_generica = dtg_conf_gen.Rows(0).Cells(0).Value
            End If
        Next

        Dim consulta2 As String = consulta_desglose_conf_generica(id_configuracion_generica)
        Dim paginador_desglose_config_generica As New dgv_paginado(consulta_datatable(consulta2), 5, 0)
        paginador_desglose_config_generica.Name = "desglose_configuracion_generica"
        paginador_desglose_config_generica.Dock = DockStyle.Fill
        paginador_desglose_config_generica.Location = New Point(1, 1)

        nuevo_tlp.Controls.Add(paginador_desglose_config_generica, 2, 0)
        nuevo_tlp.SetRowSpan(paginador_desglose_config_generica, 2)

        ' Course list for the left grid. It uses the same label rules as
        ' consulta_desglose_conf_generica, but over every course whose f_fin_vigencia is NULL,
        ' ordered by id. The add handlers read the id_curso column from the rows selected here.
        consulta = "SELECT c.id_curso, c.horas_duracion as Horas, CONCAT(IF(ISNULL(c.id_delegacion),'Común',d.delegacion), '-',IF(ISNULL(cl.cliente),'Común',cl.cliente), '-', c.curso) as curso, IF(ISNULL(c.nombre_mostrar), c.curso, c.nombre_mostrar) as mostrar_como 
FROM cursos AS c LEFT JOIN delegaciones as d ON d.id_delegacion=c.id_delegacion AND d.id_empresa IN (1, 3) LEFT JOIN clientes as cl ON cl.id_cliente=c.id_cliente WHERE c.f_fin_vigencia IS NULL HAVING curso IS NOT NULL ORDER BY id_curso ASC"
        Dim paginador_cursos As New dgv_paginado(consulta_datatable(consulta), 1, 0)
        paginador_cursos.Name = "cursos"
        paginador_cursos.Dock = DockStyle.Fill
        paginador_cursos.Location = New Point(0, 1)

        nuevo_tlp.Controls.Add(paginador_cursos, 0, 0)
        nuevo_tlp.SetColumnSpan(paginador_cursos, 1)
        nuevo_tlp.SetRowSpan(paginador_cursos, 2)

        Return nuevo_tlp
    End Function

    ''' <summary>
    ''' Builds the formacion_requerida panel. The grid is added only when a process id is found;
    ''' otherwise the panel stays empty until selectedindexchange_combo_proceso_seleccion fills it.
    ''' The refresh code in other handlers removes the grid and re-adds it at cell (0,0) with a span
    ''' of 2, so all of them rely on this two-column layout.
    ''' </summary>
    Public Function anadir_tlp_formacion_formacion_requerida(obj As TableLayoutPanel, col As Integer, fila As Integer) As TableLayoutPanel
        Dim nuevo_tlp As New TableLayoutPanel
        nuevo_tlp.Location = New Point(1, 1)
        nuevo_tlp.Name = "formacion_requerida"
        nuevo_tlp.ColumnCount = col
        nuevo_tlp.RowCount = fila
        nuevo_tlp.AutoSize = True
        nuevo_tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        For i As Integer = 0 To nuevo_tlp.ColumnCount - 1
            If i = 0 Then
                nuevo_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.8))
            Else
                nuevo_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.2))
            End If
        Next
        For i As Integer = 0 To nuevo_tlp.RowCount - 1
            If i = 0 Then
                nuevo_tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 0.2))
            Else
                nuevo_tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 0.8))
            End If
        Next
        nuevo_tlp.Dock = DockStyle.Fill

        ' -1 means no process was found. The nested walk below looks for a panel named
        ' tlp_encabezado holding a panel named encabezado, and reads cb_proceso inside it.
        Dim id_proceso_seleccion As Integer = -1
        For Each t As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
            Dim nuevo_tlp_encabezado As New TableLayoutPanel
            nuevo_tlp_encabezado = t
            If nuevo_tlp_encabezado.Name = "tlp_encabezado" Then
                For Each t_ As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(nuevo_tlp_encabezado)
                    Dim nuevo_encabezado As New TableLayoutPanel
                    nuevo_encabezado = t_
                    If nuevo_encabezado.Name = "encabezado" Then
                        For Each c As Control In Me.ObtenerControles(Of ComboBox)(nuevo_tlp_encabezado)
                            Dim cb_proceso As New ComboBox
                            cb_proceso = c
                            If cb_proceso.Name = "cb_proceso" Then
                                id_proceso_seleccion = cb_proceso.SelectedIndex
                            End If
                        Next
                    End If
                Next
            End If
        Next
        If Not id_proceso_seleccion = -1 Then
            Dim id_asunto As String = consulta_string("SELECT id_asunto FROM cptcn_proceso_seleccion WHERE f_eliminar IS NULL AND id_proceso_seleccion = " & id_proceso_seleccion, "id_asunto")
            Dim consulta As String = consulta_formacion_requerida(id_proceso_seleccion, Integer.Parse(id_asunto))

            Dim paginador_form_requerida As New dgv_paginado(consulta_datatable(consulta), 5, 0)
            paginador_form_requerida.Name = "formacion_requerida"
            paginador_form_requerida.Dock = DockStyle.Fill
            paginador_form_requerida.Location = New Point(1, 1)

            Dim dtg_form_requerida As New DataGridView
            dtg_form_requerida = seleccionar_datagrid_en_dgv_paginado(paginador_form_requerida)
            AddHandler dtg_form_requerida.Click, AddressOf Click_cursos_requeridos_en_proceso_seleccion

            nuevo_tlp.Controls.Add(paginador_form_requerida, 0, 0) 'se añade a un nuevo tlp para disponer de zona libre al lado
            nuevo_tlp.SetColumnSpan(paginador_form_requerida, 2)
        End If

        Return nuevo_tlp
    End Function

    ''' <summary>
    ''' Toolbar above the configuration grid. The title button fills the 0.6 column, bt_mas creates
    ''' a new configuration, and bt_aplica_a opens the applies-to manager for the selected
    ''' configuration.
    ''' </summary>
    Public Function anadir_tlp_botonera_configuracion_generica(obj As TableLayoutPanel, col As Integer, fila As Integer) As TableLayoutPanel
        Dim nuevo_tlp As New TableLayoutPanel
        nuevo_tlp.Location = New Point(1, 1)
        nuevo_tlp.Name = "tlp_botonera_conf_generica"
        nuevo_tlp.ColumnCount = col
        nuevo_tlp.RowCount = fila
        nuevo_tlp.AutoSize = True
        nuevo_tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        For i As Integer = 0 To nuevo_tlp.ColumnCount - 1
            If i = 0 Then
                nuevo_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.6))
            Else
                nuevo_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.2))
            End If
        Next
        nuevo_tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        nuevo_tlp.Dock = DockStyle.Fill

        Dim bt_titulo As New Button
        bt_titulo = nuevo_objeto(5, "bt_titulo", "Configuraciones Genericas", "")
        nuevo_tlp.Controls.Add(bt_titulo, 0, 0)

        Dim bt_mas As New Button
        bt_mas = nuevo_objeto(5, "bt_mas", "", "")
        Dim imageName As String = "mas1"
        ' The image is looked up by resource name at run time. GetObject returns Nothing when no
        ' resource has that name, which leaves the button without an image instead of failing.
        bt_mas.BackgroundImage = My.Resources.ResourceManager.GetObject(imageName)
        bt_mas.BackgroundImageLayout = ImageLayout.Zoom
        bt_mas.TextImageRelation = TextImageRelation.ImageAboveText
        bt_mas.BackColor = SystemColors.Control
        nuevo_tlp.Controls.Add(bt_mas, 1, 0)
        AddHandler bt_mas.Click, AddressOf anadir_configuracion_generica

        Dim bt_aplica_a As New Button
        ' The Integer 2 goes into a String parameter, so Tag holds "2".
        ' abrir_gestionar_configuraciones_genericas converts it back and uses it to pick the
        ' configuration grid as its target.
        bt_aplica_a = nuevo_objeto(5, "bt_aplica_a", "Aplica a", 2)
        nuevo_tlp.Controls.Add(bt_aplica_a, 2, 0)
        AddHandler bt_aplica_a.Click, AddressOf abrir_gestionar_configuraciones_genericas

        Return nuevo_tlp
    End Function
    ''' <summary>
    ''' Toolbar above the breakdown grid. Its title carries the name of the first configuration,
    ''' read from the grid already placed in ver_conf_generica; with no configurations, the name
    ''' part is empty. desglosar_configuracion_generica later rewrites this title, finding it
    ''' through the panel name and bt_titulo.
    ''' </summary>
    Public Function anadir_tlp_botonera_desglose_configuracion_generica(obj As TableLayoutPanel, col As Integer, fila As Integer) As TableLayoutPanel
        Dim nuevo_tlp As New TableLayoutPanel
        nuevo_tlp.Location = New Point(1, 1)
        nuevo_tlp.Name = "tlp_botonera_desglose_conf_generica"
        nuevo_tlp.ColumnCount = col
        nuevo_tlp.RowCount = fila
        nuevo_tlp.AutoSize = True
        nuevo_tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        For i As Integer = 0 To nuevo_tlp.ColumnCount - 1
            If i = 0 Then
                nuevo_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.8))

            Else
                nuevo_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.1))
            End If
        Next
        nuevo_tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        nuevo_tlp.Dock = DockStyle.Fill

        Dim tlp_desglose_conf_generica As New TableLayoutPanel
        Dim nombre_conf_generica As String = ""
        For Each tp As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
            If tp.Name = "ver_conf_generica" Then
                tlp_desglose_conf_generica = tp
                For Each dgv_pg As dgv_paginado In Me.ObtenerControles(Of dgv_paginado)(tlp_desglose_conf_generica)
                    If dgv_pg.Name = "configuracion_generica" Then
                        For Each c As Control In Me.ObtenerControles(Of DataGridView)(dgv_pg)
                            Dim dgv_conf_gen As New DataGridView
                            dgv_conf_gen = c
                            If dgv_conf_gen.RowCount > 0 Then
                                nombre_conf_generica = dgv_conf_gen.Rows(0).Cells("nombre").Value
                            End If
                        Next
                    End If
                Next
            End If
        Next

        Dim bt_titulo As New Button
        bt_titulo = nuevo_objeto(5, "bt_titulo", "Desglose Configuración Generica " & nombre_conf_generica, "")
        nuevo_tlp.Controls.Add(bt_titulo, 0, 0)

        Dim bt_mas As New Button
        bt_mas = nuevo_objeto(5, "bt_mas", "", "")
        Dim imageName As String = "mas1"
        bt_mas.BackgroundImage = My.Resources.ResourceManager.GetObject(imageName)
        bt_mas.BackgroundImageLayout = ImageLayout.Zoom
        bt_mas.TextImageRelation = TextImageRelation.ImageAboveText
        bt_mas.BackColor = SystemColors.Control
        nuevo_tlp.Controls.Add(bt_mas, 1, 0)
        ' bt_mas links the courses selected in the left grid to the selected configuration.
        ' bt_menos soft-deletes the selected breakdown courses from it.
        AddHandler bt_mas.Click, AddressOf anadir_curso_a_configuracion_generica

        Dim bt_menos As New Button
        bt_menos = nuevo_objeto(5, "bt_menos", "", "")
        imageName = "menos1"
        bt_menos.BackgroundImage = My.Resources.ResourceManager.GetObject(imageName)
        bt_menos.BackgroundImageLayout = ImageLayout.Zoom
        bt_menos.TextImageRelation = TextImageRelation.ImageAboveText
        bt_menos.BackColor = SystemColors.Control
        nuevo_tlp.Controls.Add(bt_menos, 2, 0)
        AddHandler bt_menos.Click, AddressOf quitar_curso_a_configuracion_generica

        Return nuevo_tlp
    End Function

    ''' <summary>
    ''' Toolbar row above the required-training grid, with eleven columns: column 2 takes 0.5 and
    ''' the other ten take 0.05 each, for a total of 1.0. The course sub-panel spans columns 0-1,
    ''' the title sits in column 2, the configuration sub-panel spans columns 3-4, the Aplica a
    ''' button is in column 5, and columns 6-10 stay empty.
    ''' </summary>
    Public Function anadir_tlp_botonera_formacion_requerida(obj As TableLayoutPanel, col As Integer, fila As Integer) As TableLayoutPanel
        Dim nuevo_tlp As New TableLayoutPanel
        nuevo_tlp.Location = New Point(1, 1)
        nuevo_tlp.Name = "tlp_botonera_formacion_requerida"
        nuevo_tlp.ColumnCount = col
        nuevo_tlp.RowCount = fila
        nuevo_tlp.AutoSize = True
        nuevo_tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        For i As Integer = 0 To nuevo_tlp.ColumnCount - 1
            If i = 2 Then
                nuevo_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.5))
            Else
                nuevo_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.05))
            End If
        Next
        nuevo_tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        nuevo_tlp.Dock = DockStyle.Fill

        Dim bt_titulo As New Button
        bt_titulo = nuevo_objeto(5, "bt_titulo", "Formación Requerida en Proceso", "")
        nuevo_tlp.Controls.Add(bt_titulo, 2, 0)

        Dim nuevo_tlp_anadir_curso_ind As New TableLayoutPanel
        nuevo_tlp_anadir_curso_ind = tlp_anadir_curso_ind_a_formacion_requerida(nuevo_tlp)
        nuevo_tlp.Controls.Add(nuevo_tlp_anadir_curso_ind, 0, 0)
        nuevo_tlp.SetColumnSpan(nuevo_tlp_anadir_curso_ind, 2)

        Dim nuevo_tlp_anadir_cof_gener As New TableLayoutPanel
        nuevo_tlp_anadir_cof_gener = tlp_anadir_conf_gener_a_formacion_requerida(nuevo_tlp)
        nuevo_tlp.Controls.Add(nuevo_tlp_anadir_cof_gener, 3, 0)
        nuevo_tlp.SetColumnSpan(nuevo_tlp_anadir_cof_gener, 2)

        Dim bt_aplica_a As New Button
        ' Tag "1" makes abrir_gestionar_configuraciones_genericas act on the required-training
        ' grid instead of the configuration grid.
        bt_aplica_a = nuevo_objeto(5, "bt_aplica_a", "Aplica a", 1)
        nuevo_tlp.Controls.Add(bt_aplica_a, 5, 0)
        AddHandler bt_aplica_a.Click, AddressOf abrir_gestionar_configuraciones_genericas

        Return nuevo_tlp
    End Function
    ''' <summary>
    ''' Bordered sub-panel, with columns of 0.5, 0.25 and 0.25. Its plus button adds the courses
    ''' picked in the all-courses grid to the process, and its minus button removes the selected
    ''' required rows.
    ''' </summary>
    Public Function tlp_anadir_curso_ind_a_formacion_requerida(obj As TableLayoutPanel) As TableLayoutPanel
        Dim nuevo_tlp As New TableLayoutPanel
        nuevo_tlp.Location = New Point(1, 1)
        nuevo_tlp.Name = "tlp_anadir_curso_ind"
        nuevo_tlp.ColumnCount = 3
        nuevo_tlp.RowCount = 1
        nuevo_tlp.AutoSize = True
        nuevo_tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        nuevo_tlp.BorderStyle = BorderStyle.Fixed3D
        For i As Integer = 0 To nuevo_tlp.ColumnCount - 1
            If i = 0 Then
                nuevo_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.5))
            Else
                nuevo_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.25))
            End If
        Next
        nuevo_tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        nuevo_tlp.Dock = DockStyle.Fill

        Dim lb_cursos As New Label
        lb_cursos = nuevo_objeto(4, "lb_cursos", "Curso", "")
        nuevo_tlp.Controls.Add(lb_cursos, 0, 0)

        Dim bt_mas As New Button
        bt_mas = nuevo_objeto(5, "bt_mas", "", "")
        Dim imageName As String = "mas1"
        bt_mas.BackgroundImage = My.Resources.ResourceManager.GetObject(imageName)
        bt_mas.BackgroundImageLayout = ImageLayout.Zoom
        bt_mas.TextImageRelation = TextImageRelation.ImageAboveText
        bt_mas.BackColor = SystemColors.Control
        nuevo_tlp.Controls.Add(bt_mas, 1, 0)
        AddHandler bt_mas.Click, AddressOf anadir_curso_ind_a_formacion_requerida

        Dim bt_menos As New Button
        bt_menos = nuevo_objeto(5, "bt_menos", "", "")
        imageName = "menos1"
        bt_menos.BackgroundImage = My.Resources.ResourceManager.GetObject(imageName)
        bt_menos.BackgroundImageLayout = ImageLayout.Zoom
        bt_menos.TextImageRelation = TextImageRelation.ImageAboveText
        bt_menos.BackColor = SystemColors.Control
        nuevo_tlp.Controls.Add(bt_menos, 2, 0)
        AddHandler bt_menos.Click, AddressOf quitar_curso_a_formacion_requerida

        Return nuevo_tlp
    End Function
    ''' <summary>
    ''' Bordered sub-panel with only a plus button, which adds every course of the selected
    ''' configuration to the process.
    ''' </summary>
    Public Function tlp_anadir_conf_gener_a_formacion_requerida(obj As TableLayoutPanel) As TableLayoutPanel
        Dim nuevo_tlp As New TableLayoutPanel
        nuevo_tlp.Location = New Point(1, 1)
        nuevo_tlp.Name = "tlp_anadir_cof_gener"
        nuevo_tlp.ColumnCount = 3
        nuevo_tlp.RowCount = 1
        nuevo_tlp.AutoSize = True
        nuevo_tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        nuevo_tlp.BorderStyle = BorderStyle.Fixed3D
        For i As Integer = 0 To nuevo_tlp.ColumnCount - 1
            If i = 0 Then
                nuevo_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.5))
            Else
                nuevo_tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.25))
            End If
        Next
        nuevo_tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        nuevo_tlp.Dock = DockStyle.Fill

        Dim lb_cof_gener As New Label
        lb_cof_gener = nuevo_objeto(4, "lb_cof_gener", "Conf. Gener.", "")
        nuevo_tlp.Controls.Add(lb_cof_gener, 0, 0)

        Dim bt_mas As New Button
        bt_mas = nuevo_objeto(5, "bt_mas", "", "")
        Dim imageName As String = "mas1"
        bt_mas.BackgroundImage = My.Resources.ResourceManager.GetObject(imageName)
        bt_mas.BackgroundImageLayout = ImageLayout.Zoom
        bt_mas.TextImageRelation = TextImageRelation.ImageAboveText
        bt_mas.BackColor = SystemColors.Control
        nuevo_tlp.Controls.Add(bt_mas, 1, 0)
        AddHandler bt_mas.Click, AddressOf anadir_curso_cg_a_formacion_requerida

        Return nuevo_tlp
    End Function

    ''' <summary>
    ''' Adds the courses selected in the all-courses grid to the process. aplica 1 makes
    ''' anadir_curso_a_formacion_requerida read the cursos grid. The literal 4 is the configuration
    ''' id that method then uses when it checks for and looks up course links.
    ''' </summary>
    Public Sub anadir_curso_ind_a_formacion_requerida(sender As Button, e As EventArgs)
        Dim permiso As String = "Ver procesos de seleccion"
        Dim paneliniciogen As New Panel_Inicio
        _permisos_cptcn = paneliniciogen.recuperar_permisos_cptcn(_auth_id)

        If Not _permisos_cptcn.Contains(permiso) Then
            MsgBox("No tiene acceso a " & permiso)

        Else

            Dim id_asignado As String = Nothing
            Dim aplica_conf_generica As Integer = 1
            id_asignado = anadir_curso_a_formacion_requerida(aplica_conf_generica, 4)
        End If

    End Sub
    ''' <summary>
    ''' Adds all courses of the one selected configuration to the process. It first re-runs
    ''' desglosar_configuracion_generica on the current row so the breakdown shows that
    ''' configuration. It then selects every breakdown row and passes the configuration id, with
    ''' aplica 2, to anadir_curso_a_formacion_requerida.
    ''' </summary>
    Public Sub anadir_curso_cg_a_formacion_requerida(sender As Button, e As EventArgs)
        Dim permiso As String = "Ver procesos de seleccion"
        Dim paneliniciogen As New Panel_Inicio
        _permisos_cptcn = paneliniciogen.recuperar_permisos_cptcn(_auth_id)

        If Not _permisos_cptcn.Contains(permiso) Then
            MsgBox("No tiene acceso a " & permiso)

        Else 'Se comprueba si hay una configuracion generica donde poder añadir cursos activa. Se recupera su codigo en id_asignado y se envia junto con la posincion y el id de conf_generica a la subrutina anadir_curso_a_formacion_requerida que actualizará tanto el datagrid como el tlp de Formacion en Proceso

            Dim id_asignado As String = Nothing
            Dim aplica_conf_generica As Integer = 2

            Dim dtg_conf_genericas As New DataGridView
            Dim dtg_cursos As New DataGridView
            Dim tlp_conf_generica As New TableLayoutPanel
            For Each t As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
                If t.Name = "ver_conf_generica" Then
                    tlp_conf_generica = t
                    Exit For
                End If
            Next
            For Each dgv As dgv_paginado In Me.ObtenerControles(Of dgv_paginado)(tlp_conf_generica)
                If dgv.Name = "desglose_configuracion_generica" Then
                    For Each c As Control In Me.ObtenerControles(Of DataGridView)(dgv)
                        dtg_cursos = c
                    Next
                End If
                If dgv.Name = "configuracion_generica" Then
                    For Each c As Control In Me.ObtenerControles(Of DataGridView)(dgv)
                        dtg_conf_genericas = c
                    Next
                End If
            Next

            ' Exactly one selected configuration row is required; with none or several, only the
            ' message is shown and nothing is written.
            If dtg_conf_genericas.SelectedRows.Count = 1 Then

                desglosar_configuracion_generica(dtg_conf_genericas, dtg_conf_genericas.CurrentRow.Index)

                For Each dgv As dgv_paginado In Me.ObtenerControles(Of dgv_paginado)(tlp_conf_generica)
                    If dgv.Name = "desglose_configuracion_generica" Then
                        For Each c As Control In Me.ObtenerControles(Of DataGridView)(dgv)
                            dtg_cursos = c
                        Next
                    End If
                Next

                ' The breakdown grid must be fetched again after desglosar_configuracion_generica.
                ' That call replaces the paginators, so the earlier reference points to a grid no
                ' longer on screen. Every row is selected, so every course of the chosen
                ' configuration is part of the addition (Mono's SelectAll selects only cells in
                ' RowHeaderSelect mode, which leaves SelectedRows empty).
                For Each fila As DataGridViewRow In dtg_cursos.Rows : fila.Selected = True : Next

                id_asignado = anadir_curso_a_formacion_requerida(aplica_conf_generica, dtg_conf_genericas.Rows(dtg_conf_genericas.CurrentRow.Index).Cells("id").Value)
            Else
                id_asignado = MsgBox("No hay cursos seleccionados", , "FORMACION REQUERIDA")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shared by both add paths. aplica picks the source grid inside ver_conf_generica: 1 reads
    ''' cursos and 2 reads desglose_configuracion_generica. For each selected course, a requirement
    ''' is added only when the process has no active one for that course. The method finds or
    ''' creates the course link, inserts the requirement, rebuilds the required-training grid and
    ''' reports how many were added.
    ''' </summary>
    Public Function anadir_curso_a_formacion_requerida(ByVal aplica As Integer, ByVal id_configuracion_generica As Integer) As String
        Dim id_asignado As String = ""
        'aplica puede ser 0=sin asignar, 1=sobre la formacion de proceso, 2=sobre la configuracion generica
        Dim tlp_encontrar As String = ""
        Dim dtg_encontrar As String = ""
        If aplica = 1 Then
            tlp_encontrar = "ver_conf_generica"
            dtg_encontrar = "cursos"
        ElseIf aplica = 2 Then
            tlp_encontrar = "ver_conf_generica"
            dtg_encontrar = "desglose_configuracion_generica"
        End If
        Dim dtg_select_curso As New DataGridView
        Dim tlp As New TableLayoutPanel
        Dim id_proceso_seleccion As Integer

        ' Panels are matched by Name anywhere below tlp_formacion, because ObtenerControles
        ' searches recursively; Exit For keeps the first match.
        For Each t As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
            If t.Name = tlp_encontrar Then
                tlp = t
                Exit For
            End If
        Next


        ' The paginator whose name equals dtg_encontrar supplies the grid. If more than one grid
        ' is found, the last one is kept.
        For Each dgv As dgv_paginado In Me.ObtenerControles(Of dgv_paginado)(tlp)
            If dgv.Name = dtg_encontrar Then
                For Each c As Control In Me.ObtenerControles(Of DataGridView)(dgv)
                    dtg_select_curso = c
                Next
            End If
        Next

        ' The process id is the combo's SelectedValue, which is the codigo column bound in
        ' cargar_combobox.
        For Each t As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
            If t.Name = "encabezado" Then
                tlp = t
                For Each c As Control In Me.ObtenerControles(Of ComboBox)(tlp)
                    If c.Name = "cb_proceso" Then
                        Dim cb_proceso As New ComboBox
                        cb_proceso = c
                        id_proceso_seleccion = CInt(cb_proceso.SelectedValue)
                        Exit For
                    End If
                Next
                Exit For
            End If
        Next
        ' CInt(Nothing) gives 0 when no process is selected; nothing is added then.
        If id_proceso_seleccion = 0 Then
            Return MsgBox("No hay proceso seleccionado", , "FORMACION REQUERIDA")
        End If

        Dim contador_añadidos As Integer = 0
        If dtg_select_curso.SelectedRows.Count = 0 Then
            id_asignado = MsgBox("No hay cursos seleccionados", , "FORMACION REQUERIDA")
        Else
            For Each selectedRows As Object In dtg_select_curso.SelectedRows
                Dim id_curso As Integer = dtg_select_curso.Rows(selectedRows.Index).Cells("id_curso").Value
                Dim id_configuracion_generica_curso As Integer = 0
                Dim existe_formacion_requerida As Boolean = False
                ' Duplicate guard: a course counts as already required when any non-deleted
                ' requirement of this process points to a non-deleted link of that course,
                ' whatever configuration the link belongs to. For example, course 12 already
                ' required through one configuration is skipped when added through another.
                existe_formacion_requerida = ejecutar_select_existe("SELECT fr.id_formacion_requerida FROM cptcn_formacion_requerida AS fr LEFT JOIN cptcn_formacion_configuracion_generica_cursos AS cgc ON cgc.id_formacion_configuracion_generica_curso=fr.id_formacion_configuracion_generica_curso WHERE cgc.id_curso= " & id_curso & " AND cgc.f_eliminar IS NULL AND fr.f_eliminar IS NULL AND fr.id_proceso_seleccion = " & id_proceso_seleccion & ";")
                If Not existe_formacion_requerida Then
                    'No existe ninguna ficha de conf genericao_curso con el id_curso seleccionado como requerido en el proceso, se comprueba si existe ya la formacion_confg_generica_curso en caso de que se haya eliminado en algun momento
                    Dim existe_configuracion_generica_curso As Boolean = False
                    existe_configuracion_generica_curso = ejecutar_select_existe("SELECT cgc.id_formacion_configuracion_generica_curso FROM cptcn_formacion_configuracion_generica_cursos AS cgc  WHERE cgc.id_formacion_configuracion_generica= " & id_configuracion_generica & " AND cgc.id_curso= " & id_curso & " AND cgc.f_eliminar IS NULL;")
                    ' With no active link for this course in the given configuration, a new link
                    ' row is inserted and its id comes from ejecutar_insert. Otherwise the
                    ' existing link's id is read with ejecutar_select.
                    If Not existe_configuracion_generica_curso Then
                        'No existe el curso en la configuracion generica, se crea
                        id_configuracion_generica_curso = ejecutar_insert("INSERT INTO cptcn_formacion_configuracion_generica_cursos (id_formacion_configuracion_generica, id_curso, e_crear, f_crear) VALUES (4, " & id_curso & ", " & _auth_id & ", NOW())", "cptcn_formacion_configuracion_generica_cursos")
                    Else
                        id_configuracion_generica_curso = ejecutar_select("SELECT cgc.id_formacion_configuracion_generica_curso FROM cptcn_formacion_configuracion_generica_cursos AS cgc  WHERE cgc.id_curso= " & id_curso & " AND cgc.f_eliminar IS NULL AND cgc.id_formacion_configuracion_generica = " & id_configuracion_generica & ";", "id_formacion_configuracion_generica_curso")
                    End If
                    ' A requirement row points at a link row and at the process. The summary query
                    ' reaches the course through that link, not through a course id stored on the
                    ' requirement.
                    Dim id_formacion_requerida As Integer = ejecutar_insert("INSERT INTO cptcn_formacion_requerida (id_formacion_configuracion_generica_curso, id_proceso_seleccion, e_crear, f_crear) VALUES (" & id_configuracion_generica_curso & ", " & id_proceso_seleccion & ", " & _auth_id & ", NOW())", "cptcn_formacion_configuracion_generica_cursos")
                    ' Only inserted requirements are counted, so courses skipped as duplicates
                    ' lower the number reported at the end.
                    contador_añadidos += 1
                End If
            Next

            Dim id_asunto As String = consulta_string("SELECT id_asunto FROM cptcn_proceso_seleccion WHERE f_eliminar IS NULL AND id_proceso_seleccion = " & id_proceso_seleccion, "id_asunto")
            Dim consulta As String = consulta_formacion_requerida(id_proceso_seleccion, Val(id_asunto))

            ' The old grid is removed by Name and a new paginator is built from a fresh query,
            ' instead of updating rows in place. tlp ends as the panel named formacion_requerida,
            ' which receives the new grid.
            For Each t As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
                If t.Name = "formacion_requerida" Then
                    tlp = t
                    For Each dgv As dgv_paginado In Me.ObtenerControles(Of dgv_paginado)(tlp)
                        If dgv.Name = "formacion_requerida" Then
                            tlp.Controls.Remove(dgv)
                        End If
                    Next
                End If
            Next

            Dim paginador_form_requerida As New dgv_paginado(consulta_datatable(consulta), 5, 0)
            paginador_form_requerida.Name = "formacion_requerida"
            paginador_form_requerida.Dock = DockStyle.Fill
            paginador_form_requerida.Location = New Point(1, 1)

            tlp.Controls.Add(paginador_form_requerida, 0, 0) 'se añade a un nuevo tlp para disponer de zona libre al lado
            tlp.SetColumnSpan(paginador_form_requerida, 2)
            id_asignado = MsgBox("Se han añadido " & contador_añadidos & " cursos", , "FORMACION REQUERIDA")
        End If
        Return id_asignado
    End Function
    ''' <summary>
    ''' Soft-deletes the selected required-training rows by stamping f_eliminar and e_eliminar, then
    ''' rebuilds the grid for the process in the combo. The id cell of each row is the
    ''' id_formacion_requerida returned by consulta_formacion_requerida.
    ''' </summary>
    Private Sub quitar_curso_a_formacion_requerida(sender As Button, e As EventArgs)
        Dim permiso As String = "Eliminar curso formacion requerida"
        Dim paneliniciogen As New Panel_Inicio
        _permisos_cptcn = paneliniciogen.recuperar_permisos_cptcn(_auth_id)
        If Not _permisos_cptcn.Contains(permiso) Then
            MsgBox("No tiene acceso a " & permiso)

        Else
            Dim dtg_form_requerida As New DataGridView
            Dim tlp_form_requerida As New TableLayoutPanel
            For Each t As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
                If t.Name = "formacion_requerida" Then
                    tlp_form_requerida = t
                    Exit For
                End If
            Next
            For Each dgv As dgv_paginado In Me.ObtenerControles(Of dgv_paginado)(tlp_form_requerida)
                If dgv.Name = "formacion_requerida" Then
                    For Each c As Control In Me.ObtenerControles(Of DataGridView)(dgv)
                        dtg_form_requerida = c
                        Exit For
                    Next
                End If
            Next
            ' With no selected row, nothing is written and the grid is not rebuilt.
            If dtg_form_requerida.SelectedRows.Count > 0 Then
                For Each selectedRows As Object In dtg_form_requerida.SelectedRows
                    Dim id_eliminar As Integer = CInt(dtg_form_requerida.Rows(selectedRows.Index).Cells("id").Value)
                    ' The f_eliminar IS NULL condition keeps the first deletion stamp of a row
                    ' that is already deleted, so repeating the action changes nothing.
                    ejecutar_update("UPDATE cptcn_formacion_requerida SET f_eliminar = NOW(), e_eliminar = " & _auth_id & " WHERE f_eliminar IS NULL AND id_formacion_requerida = " & id_eliminar & ";")
                Next

                Dim id_proceso_seleccion As Integer

                For Each t As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
                    If t.Name = "encabezado" Then
                        tlp_form_requerida = t
                        For Each c As Control In Me.ObtenerControles(Of ComboBox)(tlp_form_requerida)
                            If c.Name = "cb_proceso" Then
                                Dim cb_proceso As New ComboBox
                                cb_proceso = c
                                id_proceso_seleccion = CInt(cb_proceso.SelectedValue)
                                Exit For
                            End If
                        Next
                        Exit For
                    End If
                Next
                Dim id_asunto As String = consulta_string("SELECT id_asunto FROM cptcn_proceso_seleccion WHERE f_eliminar IS NULL AND id_proceso_seleccion = " & id_proceso_seleccion, "id_asunto")
                Dim consulta As String = consulta_formacion_requerida(id_proceso_seleccion, Val(id_asunto))

                For Each t As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
                    If t.Name = "formacion_requerida" Then
                        tlp_form_requerida = t
                        For Each dgv As dgv_paginado In Me.ObtenerControles(Of dgv_paginado)(tlp_form_requerida)
                            If dgv.Name = "formacion_requerida" Then
                                tlp_form_requerida.Controls.Remove(dgv)
                            End If
                        Next
                    End If
                Next

                Dim paginador_form_requerida As New dgv_paginado(consulta_datatable(consulta), 5, 0)
                paginador_form_requerida.Name = "formacion_requerida"
                paginador_form_requerida.Dock = DockStyle.Fill
                paginador_form_requerida.Location = New Point(1, 1)

                tlp_form_requerida.Controls.Add(paginador_form_requerida, 0, 0) 'se añade a un nuevo tlp para disponer de zona libre al lado
                tlp_form_requerida.SetColumnSpan(paginador_form_requerida, 2)
                MsgBox("Se han eliminado " & dtg_form_requerida.SelectedRows.Count & " cursos", , "FORMACION REQUERIDA")
            Else
                MsgBox("Seleccione al menos un curso para eliminar, proceso cancelado", , "FORMACION REQUERIDA")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Links the courses selected in the all-courses grid to the single selected configuration,
    ''' skipping courses that are already actively linked. It then reloads both configuration grids
    ''' through desglosar_configuracion_generica, so total_cursos and the breakdown show the change.
    ''' </summary>
    Public Sub anadir_curso_a_configuracion_generica(sender As Button, e As EventArgs)
        Dim permiso As String = "Desglose configuracion generica"
        Dim paneliniciogen As New Panel_Inicio
        _permisos_cptcn = paneliniciogen.recuperar_permisos_cptcn(_auth_id)

        If Not _permisos_cptcn.Contains(permiso) Then
            MsgBox("No tiene acceso a " & permiso)
        Else

            Dim dtg_configuracion As New DataGridView
            Dim dtg_conf_genericas As New DataGridView
            Dim tlp_conf_generica As New TableLayoutPanel

            For Each t As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
                If t.Name = "ver_conf_generica" Then
                    tlp_conf_generica = t
                    Exit For
                End If
            Next
            For Each dgv As dgv_paginado In Me.ObtenerControles(Of dgv_paginado)(tlp_conf_generica)
                If dgv.Name = "cursos" Then
                    For Each c As Control In Me.ObtenerControles(Of DataGridView)(dgv)
                        dtg_configuracion = c
                    Next
                ElseIf dgv.Name = "configuracion_generica" Then
                    For Each c As Control In Me.ObtenerControles(Of DataGridView)(dgv)
                        dtg_conf_genericas = c
                    Next
                End If

            Next

            ' The configuration id comes from the grid's CurrentRow. A selection count other than
            ' exactly one cancels the action without writing anything.
            If dtg_conf_genericas.SelectedRows.Count = 1 Then
                Dim contador_añadidos As Integer = 0
                Dim id_configuracion_generica As Integer = dtg_conf_genericas.Rows(dtg_conf_genericas.CurrentRow.Index).Cells("id").Value
                For Each selectedRows As Object In dtg_configuracion.SelectedRows
                    Dim id_curso As Integer = dtg_configuracion.Rows(selectedRows.Index).Cells("id_curso").Value
                    Dim existe_conf_generica_cursos As Boolean = False
                    ' Only active links count here. A course whose link was soft-deleted earlier
                    ' therefore gets a new link row instead of having the old one restored.
                    existe_conf_generica_cursos = ejecutar_select_existe("SELECT id_formacion_configuracion_generica_curso FROM cptcn_formacion_configuracion_generica_cursos WHERE f_eliminar IS NULL AND id_formacion_configuracion_generica = " & id_configuracion_generica & " AND id_curso = " & id_curso & ";")
                    If Not existe_conf_generica_cursos Then
                        ejecutar_insert("INSERT INTO cptcn_formacion_configuracion_generica_cursos (id_formacion_configuracion_generica, id_curso, e_crear, f_crear) VALUES (" & id_configuracion_generica & ", " & id_curso & ", " & _auth_id & ", NOW())", "cptcn_formacion_configuracion_generica_cursos")
                        contador_añadidos += 1
                    End If
                Next
                desglosar_configuracion_generica(dtg_conf_genericas, dtg_conf_genericas.CurrentRow.Index)
                MsgBox("Se han añadido " & contador_añadidos & " cursos", , "CONFIGURACIÓN GENERICA")
            Else
                MsgBox("Solo se puede añadir cursos a una congiguración generica, proceso cancelado", , "CONFIGURACIÓN GENERICA")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Soft-deletes every active link between the selected configuration and each selected
    ''' breakdown course. The UPDATE matches by configuration and course, so all active links for
    ''' the same pair are stamped at once.
    ''' </summary>
    Private Sub quitar_curso_a_configuracion_generica(sender As Button, e As EventArgs)
        Dim permiso As String = "Desglose configuracion generica"
        Dim paneliniciogen As New Panel_Inicio
        _permisos_cptcn = paneliniciogen.recuperar_permisos_cptcn(_auth_id)

        If Not _permisos_cptcn.Contains(permiso) Then
            MsgBox("No tiene acceso a " & permiso)
        Else
            Dim dtg_configuracion As New DataGridView
            Dim dtg_conf_genericas As New DataGridView
            Dim tlp_conf_generica As New TableLayoutPanel

            For Each t As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
                If t.Name = "ver_conf_generica" Then
                    tlp_conf_generica = t
                    Exit For
                End If
            Next
            For Each dgv As dgv_paginado In Me.ObtenerControles(Of dgv_paginado)(tlp_conf_generica)
                If dgv.Name = "desglose_configuracion_generica" Then
                    For Each c As Control In Me.ObtenerControles(Of DataGridView)(dgv)
                        dtg_configuracion = c
                    Next
                ElseIf dgv.Name = "configuracion_generica" Then
                    For Each c As Control In Me.ObtenerControles(Of DataGridView)(dgv)
                        dtg_conf_genericas = c
                    Next
                End If

            Next

            ' The configuration is the single selected row of the configuration grid, and the
            ' courses are the rows selected in the breakdown grid.
            If dtg_conf_genericas.SelectedRows.Count = 1 Then
                Dim id_configuracion_generica As Integer = dtg_conf_genericas.Rows(dtg_conf_genericas.CurrentRow.Index).Cells("id").Value
                For Each selectedRows As Object In dtg_configuracion.SelectedRows
                    Dim id_curso As Integer = dtg_configuracion.Rows(selectedRows.Index).Cells("id_curso").Value
                    ejecutar_update("UPDATE cptcn_formacion_configuracion_generica_cursos SET f_eliminar = NOW(), e_eliminar = " & _auth_id & " WHERE f_eliminar IS NULL AND id_formacion_configuracion_generica = " & id_configuracion_generica & " AND id_curso = " & id_curso & ";")
                Next
                desglosar_configuracion_generica(dtg_conf_genericas, dtg_conf_genericas.CurrentRow.Index)
                MsgBox("Se han eliminado " & dtg_configuracion.SelectedRows.Count & " cursos", , "CONFIGURACIÓN GENERICA")
            Else
                MsgBox("Solo se puede eliminar cursos a una congiguración generica, proceso cancelado", , "CONFIGURACIÓN GENERICA")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Creates a configuration from a name typed into an InputBox, whose default text is the
    ''' clicked button's text. bt_mas has empty text, so a cancelled dialog, an empty entry and the
    ''' untouched default are all caught by the same test below.
    ''' </summary>
    Public Sub anadir_configuracion_generica(sender As Button, e As EventArgs)
        Dim permiso As String = "Gestionar configuraciones genericas"
        Dim paneliniciogen As New Panel_Inicio
        _permisos_cptcn = paneliniciogen.recuperar_permisos_cptcn(_auth_id)

        If Not _permisos_cptcn.Contains(permiso) Then
            MsgBox("No tiene acceso a " & permiso)
        Else
            'Se presenta una ventana para introducir el nombre de la NUEVA Configuracion Generica
            Dim dialog_res As New Button
            dialog_res = sender
            Dim nombre_nueva_conf_gener As String = ""
            ' InputBox returns an empty string when cancelled. The -1, -1 coordinates leave the
            ' dialog at its default position.
            nombre_nueva_conf_gener = InputBox("Introduce un nombre para nueva configuración generica", "CONFIGURACIÓN GENERICA", dialog_res.Text, -1, -1)

            'Se comprueba si existe ya una formanción generica con ese mismo nombre en la tabla de configuraciones genericas

            Dim existe As Boolean = False
            Dim configuracion_gen As New DataTable
            ' The duplicate check has no f_eliminar or visible filter, so a name already used by a
            ' deleted or hidden configuration is refused too. escapar_texto_sql is applied to the
            ' name both here and in the INSERT.
            configuracion_gen = consulta_datatable("SELECT cod_formacion_configuracion_generica FROM cptcn_formacion_configuracion_generica WHERE cod_formacion_configuracion_generica = '" & escapar_texto_sql(nombre_nueva_conf_gener) & "';")
            If configuracion_gen.Rows.Count > 0 Then
                existe = True
            End If
            'Si existe ya el nombre o no hay nombre y el botón ha sido aceptado con " " la respuesta, se muestra error, en caso contrario se crea la nueva configuración genérica y se actualiza el datagrid
            If nombre_nueva_conf_gener = "" Or nombre_nueva_conf_gener = dialog_res.Text Then
                MsgBox("El nombre introducido no es valido, proceso cancelado", , "CONFIGURACIÓN GENERICA")
            Else
                If existe = False Then


                    ' The INSERT sets only the name and creator. Whether the new row passes
                    ' consulta_conf_generica's visible = '1' filter, and so appears in the
                    ' refreshed grid, depends on the table's default for visible.
                    Dim id_insert_conf_generica As Integer = ejecutar_insert("INSERT INTO cptcn_formacion_configuracion_generica (cod_formacion_configuracion_generica, e_crear, f_crear) VALUES ('" & escapar_texto_sql(nombre_nueva_conf_gener) & "', " & _auth_id & ", NOW())", "")

                    Dim consulta As String = consulta_conf_generica()

                    Dim tlp_conf_generica As New TableLayoutPanel
                    ' Only the configuration paginator is rebuilt here; the breakdown grid keeps
                    ' showing whatever configuration it showed before.
                    For Each t As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
                        If t.Name = "ver_conf_generica" Then
                            tlp_conf_generica = t
                            For Each p As dgv_paginado In Me.ObtenerControles(Of dgv_paginado)(tlp_conf_generica)
                                If p.Name = "configuracion_generica" Then
                                    tlp_conf_generica.Controls.Remove(p)
                                End If
                            Next
                        End If
                    Next

                    Dim paginador_conf_generica As New dgv_paginado(consulta_datatable(consulta), 5, 0)
                    paginador_conf_generica.Name = "configuracion_generica"
                    paginador_conf_generica.Dock = DockStyle.Fill
                    paginador_conf_generica.Location = New Point(0, 1)

                    tlp_conf_generica.Controls.Add(paginador_conf_generica, 1, 0)
                    tlp_conf_generica.SetColumnSpan(paginador_conf_generica, 1)
                    tlp_conf_generica.SetRowSpan(paginador_conf_generica, 2)

                    Dim dtg_conf_generica As DataGridView
                    dtg_conf_generica = seleccionar_datagrid_en_dgv_paginado(paginador_conf_generica)
                    formato_dtg(1, dtg_conf_generica)

                    MsgBox("Se ha creado la nueva configuración generica " & nombre_nueva_conf_gener, , "CONFIGURACIÓN GENERICA")
                Else
                    MsgBox("El nombre introducido ya existe, proceso cancelado", , "CONFIGURACIÓN GENERICA")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Doubles backslashes and single quotes so the text can sit inside a single-quoted MySQL
    ''' literal: it's becomes it''s, and a\b becomes a\\b.
    ''' </summary>
    Private Function escapar_texto_sql(ByVal texto As String) As String
        Return Replace(Replace(texto, "\", "\\"), "'", "''")
    End Function
    ''' <summary>
    ''' Double-click handler attached by formato_dtg. RowIndex is -1 on the column header, which has
    ''' no configuration to open.
    ''' </summary>
    Public Sub dobleclick_configuracion_generica(sender As DataGridView, e As DataGridViewCellEventArgs)
        If e.RowIndex < 0 Then Exit Sub
        Dim dtg_conf_gener As New DataGridView
        dtg_conf_gener = sender
        desglosar_configuracion_generica(dtg_conf_gener, e.RowIndex)
    End Sub
    ''' <summary>
    ''' Shows the breakdown of the configuration at row indice, reading its id and name from that
    ''' row first. Both paginators in ver_conf_generica are removed and rebuilt from fresh queries.
    ''' The configuration grid goes back at (1,0) and the breakdown at (2,0), each spanning two rows
    ''' as in anadir_tlp_formacion_ver_configuracion_generica. The breakdown toolbar's title is then
    ''' set to the name. Always returns 1.
    ''' </summary>
    Public Function desglosar_configuracion_generica(ByVal dgv As DataGridView, ByVal indice As Integer) As Integer
        dgv.Rows(indice).Selected = True
        Dim id_configuracion_generica As Integer = dgv.Rows(indice).Cells("id").Value
        Dim nombre_configuracion_generica As String = dgv.Rows(indice).Cells("nombre").Value

        Dim tlp_conf_generica As New TableLayoutPanel
        ' Each removal loop runs over a list that ObtenerControles built before any removal, so
        ' taking controls out of the panel does not disturb the iteration.
        For Each t As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
            If t.Name = "ver_conf_generica" Then
                tlp_conf_generica = t
                For Each p As dgv_paginado In Me.ObtenerControles(Of dgv_paginado)(tlp_conf_generica)
                    If p.Name = "desglose_configuracion_generica" Then
                        tlp_conf_generica.Controls.Remove(p)
                    End If
                Next
                'Si ya existe el controlador dtg con estado "configuracion_generica" se elimina
                For Each p As dgv_paginado In Me.ObtenerControles(Of dgv_paginado)(tlp_conf_generica)
                    If p.Name = "configuracion_generica" Then
                        tlp_conf_generica.Controls.Remove(p)
                    End If
                Next
            End If
        Next


        'Se carga el dtg izquieda con as configuraciones genericas
        Dim consulta As String = consulta_conf_generica()

        Dim paginador_conf_generica As New dgv_paginado(consulta_datatable(consulta), 5, 0)
        paginador_conf_generica.Name = "configuracion_generica"
        paginador_conf_generica.Dock = DockStyle.Fill
        paginador_conf_generica.Location = New Point(0, 1)

        tlp_conf_generica.Controls.Add(paginador_conf_generica, 1, 0)
        tlp_conf_generica.SetColumnSpan(paginador_conf_generica, 1)
        tlp_conf_generica.SetRowSpan(paginador_conf_generica, 2)

        Dim dtg_conf_generica As DataGridView
        dtg_conf_generica = seleccionar_datagrid_en_dgv_paginado(paginador_conf_generica)
        formato_dtg(1, dtg_conf_generica)
        ' The chosen configuration is selected again in the new grid, since adding and removing
        ' courses read the configuration from its selected row.
        For Each fila As DataGridViewRow In dtg_conf_generica.Rows
            ' The Object in the cell is compared with the Integer through late binding. If the
            ' configuration is not among the reloaded rows, nothing is selected.
            If fila.Cells("id").Value = id_configuracion_generica Then
                dtg_conf_generica.CurrentCell = fila.Cells(0)
                fila.Selected = True
            End If
        Next

        'Se carga el dtg derecho con las lineas dependientes todos los cursos que dependen de la conf_generica seleccinada
        Dim consulta2 As String = consulta_desglose_conf_generica(id_configuracion_generica)
        Dim paginador_desglose_config_generica As New dgv_paginado(consulta_datatable(consulta2), 5, 0)
        paginador_desglose_config_generica.Name = "desglose_configuracion_generica"
        paginador_desglose_config_generica.Dock = DockStyle.Fill
        paginador_desglose_config_generica.Location = New Point(1, 1)

        tlp_conf_generica.Controls.Add(paginador_desglose_config_generica, 2, 0)
        tlp_conf_generica.SetRowSpan(paginador_desglose_config_generica, 2)

        ' Each of the three toolbars has a button named bt_titulo, so the panel name is what picks
        ' the breakdown toolbar's title.
        For Each t As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
            If t.Name = "tlp_botonera_desglose_conf_generica" Then
                tlp_conf_generica = t
                For Each b As Button In Me.ObtenerControles(Of Button)(tlp_conf_generica)
                    If b.Name = "bt_titulo" Then
                        Dim boton As New Button
                        boton = b
                        boton.Text = "Desglose Configuración Generica " & nombre_configuracion_generica
                    End If
                Next
            End If
        Next
        Return 1
    End Function
    Public Sub Click_cursos_requeridos_en_proceso_seleccion(sender As DataGridView, e As DataGridViewCellEventArgs)

    End Sub
    ''' <summary>
    ''' Runs when the process combo's selection changes. It removes the old required-training grid,
    ''' queries the summary for the new process and adds the new grid at (0,0) with a span of 2. It
    ''' then writes the combo's text into the toolbar title. When the permission is missing, the old
    ''' grid and title stay.
    ''' </summary>
    Public Sub selectedindexchange_combo_proceso_seleccion(sender As ComboBox, e As EventArgs)
        Dim permiso As String = "Ver procesos de seleccion"
        Dim paneliniciogen As New Panel_Inicio
        _permisos_cptcn = paneliniciogen.recuperar_permisos_cptcn(_auth_id)
        If Not _permisos_cptcn.Contains(permiso) Then
            MsgBox("No tiene acceso a " & permiso)
        Else
            Dim cb_proceso_seleccion_ As New ComboBox
            cb_proceso_seleccion_ = sender
            ' CInt(Nothing) gives 0 when no process is selected, and process 0 matches no row in
            ' consulta_string, whose "" Val turns into id_asunto 0, so the grid comes out empty.
            Dim id_proceso_seleccion As Integer = CInt(cb_proceso_seleccion_.SelectedValue)
            Dim nuevo_tlp As New TableLayoutPanel
            For Each t As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
                If t.Name = "formacion_requerida" Then
                    nuevo_tlp = t
                    For Each p As dgv_paginado In Me.ObtenerControles(Of dgv_paginado)(nuevo_tlp)
                        If p.Name = "formacion_requerida" Then
                            nuevo_tlp.Controls.Remove(p)
                        End If
                    Next
                End If
            Next
            Dim id_asunto As String = consulta_string("SELECT id_asunto FROM cptcn_proceso_seleccion WHERE f_eliminar IS NULL AND id_proceso_seleccion = " & id_proceso_seleccion, "id_asunto")
            Dim consulta As String = consulta_formacion_requerida(id_proceso_seleccion, Val(id_asunto))

            Dim paginador_form_requerida As New dgv_paginado(consulta_datatable(consulta), 5, 0)
            paginador_form_requerida.Name = "formacion_requerida"
            paginador_form_requerida.Dock = DockStyle.Fill
            paginador_form_requerida.Location = New Point(1, 1)

            nuevo_tlp.Controls.Add(paginador_form_requerida, 0, 0) 'se añade a un nuevo tlp para disponer de zona libre al lado
            nuevo_tlp.SetColumnSpan(paginador_form_requerida, 2)


            'Cambiar titulo en boton titulo de formacion requerida en proceso
            For Each t As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
                If t.Name = "tlp_botonera_formacion_requerida" Then
                    nuevo_tlp = t
                    For Each p As Button In Me.ObtenerControles(Of Button)(nuevo_tlp)
                        If p.Name = "bt_titulo" Then
                            Dim boton As New Button
                            boton = p
                            boton.Text = "Formación Requerida en Proceso " & cb_proceso_seleccion_.Text
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens Configuracion_generica_cursos for the current row of one of two grids, chosen by the
    ''' clicked button's Tag: 1 for the required-training grid and 2 for the configuration grid.
    ''' email_confirmar holds that Tag value; any other value leaves both search names empty.
    ''' </summary>
    Public Sub abrir_gestionar_configuraciones_genericas(sender As Button, e As EventArgs)
        Dim permiso As String = "Gestionar aplica a"
        Dim paneliniciogen As New Panel_Inicio
        _permisos_cptcn = paneliniciogen.recuperar_permisos_cptcn(_auth_id)

        If Not _permisos_cptcn.Contains(permiso) Then
            MsgBox("No tiene acceso a " & permiso)
        Else

            Dim boton As New Button
            boton = sender
            Dim email_confirmar As Integer = boton.Tag

            Dim conf_boton As String = ""
            Dim dtg_sobre_que As String = ""
            Dim id_campo = "id"
            Dim id_proceso_seleccion As Integer

            If email_confirmar = 1 Then
                conf_boton = "formacion_requerida"
                dtg_sobre_que = "formacion_requerida"
            ElseIf email_confirmar = 2 Then
                conf_boton = "ver_conf_generica"
                dtg_sobre_que = "configuracion_generica"
            End If

            Dim dtg_conf_generica As New DataGridView
            Dim tlp_conf_generica As New TableLayoutPanel
            For Each t As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
                If t.Name = conf_boton Then
                    tlp_conf_generica = t
                    Exit For
                End If
            Next

            For Each p As dgv_paginado In Me.ObtenerControles(Of dgv_paginado)(tlp_conf_generica)
                If p.Name = dtg_sobre_que Then
                    For Each c As Control In Me.ObtenerControles(Of DataGridView)(p)
                        dtg_conf_generica = c
                    Next
                End If
            Next

            ' An empty grid stops here, with a message naming which list is empty.
            If dtg_conf_generica.Rows.Count = 0 Then
                If email_confirmar = 1 Then
                    MsgBox("No hay curso para aplicar a categorias o roles")
                ElseIf email_confirmar = 2 Then
                    MsgBox("No hay configuración genérica para aplicar a categorias o roles")
                End If
            Else
                ' Both target grids expose an id column, so the same field name serves for either
                ' Tag.
                Dim id As Integer = CInt(dtg_conf_generica.Rows(dtg_conf_generica.CurrentRow.Index).Cells(id_campo).Value)

                For Each t As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
                    If t.Name = "encabezado" Then
                        tlp_conf_generica = t
                        For Each c As Control In Me.ObtenerControles(Of ComboBox)(tlp_conf_generica)
                            If c.Name = "cb_proceso" Then
                                Dim combo As New ComboBox
                                combo = c
                                ' There is no Exit For here, so the last cb_proceso found supplies
                                ' the value, and CInt gives 0 when nothing is selected.
                                id_proceso_seleccion = CInt(combo.SelectedValue)
                            End If
                        Next
                    End If
                Next
                Dim gestor_aplica_a As New Configuracion_generica_cursos
                gestor_aplica_a.nombre = 0
                gestor_aplica_a._auth_id = _auth_id
                gestor_aplica_a.id_asunto_ = id_asunto_
                gestor_aplica_a.id_cliente_ = id_cliente_
                gestor_aplica_a.aplica = email_confirmar
                gestor_aplica_a.id_proceso_seleccion = id_proceso_seleccion
                ' Ids of 0 or less are passed as -1.
                gestor_aplica_a.id_aplica = IIf(id > 0, id, -1)
                ' The child form gets this form in formllamador and is shown modeless, so this
                ' form stays usable while the child is open.
                gestor_aplica_a.formllamador = Me
                gestor_aplica_a.Show()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens Asignar_roles for the process chosen in the header combo, passing 0 as the process id
    ''' when nothing is selected.
    ''' </summary>
    Public Sub abrir_asignar_rol(sender As Button, e As EventArgs)
        Dim permiso As String = "Asignar_rol"
        Dim paneliniciogen As New Panel_Inicio
        _permisos_cptcn = paneliniciogen.recuperar_permisos_cptcn(_auth_id)

        If Not _permisos_cptcn.Contains(permiso) Then
            MsgBox("No tiene acceso a " & permiso)
        Else
            Dim boton As New Button
            boton = sender

            Dim nuevo_tlp As New TableLayoutPanel
            Dim id_proceso_seleccion As Integer
            For Each t As TableLayoutPanel In Me.ObtenerControles(Of TableLayoutPanel)(Me.tlp_formacion)
                If t.Name = "encabezado" Then
                    nuevo_tlp = t
                    For Each c As Control In Me.ObtenerControles(Of ComboBox)(nuevo_tlp)
                        If c.Name = "cb_proceso" Then
                            Dim cb As New ComboBox
                            cb = c
                            id_proceso_seleccion = CInt(cb.SelectedValue)
                            Exit For
                        End If
                    Next

                End If
            Next
            Dim asignar_roles As New Asignar_roles
            asignar_roles.nombre = 0
            asignar_roles._auth_id = _auth_id
            asignar_roles.id_asunto_ = id_asunto_
            asignar_roles.id_cliente_ = id_cliente_
            asignar_roles.id_proceso_seleccion = id_proceso_seleccion
            asignar_roles.formllamador = Me
            asignar_roles.Show()
        End If
    End Sub

    ''' <summary>
    ''' Control factory used by every builder. The code number picks a ComboBox (1), TextBox (2),
    ''' DateTimePicker (3), Label (4), Button (5), CheckBox (6) or ToolStrip (7), docked to fill its
    ''' cell; any other code returns Nothing. The result is typed Object, so callers rely on
    ''' implicit conversion when assigning it to typed variables. Integers passed as tag arrive as
    ''' text.
    ''' </summary>
    Private Function nuevo_objeto(ByVal id_cuadro_herramienta As Integer, ByVal nombre As String, ByVal texto As String, ByVal tag As String) As Object
        Dim objeto = Nothing
        If id_cuadro_herramienta = 1 Then
            Dim combo As New ComboBox
            combo.Name = nombre
            combo.Dock = DockStyle.Fill
            combo.Margin = New Padding(1)
            combo.DropDownStyle = ComboBoxStyle.DropDown
            combo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            combo.AutoCompleteSource = AutoCompleteSource.ListItems
            combo.SelectedText = 0 'No se puede se lecciona un elemento que no especificara por AUTOcomplete
            combo.Tag = tag
            objeto = combo
        ElseIf id_cuadro_herramienta = 2 Then
            Dim cuadro_texto As New TextBox
            cuadro_texto.Name = nombre
            cuadro_texto.Text = texto
            cuadro_texto.TextAlign = HorizontalAlignment.Center
            cuadro_texto.Dock = DockStyle.Fill
            cuadro_texto.Margin = New Padding(1)
            cuadro_texto.Multiline = False
            cuadro_texto.Tag = tag
            objeto = cuadro_texto
        ElseIf id_cuadro_herramienta = 3 Then
            Dim selector_fecha As New DateTimePicker
            selector_fecha.Name = nombre
            selector_fecha.Format = DateTimePickerFormat.Short
            selector_fecha.Dock = DockStyle.Fill
            selector_fecha.Tag = tag
            objeto = selector_fecha
        ElseIf id_cuadro_herramienta = 4 Then
            Dim etiqueta As New Label
            etiqueta.Name = nombre
            etiqueta.Text = texto
            etiqueta.Dock = DockStyle.Fill
            etiqueta.Margin = New Padding(1)
            etiqueta.TextAlign = ContentAlignment.MiddleCenter
            etiqueta.Tag = tag
            objeto = etiqueta
        ElseIf id_cuadro_herramienta = 5 Then
            Dim boton As New Button
            boton.Name = nombre
            boton.Text = texto
            boton.Tag = tag
            boton.Dock = DockStyle.Fill
            boton.Margin = New Padding(1)
            boton.FlatStyle = FlatStyle.Flat
            boton.FlatAppearance.MouseOverBackColor = Color.PaleGreen
            boton.FlatAppearance.BorderSize = 1
            boton.FlatAppearance.BorderColor = Color.DarkGray
            boton.BackColor = Color.Transparent
            boton.TextAlign = ContentAlignment.MiddleCenter
            objeto = boton
        ElseIf id_cuadro_herramienta = 6 Then
            Dim casilla_verificacion As New Windows.Forms.CheckBox
            casilla_verificacion.Name = nombre
            casilla_verificacion.Text = texto
            casilla_verificacion.Dock = DockStyle.Fill
            casilla_verificacion.Margin = New Padding(1)
            casilla_verificacion.TextAlign = ContentAlignment.MiddleCenter
            casilla_verificacion.Tag = tag
            casilla_verificacion.Checked = False
            objeto = casilla_verificacion
        ElseIf id_cuadro_herramienta = 7 Then
            Dim barra_herr = New ToolStrip
            barra_herr.Name = nombre
            barra_herr.Dock = DockStyle.Fill
            barra_herr.Margin = New Padding(1)
            barra_herr.Tag = tag
            objeto = barra_herr
        End If
        Return objeto
    End Function
    ''' <summary>
    ''' Fills a combo from a query that must return nombre and codigo columns. nombre is displayed,
    ''' and codigo becomes SelectedValue, which the handlers turn into the process id with CInt.
    ''' ResetText then clears the text shown after binding.
    ''' </summary>
    Public Sub cargar_combobox(cb As ComboBox, consulta As String)
        Dim tabla_temporal As New DataTable
        tabla_temporal = consulta_datatable(consulta)
        cb.DataSource = tabla_temporal
        cb.DisplayMember = "nombre"
        cb.ValueMember = "codigo"
        cb.ResetText()
        cb.SelectedText = 0

    End Sub

    ''' <summary>
    ''' Like the other helpers below, this opens its own Conexion and closes it before returning, so
    ''' no connection is held between calls. con.ultimo_id(tabla) is read on the same connection
    ''' that ran the insert, before it is closed.
    ''' </summary>
    Public Function ejecutar_insert(ByVal sql As String, ByVal tabla As String) As Integer
        Dim id_insertado As Integer
        Dim con As New Conexion
        If con.isOpen = False Then
            con.abrirConexion()
        End If
        con.manipuladorDatos(sql)
        id_insertado = con.ultimo_id(tabla)
        con.cerrarConexion()
        Return id_insertado
    End Function
    ''' <summary>
    ''' Runs any non-query statement. The result is 1 whenever no exception escapes.
    ''' </summary>
    Public Function ejecutar_update(ByVal sql As String) As Integer 'Este procedimiento puede usarse para cualquier acción sql ejecutada mediante manipulador de datos. Especialmente para hacer update o increment. Devuelve 1 si todo OK o error si no.
        Dim con As New Conexion
        If con.isOpen = False Then
            con.abrirConexion()
        End If
        con.manipuladorDatos(sql)
        con.cerrarConexion()
        Return 1
    End Function
    ''' <summary>
    ''' Fills a DataTable from one command on a fresh connection, and the Finally closes it even
    ''' when Fill throws. Because the connection is opened per call, the temporary tables and @
    ''' variables of a script such as consulta_formacion_requerida exist only during this Fill.
    ''' </summary>
    Public Function consulta_datatable(ByVal sql As String) As DataTable
        Dim tabla As New DataTable
        'Definimos el objeto de conexion
        Dim conex As New Conexion
        If conex.isOpen = False Then
            conex.abrirConexion()
        End If
        'Creamos el objeto DataAdapter y le pasamos los dos parámetros necesarios
        Dim data As New MySqlConnector.MySqlDataAdapter(sql, conex.conexion)
        'Finalmente con el método Fill del DataAdapter llenamos el DataTable
        Try
            data.Fill(tabla)
        Finally
            conex.cerrarConexion()
        End Try
        Return tabla
    End Function
    ''' <summary>
    ''' Returns the field from the last row read, or Nothing when the query returns no rows.
    ''' </summary>
    Public Function ejecutar_select(ByVal sql As String, ByVal campo As String) As String
        Dim campo_select As String = Nothing
        Dim con As New Conexion
        If con.isOpen = False Then
            con.abrirConexion()
        End If
        Dim data As MySqlConnector.MySqlDataAdapter = New MySqlConnector.MySqlDataAdapter(sql, con.conexion)
        Dim reader As MySqlConnector.MySqlDataReader = con.consulta(sql)
        If Not reader.HasRows Then
            reader.Close()
        Else

            Do While reader.Read()
                campo_select = reader(campo)
            Loop
            reader.Close()


        End If
        con.cerrarConexion()
        Return campo_select
    End Function
    ''' <summary>
    ''' True as soon as the query returns at least one row; the loop only drains the reader.
    ''' </summary>
    Public Function ejecutar_select_existe(ByVal sql As String) As Boolean
        Dim existe As Boolean = False
        Dim con As New Conexion
        If con.isOpen = False Then
            con.abrirConexion()
        End If
        Dim data As MySqlConnector.MySqlDataAdapter = New MySqlConnector.MySqlDataAdapter(sql, con.conexion)
        Dim reader As MySqlConnector.MySqlDataReader = con.consulta(sql)
        If Not reader.HasRows Then
            reader.Close()
        Else

            Do While reader.Read()
                existe = True
            Loop
            reader.Close()

        End If
        con.cerrarConexion()
        Return existe
    End Function

    ''' <summary>
    ''' Depth-first search that returns every descendant of type T, each parent before its own
    ''' descendants, including matches nested inside other matches. The result is a new list, so
    ''' callers can remove controls from the tree while looping over it.
    ''' </summary>
    Public Function ObtenerControles(Of T As Control)(ByVal contenedor As Control) As List(Of T)
        Dim controles As New List(Of T)
        For Each c As Control In contenedor.Controls
            If TypeOf c Is T Then
                controles.Add(CType(c, T))
            End If
            controles.AddRange(ObtenerControles(Of T)(c))
        Next

        Return controles
    End Function
    ''' <summary>
    ''' Attaches per-grid behaviour by code. Only code 1 is handled, and it adds the configuration
    ''' double-click. Each call adds the handler again, so calling it twice on one grid runs the
    ''' handler twice.
    ''' </summary>
    Public Sub formato_dtg(ByVal id_ As Integer, ByVal dtg As DataGridView)
        Dim id_dtg As Integer = id_
        Select Case id_dtg
            Case 1
                AddHandler dtg.CellDoubleClick, AddressOf dobleclick_configuracion_generica
        End Select
    End Sub
    ''' <summary>
    ''' Returns the last TabControl named TCInicio found in the splitter's Panel2, or a new empty
    ''' TabControl when there is none.
    ''' </summary>
    Public Function seleccionar_tcinicio(ByVal spc As SplitContainer) As TabControl
        Dim tbc As New TabControl
        For Each t_ As TabControl In Me.ObtenerControles(Of TabControl)(spc.Panel2)
            If t_.Name = "TCInicio" Then
                tbc = t_
            End If
        Next
        Return tbc
    End Function
    ''' <summary>
    ''' Returns the page whose TabIndex equals the control's SelectedIndex, or a new empty TabPage
    ''' if no page matches.
    ''' </summary>
    Public Function seleccionar_tabpage_activo(ByVal tbc As TabControl) As TabPage
        Dim tp As New TabPage
        For Each t As TabPage In tbc.TabPages
            If t.TabIndex = tbc.SelectedIndex Then
                tp = t
            End If
        Next
        Return tp
    End Function
    ''' <summary>
    ''' Looks only one level into each TableLayoutPanel directly under the paginator. It returns the
    ''' last DataGridView found there, or a new grid that sits on no form when none is found.
    ''' </summary>
    Public Function seleccionar_datagrid_en_dgv_paginado(ByVal dgv As dgv_paginado) As DataGridView
        Dim dtg As New DataGridView
        For Each c As Control In dgv.Controls
            If TypeOf c Is TableLayoutPanel Then
                Dim tlp As TableLayoutPanel = CType(c, TableLayoutPanel)
                For Each t_c As Control In tlp.Controls
                    If TypeOf t_c Is DataGridView Then
                        dtg = CType(t_c, DataGridView)
                    End If
                Next
            End If
        Next
        Return dtg
    End Function
    ''' <summary>
    ''' Returns "" when there is no row or the field is NULL. The grid refreshes pass the id_asunto
    ''' read here to Val, which gives 0 for "" (a process without asunto); only
    ''' anadir_tlp_formacion_formacion_requerida passes it to Integer.Parse, which throws on "".
    ''' </summary>
    Public Function consulta_string(ByVal sql As String, ByVal campo As String) As String
        Dim devolver As String = ""
        Dim con As New Conexion
        If con.isOpen = False Then
            con.abrirConexion()
        End If
        Dim data As MySqlConnector.MySqlDataAdapter = New MySqlConnector.MySqlDataAdapter(sql, con.conexion)
        Dim reader As MySqlConnector.MySqlDataReader = con.consulta(sql)
        If Not reader.HasRows Then
            reader.Close()
        Else
            ' With several rows, the last non-NULL value read is the one returned.
            While reader.Read()
                If Not IsDBNull(reader(campo)) Then
                    devolver = reader(campo)
                End If
            End While
            reader.Close()

        End If
        con.cerrarConexion()
        Return devolver
    End Function


End Class
