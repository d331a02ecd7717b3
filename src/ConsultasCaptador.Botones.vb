' Builds SQL fragments and queries for the high and low requests and the call-back notices, and
' handles the buttons and grids of the course configurator. The two tipos_ficheros functions read
' the same filter and emit matching column names: one produces GROUP_CONCAT aliases and the other
' selects those aliases through b. convertir_texto_imagen renders button captions as bitmaps,
' which Button1_MouseWheel uses while it cycles a button through a list of values.
' Button1_MouseWheel keeps its position in the class-level orden index, so every button handled by
' it shares one cursor. The grid handlers colour rows in alternate stripes and pass a clicked
' course to rrellenar_datos_curso.
Imports DataGridViewAutoFilter
Imports MySqlConnector
Imports Renci.SshNet
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Partial Public Class ConsultasCaptador

    ''' <summary>
    ''' Single ToolTip shared by every button, created on first use by button_tooltip.
    ''' </summary>
    Private tootip_botones As ToolTip

    ''' <summary>
    ''' Devuelve el select de tipo de fichero para solicitudes de altas y bajas
    ''' </summary>
    ''' <param name="alta_baja">Valor: A (alta) - B (baja)</param>
    Public Function select_documentos_visibles_altas_bajas(alta_baja As String, id_submodulo As Integer) As String

        ' An alta_baja value of "A" filters on visible_altas and "B" filters on visible_bajas.
        Dim campo_alta_baja As String = ""

        If alta_baja = "A" Then
            campo_alta_baja = " visible_altas "
        ElseIf alta_baja = "B" Then
            campo_alta_baja = " visible_bajas "
        End If

        Dim dt_tipos_ficheros As New DataTable

        dt_tipos_ficheros = consulta_datatable("SELECT * FROM tipos_ficheros WHERE " & campo_alta_baja & " = 1 AND id_submodulo = " & id_submodulo)

        ' Each column is prepended, so the result lists the rows in reverse order, each with a
        ' leading comma. For example, rows dni then nomina give ", b.`nomina`, b.`dni`", ready to
        ' append after an existing select list.
        Dim sql As String = ""

        For Each dr As Object In dt_tipos_ficheros.Rows

            sql = ", b.`" & dr("tipo_fichero") & "`" & sql

        Next

        Return sql
    End Function

    ''' <summary>
    ''' Devuelve el group_concat de tipo de fichero para solicitudes de altas y bajas
    ''' </summary>
    ''' <param name="alta_baja">Valor: A (alta) - B (baja)</param>
    Public Function group_concat_documentos_visibles_altas_bajas(alta_baja As String, id_submodulo As Integer) As String

        ' Uses the same filter as select_documentos_visibles_altas_bajas, so its aliases match the
        ' b.`tipo_fichero` names that function selects.
        Dim campo_alta_baja As String = ""

        If alta_baja = "A" Then
            campo_alta_baja = " visible_altas "
        ElseIf alta_baja = "B" Then
            campo_alta_baja = " visible_bajas "
        End If

        Dim dt_tipos_ficheros As New DataTable

        dt_tipos_ficheros = consulta_datatable("SELECT * FROM tipos_ficheros WHERE " & campo_alta_baja & " = 1 AND id_submodulo = " & id_submodulo)

        Dim sql As String = ""

        For Each dr As Object In dt_tipos_ficheros.Rows

            ' Within each group, rows of other file types contribute '' and the commas
            ' GROUP_CONCAT inserts are removed. For example, the parts '', 'OK' and '' concatenate
            ' to ",OK," and collapse to "OK", leaving one state column per file type.
            sql = ", REPLACE ( GROUP_CONCAT( CASE WHEN a.id_tipo_fichero = '" & dr("id_tipo_fichero") & "' THEN a.estado ELSE '' END ), ',', '' ) AS `" & dr("tipo_fichero") & "`" & sql

        Next

        Return sql
    End Function


    ''' <summary>
    ''' Devuelve el codigo de los estados
    ''' </summary>
    Public Function texto_estado(id_tipodeestado As Integer) As String

        ' Maps a state id to its short code through consulta_string, reading the cod_tipodeestado
        ' column.
        Dim codigo_estado As String = consulta_string("SELECT cod_tipodeestado FROM cptcn_altasbajas_tiposdeestados WHERE id_tipodeestado = " & id_tipodeestado, "cod_tipodeestado")

        Return codigo_estado
    End Function

    ''' <summary>
    ''' Realiza las comprobaciones para saber si el usuario puede modificar la altas/bajas o no
    ''' </summary>
    Public Function modificar_altas_bajas(id_solicitud_altabaja As Integer, _permisos_cptcn As ArrayList) As Boolean

        ' Stays False unless a case below sets it, so any state other than 1 to 5 denies
        ' modification.
        Dim comprobacion As Boolean = False

        'Comprobación del estado de la solicitud de alta

        Dim ultimo_estado As String = consulta_string("SELECT e.id_tipodeestado FROM cptcn_altasbajas_solicitud_estados as e WHERE e.f_eliminar IS NULL AND e.id_solicitud_altabaja = " & id_solicitud_altabaja, "id_tipodeestado")

        'Comprobación de independientes
        Dim _independiente As Boolean = False
        Dim _independiente_text As String = "Gestor Central"

        ' Only an exact "Gestor Central" entry in the permission list grants the wider rights.
        If _permisos_cptcn.Contains(_independiente_text) Then
            _independiente = True
        End If

        ' ultimo_estado is a string compared with numeric cases. State 1 is editable by anyone,
        ' and states 2 to 5 are editable only by a "Gestor Central" user.
        Select Case ultimo_estado
            Case 1
                comprobacion = True

            Case 2, 3, 4, 5
                If _independiente Then
                    comprobacion = True

                End If

        End Select


        Return comprobacion
    End Function


    ''' <summary>
    ''' Runs sql on its own Conexion and returns the distinct values of column campo in first-seen
    ''' order. For example, rows a, b, a give [a, b].
    ''' </summary>
    Public Function consulta_lista_string_campo_definido(sql As String, campo As String) As List(Of String)

        Dim lista As New List(Of String)

        Dim bd_con As New Conexion
        If Not bd_con.isOpen Then bd_con.abrirConexion()

        Dim data As MySqlDataReader = Nothing
        Try
            data = bd_con.consulta(sql)

            While data.Read

                Dim resultado As String = ""

                resultado = data.Item(campo)

                If Not lista.Contains(resultado) Then
                    lista.Add(resultado)
                End If

            End While

        Finally
            ' The Finally block closes the reader and the connection even when the query or a read
            ' throws.
            If data IsNot Nothing Then data.Close()

            bd_con.cerrarConexion()
        End Try

        Return lista
    End Function


    ''' <summary>
    ''' Crea el string para identificar las conversaciones de próximos Qs y Qs recientes
    ''' </summary>
    Public Function string_aviso_proximas_llamadas(periodicidad As String, inicio As String, fin As String) As String

        ' periodicidad arrives as a string and is matched against the numeric cases 1 (daily) and
        ' 7 (weekly).
        Dim sql_periodicidad As String = ""

        Select Case periodicidad

            Case 1 'Aviso diario
                ' The date is compared with datetimes, so only today passes. At 10:00, today's
                ' midnight is after yesterday at 10:00 and before now, while yesterday's midnight
                ' is not after yesterday at 10:00.
                sql_periodicidad = " date(a.volver_a_llamar) > ADDDATE(NOW(), -1) AND date(a.volver_a_llamar) < ADDDATE(NOW(), 0) "

            Case 7 'Aviso semanal
                ' By the same comparison, the weekly window runs from today to seven days ahead
                ' inclusive.
                sql_periodicidad = " date(a.volver_a_llamar) > ADDDATE(NOW(), -1) AND date(a.volver_a_llamar) < ADDDATE(NOW(), 7) "

        End Select

        ' The jr CTE resolves one delegacion and one puesto per employee through IFNULL fallbacks.
        ' Delegacion comes from the JR category, then the home delegacion, then the open
        ' management assignment, then the quotation account of the latest contract. Puesto comes
        ' from the JR category, then the open FR position, then the gestoria trade and category of
        ' the latest contract restricted to company 100 and the last three years, then the
        ' employee's trade. The inner query gathers the characteristics of each conversation,
        ' turning characteristic 14 from dd-mm-yyyy text into a date and taking characteristic 8
        ' as the detail.
        Dim sql As String = "WITH jr AS (WITH d as (SELECT d.id_delegacion, d.delegacion FROM delegaciones as d), 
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
GROUP BY e.cod_empleado ORDER BY e.cod_empleado)
SELECT a.id_conversacion, DATE_FORMAT(a.volver_a_llamar, '%d-%m-%Y') as volver_a_llamar, a.cod_empleado, a.nombre_completo, UCASE(jr.puesto) as categoria, UCASE(jr.delegacion) as delegacion, a.llamado_por,a.fecha_llamada, a.detalle_llamada FROM (SELECT DISTINCT	d.id_conversacion, 
GROUP_CONCAT(DISTINCT CASE WHEN d.id_caracteristica = 14 THEN date(CONCAT(SUBSTR(d.valor, 7, 4), '-', SUBSTR(d.valor, 4, 2), '-', SUBSTR(d.valor, 1, 2))) ELSE NULL END ) AS volver_a_llamar, 
e.nombre_completo, el.nombre_completo as llamado_por, c.cod_empleado, c.f_crear AS fecha_llamada, 
GROUP_CONCAT(DISTINCT CASE WHEN d.id_caracteristica = 8 THEN d.valor ELSE NULL END ) AS detalle_llamada FROM cptcn_datos_caracteristicas_conversacion AS d 
LEFT JOIN cptcn_conversacion AS c ON d.id_conversacion = c.id_conversacion AND c.f_eliminar	IS NULL 
LEFT JOIN empleados AS e ON e.cod_empleado = c.cod_empleado LEFT JOIN empleados AS el ON el.cod_empleado = c.e_crear 
WHERE d.f_eliminar IS NULL GROUP BY c.id_conversacion ORDER BY volver_a_llamar ASC) as a 
LEFT JOIN jr on jr.cod_empleado=a.cod_empleado 
WHERE " & sql_periodicidad & ";"

        Return sql
    End Function


    ''' <summary>
    ''' Renders cad as bold Arial of emsize_ pixels on a bitmap sized exactly to the measured text.
    ''' The caller owns the returned bitmap and must dispose it.
    ''' </summary>
    Public Function convertir_texto_imagen(cad As String, color_texto As Integer, emsize_ As Integer) As Bitmap
        'EMSize es el tamaño del texto

        'crear un bitmap inicial para medir el texto y actualizar el bitmap
        Dim bitmap As New Bitmap(1, 1)
        Dim ancho_img As Integer = 0
        Dim alto_img As Integer = 0

        'color 0 = negro
        'color 10 = CornflowerBlue
        'color 20 = Goldenrod
        'color 30 = DarkGreen
        'color 40 = IndianRed

        'Medir el texto 
        Dim f_Text As New Font("Arial", emsize_, FontStyle.Bold, GraphicsUnit.Pixel)
        ' The 1x1 bitmap exists only to obtain a Graphics object for MeasureString.
        Dim grafica As Graphics = Graphics.FromImage(bitmap)

        ' MeasureString returns Single values, which are rounded to whole pixels on assignment.
        ancho_img = grafica.MeasureString(cad, f_Text).Width
        alto_img = grafica.MeasureString(cad, f_Text).Height

        'Redefinir el tamaño del mapa de bits
        Dim bitmap_inicial As Bitmap = bitmap
        ' Creating a bitmap at the measured size replaces the measuring bitmap, so the old
        ' Graphics and bitmap are disposed and a new Graphics is opened on the sized one.
        bitmap = New Bitmap(bitmap, New Size(ancho_img, alto_img))
        grafica.Dispose()
        bitmap_inicial.Dispose()
        grafica = Graphics.FromImage(bitmap)

        'Dibujar el texto
        grafica.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighSpeed
        grafica.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed
        grafica.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Default
        grafica.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit

        ' A colour code other than 0, 10, 20, 30 or 40 draws nothing and returns a blank bitmap of
        ' the text's size.
        Select Case color_texto

            Case 0 'negro 
                grafica.DrawString(cad, f_Text, Brushes.Black, 0, 0)

            Case 10 'negrita azul
                grafica.DrawString(cad, f_Text, Brushes.CornflowerBlue, 0, 0)

            Case 20 'negrita amarillo
                grafica.DrawString(cad, f_Text, Brushes.Goldenrod, 0, 0)

            Case 30 'negrita verde
                grafica.DrawString(cad, f_Text, Brushes.DarkGreen, 0, 0)

            Case 40 'negrita rojo
                grafica.DrawString(cad, f_Text, Brushes.IndianRed, 0, 0)

        End Select


        'Eliminar cualquier ventana pendiente y guardarla
        grafica.Flush()
        grafica.Dispose()
        f_Text.Dispose()
        Return (bitmap)

    End Function

    ''' <summary>
    ''' Each wheel notch steps the button through the values that consulta_lista_string returns for
    ''' its Tag. Wheel up moves back and wheel down moves forward, both wrapping around. For
    ''' example, with three values and orden at 2, wheel down gives 3, which shows value 0 and
    ''' resets orden. With orden at 0, wheel up gives -1, which wraps to 2.
    ''' </summary>
    Public Sub Button1_MouseWheel(sender As Object, e As MouseEventArgs)

        Dim boton As New Button
        boton = sender

        Dim lista As List(Of String)
        lista = consulta_lista_string(boton.Tag)

        If lista.Count <> 0 Then
            If e.Delta > 0 Then
                orden = orden - 1
                orden = IIf(orden < 0, lista.Count - 1, orden)

                If orden > lista.Count - 1 Then

                    boton.Text = lista(0)
                    ' Values have the form "id) text". Only the segment after the first ')' is
                    ' drawn as the caption image, and that segment ends at any following ')'.
                    Dim texto_sin_id As String = boton.Text.Split(")")(1)

                    Dim bm As Bitmap = convertir_texto_imagen(texto_sin_id, 0, 12)
                    boton.BackgroundImage = bm
                    boton.BackgroundImageLayout = ImageLayout.Center
                    boton.TextImageRelation = TextImageRelation.ImageAboveText
                    ' The real text is made transparent and shrunk to 3 points so that only the
                    ' drawn image shows, while Text still holds the full value for later reads.
                    boton.ForeColor = Color.Transparent

                    boton.TextAlign = ContentAlignment.BottomLeft
                    boton.Font = New Font("arial", 3, FontStyle.Regular)
                    orden = 0

                Else
                    boton.Text = lista(orden)

                    Dim texto_sin_id As String = boton.Text.Split(")")(1)

                    Dim bm As Bitmap = convertir_texto_imagen(texto_sin_id, 0, 12)
                    boton.BackgroundImage = bm
                    boton.BackgroundImageLayout = ImageLayout.Center
                    boton.TextImageRelation = TextImageRelation.ImageAboveText
                    boton.ForeColor = Color.Transparent

                    boton.TextAlign = ContentAlignment.BottomLeft
                    boton.Font = New Font("arial", 3, FontStyle.Regular)

                End If

            Else
                orden = orden + 1
                orden = IIf(orden < 0, lista.Count - 1, orden)

                If orden > lista.Count - 1 Then
                    boton.Text = lista(0)

                    Dim texto_sin_id As String = boton.Text.Split(")")(1)

                    Dim bm As Bitmap = convertir_texto_imagen(texto_sin_id, 0, 12)
                    boton.BackgroundImage = bm
                    boton.BackgroundImageLayout = ImageLayout.Center
                    boton.TextImageRelation = TextImageRelation.ImageAboveText
                    boton.ForeColor = Color.Transparent

                    boton.TextAlign = ContentAlignment.BottomLeft
                    boton.Font = New Font("arial", 3, FontStyle.Regular)
                    orden = 0

                Else
                    boton.Text = lista(orden)

                    Dim texto_sin_id As String = boton.Text.Split(")")(1)

                    Dim bm As Bitmap = convertir_texto_imagen(texto_sin_id, 0, 12)
                    boton.BackgroundImage = bm
                    boton.BackgroundImageLayout = ImageLayout.Center
                    boton.TextImageRelation = TextImageRelation.ImageAboveText
                    boton.ForeColor = Color.Transparent

                    boton.TextAlign = ContentAlignment.BottomLeft
                    boton.Font = New Font("arial", 3, FontStyle.Regular)

                End If
            End If
        End If

        ' Runs even when the list is empty, updating the sibling bt_nuevo_nodo from whatever the
        ' button currently shows.
        Dim bt_nuevo_nodo As New Button
        For Each c As Control In ObtenerControles(Of Button)(boton.Parent)
            If c.Name = "bt_nuevo_nodo" Then
                bt_nuevo_nodo = c
                Exit For
            End If
        Next

        ' If ") " is missing, IndexOf returns -1, inicio becomes 1 and only the first character is
        ' dropped.
        Dim inicio As Integer = boton.Text.IndexOf(") ") + 2

        bt_nuevo_nodo.Text = boton.Text.Substring(inicio, boton.Text.Length - inicio)
        bt_nuevo_nodo.Name = id_dato(boton.Text)
        ' The new-node button takes the id from id_dato as its Name and the grandparent's Tag as
        ' its own.
        bt_nuevo_nodo.Tag = boton.Parent.Parent.Tag

    End Sub

    ''' <summary>
    ''' Each call refreshes the tooltip of the sender to its current Text, which also covers
    ''' captions too long to see on the button.
    ''' </summary>
    Public Sub button_tooltip(sender As Object, e As EventArgs)

        Dim boton As New Button
        boton = sender

        If tootip_botones Is Nothing Then tootip_botones = New ToolTip
        tootip_botones.SetToolTip(boton, boton.Text)

    End Sub

    ''' <summary>
    ''' A left click toggles the button between PaleGreen (selected) and the default colour.
    ''' bt_estructura and bt_subcapitulo are exclusive among siblings: clicking one resets every
    ''' sibling of the other name to the default, even when the click deselects.
    ''' </summary>
    Public Sub seleccionar_boton(sender As Button, e As MouseEventArgs)

        Dim boton As New Button
        boton = sender

        If e.Button = MouseButtons.Left Then

            If boton.BackColor = Color.PaleGreen Then
                boton.BackColor = SystemColors.Control

            Else
                boton.BackColor = Color.PaleGreen
            End If

            If boton.Name = "bt_estructura" Then

                For Each c As Control In ObtenerControles(Of Button)(boton.Parent)
                    Dim b As New Button
                    b = c
                    If b.Name = "bt_subcapitulo" Then
                        b.BackColor = SystemColors.Control
                    End If
                Next


            ElseIf boton.Name = "bt_subcapitulo" Then
                For Each c As Control In ObtenerControles(Of Button)(boton.Parent)
                    Dim b As New Button
                    b = c
                    If b.Name = "bt_estructura" Then
                        b.BackColor = SystemColors.Control
                    End If
                Next

            End If

        End If

    End Sub



    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''CONFIGURADOR DE CURSOS'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public Function crear_dtg(nombre As String) As DataGridView

        ' Builds a grid that fills its container, has no new-row placeholder and copies cells with
        ' their header text.
        Dim dtg As New DataGridView

        dtg.Name = nombre
        dtg.BorderStyle = BorderStyle.Fixed3D
        dtg.CellBorderStyle = DataGridViewCellBorderStyle.Raised
        dtg.Dock = DockStyle.Fill
        dtg.AllowUserToResizeColumns = True
        dtg.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        dtg.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        dtg.AllowUserToAddRows = False
        Return dtg

    End Function


    ''' <summary>
    ''' Reapplies raised borders, centred cells and row stripes after each data binding, and ignores
    ''' any exception silently.
    ''' </summary>
    Public Sub dgv_DataBindingComplete_solo_alternar_color_filas(sender As DataGridView, e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs)
        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            ' alternar el color de las filas
            For Each r As DataGridViewRow In sender.Rows
                ' Parity comes from the last digit of the row index. For example, index 12 ends in
                ' "2" and turns LightGray, while 13 turns WhiteSmoke.
                If "0,2,4,6,8".Contains(r.Index.ToString.Substring(r.Index.ToString.Length - 1, 1)) Then
                    r.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    r.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same striping as dgv_DataBindingComplete_solo_alternar_color_filas, but rows whose
    ''' f_fin_vigencia has passed are marked IndianRed.
    ''' </summary>
    Public Sub dgv_DataBindingComplete_cursos_no_vigentes(sender As DataGridView, e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs)
        Try
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            ' alternar el color de las filas
            For Each r As DataGridViewRow In sender.Rows
                If "0,2,4,6,8".Contains(r.Index.ToString.Substring(r.Index.ToString.Length - 1, 1)) Then
                    r.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    r.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If

                ' A DBNull date converts to an empty string, so courses without an end date keep
                ' their stripe colour. If f_fin_vigencia is missing, the exception ends the loop
                ' and the remaining rows stay uncoloured.
                Dim largo_descripcion As Integer = Len(r.Cells("f_fin_vigencia").Value.ToString)
                Dim fila_ = r.Index

                If largo_descripcion = 0 Then
                Else
                    ' The cell value is compared with the current date and time, so a course
                    ' ending today turns red once that time has passed.
                    If r.Cells("f_fin_vigencia").Value < Now Then
                        r.DefaultCellStyle.BackColor = Color.IndianRed
                    End If
                End If

            Next

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Loads the course in the first cell of the clicked row and clears the table panels of
    ''' gb_otros_datos in the open Configurador_cursos form. Every exception is swallowed, including
    ''' the one from Rows(-1) on a header click.
    ''' </summary>
    Public Sub dgv_Datos_completos_curso(sender As DataGridView, e As System.Windows.Forms.DataGridViewCellEventArgs)

        Dim dgv As New DataGridView
        Dim fila As Integer = e.RowIndex
        Dim columna As Integer = e.ColumnIndex
        dgv = sender

        Try
            Dim id_curso As Integer = dgv.Rows(fila).Cells(0).Value

            ' Ids of zero or below cancel with a message before any query runs.
            If Not IsNumeric(id_curso) Or id_curso <= 0 Then
                MsgBox("No ha indicado curso. Proceso Cancelado")
                Exit Sub
            End If

            Dim dt_curso As New DataTable

            dt_curso = consulta_datatable("SELECT * FROM cursos WHERE id_curso = " & id_curso)

            rrellenar_datos_curso(dt_curso)

            ' If no form named Configurador_cursos is open, the lookups stay on fresh empty
            ' controls and nothing is removed.
            Dim gb_otros_datos As New GroupBox
            Dim form_configurador As New Form
            For Each f As Form In Application.OpenForms
                If f.Name = "Configurador_cursos" Then
                    form_configurador = f
                    Exit For
                End If
            Next

            For Each c As Control In ObtenerControles(Of GroupBox)(form_configurador)
                Dim gb As New GroupBox
                If c.Name = "gb_otros_datos" Then
                    gb_otros_datos = c
                    Exit For
                End If
            Next

            'Quitar el caja
            For Each c As Control In ObtenerControles(Of TableLayoutPanel)(gb_otros_datos)
                Dim tl As New TableLayoutPanel
                tl = c
                gb_otros_datos.Controls.Remove(tl)
            Next


        Catch

        End Try

    End Sub




End Class
