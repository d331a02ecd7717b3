Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data
Imports MySqlConnector

Partial Public Class ConsultasCaptador

    ''' <summary>
    ''' Builds a comma-separated list of employee codes below 100000. It takes the union of codes in
    ''' historico_contratos with no end date or an end date within the last ten years, and codes in
    ''' cptcn_listados that are not deleted. It then drops every code returned by
    ''' bajas_definitivas_en_array.
    ''' </summary>
    Public Function empleados_activos_10_años() As String
        Dim bajas_def As List(Of String) = bajas_definitivas_en_array()

        Dim empleados As New List(Of String)

        ' The HAVING clause belongs only to the second SELECT, so the "greater than 10" filter
        ' applies just to cptcn_listados codes. UNION removes duplicates across both queries.
        empleados = consulta_lista_string_campo_unico("SELECT DISTINCT cod_empleado FROM historico_contratos WHERE cod_empleado < 100000 and (f_baja IS NULL OR f_baja > DATE_ADD(NOW(),INTERVAL -10 YEAR)) UNION " &
                                                      "SELECT DISTINCT cod_empleado FROM cptcn_listados WHERE f_eliminar IS NULL AND cod_empleado < 100000 HAVING cod_empleado > 10", "cod_empleado")
        Dim respuesta As String

        ' Matching is by exact string form. Because the union already removed duplicates, one
        ' Remove per code clears it completely.
        For Each cod As String In bajas_def
            If empleados.Contains(cod) Then
                empleados.Remove(cod)
            End If
        Next

        ' For example, remaining codes "12" and "45" give "12,45". An empty list gives an empty
        ' result.
        respuesta = String.Join(",", empleados)

        Return respuesta


    End Function
    ''' <summary>
    ''' Writes all rows in one multi-row INSERT IGNORE ... ON DUPLICATE KEY UPDATE statement. Each
    ''' input hashtable is turned by valores_after, using the schema from data_type_schema, into a
    ''' list of per-field hashtables. The "campo" entries name the columns and the "new" entries
    ''' give the values. It returns the table's next auto-increment value minus one, or 0 if
    ''' anything throws.
    ''' </summary>
    Public Function update_multiple_tabla(lista_hsh As List(Of Hashtable), tabla As String, campo_id As String, tabla_vbu As DataTable) As Integer
        Dim salida As Integer
        Dim nuevo_id As Integer
        Dim lista_campos As List(Of String)
        Dim str_campos As String
        Dim str_update As String
        Dim lista_valores As List(Of String)
        Dim lista_fila_valores As List(Of String)
        Dim str_fila_valores As String
        Dim lista_filas As List(Of String)

        Dim str_query_historico As String = ""
        Dim str_query As String = ""

        Try
            Dim schema As New Hashtable
            Dim consulta_value_after As New Hashtable
            Dim lista_hsh_live As New List(Of Hashtable)
            schema = data_type_schema(tabla)
            Dim fila_values_after As New Hashtable

            lista_campos = New List(Of String)
            str_campos = ""
            lista_valores = New List(Of String)
            str_update = ""

            lista_fila_valores = New List(Of String)
            str_fila_valores = ""
            lista_filas = New List(Of String)
            For i = 0 To lista_hsh.Count - 1

                fila_values_after = lista_hsh(i)
                ' consulta_value_after is never filled here, so every call receives the same empty
                ' hashtable.
                lista_hsh_live = valores_after(schema, consulta_value_after, fila_values_after, "update")

                ' Column names and the update clause come from the first row only. Every later row
                ' must yield the same fields in the same order, or its values will not line up
                ' with the columns.
                If i = 0 Then
                    Dim fila_schema As Hashtable

                    For ii = 0 To lista_hsh_live.Count - 1
                        fila_schema = New Hashtable
                        fila_schema = lista_hsh_live(ii)

                        For Each de As DictionaryEntry In fila_schema
                            If de.Key = "campo" Then
                                lista_campos.Add("`" & de.Value & "`")
                                ' VALUES(col) makes a row that hits an existing key take the
                                ' incoming value for every listed column.
                                lista_valores.Add(" `" & de.Value & "` = VALUES(`" & de.Value & "`)")
                            End If
                        Next
                    Next
                    str_campos = String.Join(", ", lista_campos)
                    str_update = String.Join(", ", lista_valores)

                End If

                Dim fila_live As Hashtable

                For iii = 0 To lista_hsh_live.Count - 1
                    fila_live = New Hashtable
                    fila_live = lista_hsh_live(iii)

                    For Each de As DictionaryEntry In fila_live
                        If de.Key = "new" Then
                            ' Values are placed verbatim into the SQL text, so any quoting or
                            ' formatting has to be present already in what valores_after returns.
                            lista_fila_valores.Add(de.Value)
                        End If
                    Next
                Next
                str_fila_valores = " (" & String.Join(",", lista_fila_valores) & ")"
                lista_filas.Add(str_fila_valores)
                ' The buffer is reused for the next row. Without clearing it, each row would
                ' repeat the values of all earlier rows.
                lista_fila_valores.Clear()
            Next

            ' For example, two rows with fields a and b produce: INSERT IGNORE INTO t (`a`, `b`)
            ' VALUES (1,2), (3,4) ON DUPLICATE KEY UPDATE `a` = VALUES(`a`), `b` = VALUES(`b`).
            str_query = "INSERT IGNORE INTO " & tabla & " (" & str_campos & ") VALUES " & String.Join(",", lista_filas) & " ON DUPLICATE KEY UPDATE " & str_update & ";"
            ejecutar_update(str_query)
            ' The string result from schema 'intranet' is implicitly converted to a number before
            ' 1 is subtracted. So an auto_increment of 58 yields 57.
            nuevo_id = consulta_string("select auto_increment from information_schema.tables where TABLE_SCHEMA='intranet' and TABLE_NAME='" & tabla & "'", "auto_increment") - 1
            salida = nuevo_id
        Catch ex As Exception
            ' Single quotes in the query and message are swapped for double quotes so both fit
            ' inside the log's string literals. salida stays 0.
            MsgBox("Excepcion: " & ex.Message)
            Dim inserto_log As Integer = ejecutar_insert("INSERT INTO cptcn_log (descripcion, ex, e_crear, f_crear) VALUES ('" & str_query.Replace("'", """") & "', '" & ex.Message.Replace("'", """") & "', " & _auth_id & ", Now())")
        End Try
        Return salida
    End Function
    ''' <summary>
    ''' Creates an auto-sizing panel docked to fill its parent, with AutoScroll turned on only when
    ''' scroll_ is 1. Each column and row gets the same percent weight, 1/col or 1/fila, as a
    ''' floating division. Since percentages are relative, equal weights split the space evenly, for
    ''' example three columns each get a third.
    ''' </summary>
    Public Function crear_tlp(col As Integer, fila As Integer, nombre As String, scroll_ As Integer) As TableLayoutPanel
        Dim tblp As New TableLayoutPanel
        tblp.Location = New Point(1, 1)
        tblp.Name = nombre
        tblp.ColumnCount = col
        tblp.RowCount = fila
        tblp.AutoSize = True
        tblp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        If scroll_ = 1 Then
            tblp.AutoScroll = True
        End If


        For i As Integer = 0 To tblp.ColumnCount - 1
            tblp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / col))
        Next


        For ii As Integer = 0 To tblp.RowCount - 1
            tblp.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / fila))
        Next

        tblp.Dock = DockStyle.Fill

        Return tblp
    End Function
    ''' <summary>
    ''' Returns True when a non-deleted attachment of the request links to a non-deleted upload of
    ''' the given file type for the given data record.
    ''' </summary>
    Public Function existe_documento(id_dato_solicitud_altabaja As Integer, id_tipo_fichero As Integer, id_solicitud_altabaja As Integer) As Boolean
        Dim resultado As Boolean = False
        Dim id_documento_adjunto As Integer = -1
        Dim rd As MySqlDataReader
        Dim cn As New Conexion
        Dim str_query As String = ""

        ' The connection is opened here and closed on every path below, including the error path.
        If cn.isOpen = False Then
            cn.abrirConexion()
        End If

        Try

            str_query = "SELECT a.id_documento_adjunto " & vbNewLine &
                        "FROM cptcn_altasbajas_solicitud_documentos_adjuntos as a " & vbNewLine &
                        "LEFT JOIN (SELECT id_upload_documento_altabaja, id_tipo_fichero FROM documentos_altasbajas_uploads WHERE f_eliminar IS NULL " & vbNewLine &
                        "AND id_dato_solicitud_altabaja = " & id_dato_solicitud_altabaja & ") as u on u.id_upload_documento_altabaja=a.id_upload_documento_altabaja" & vbNewLine &
                        "WHERE a.f_eliminar IS NULL AND u.id_tipo_fichero = " & id_tipo_fichero & " and id_solicitud_altabaja = " & id_solicitud_altabaja

            rd = cn.consulta(str_query)

            If rd.HasRows = False Then
                rd.Close()
                cn.cerrarConexion()
            Else

                ' When several rows match, the last id read is kept. Only whether any id was read
                ' matters.
                While rd.Read
                    id_documento_adjunto = rd("id_documento_adjunto")
                End While
                rd.Close()
                cn.cerrarConexion()
            End If


        Catch ex As Exception
            cn.cerrarConexion()
            MsgBox("Error numero: " & Err.Number & Err.Description)
            Dim inserto_log As Integer = ejecutar_insert("INSERT INTO cptcn_log (descripcion, ex, e_crear, f_crear) VALUES ('" & str_query.Replace("'", """") & "', '" & ex.Message.Replace("'", """") & "', " & _auth_id & ", Now())")
        End Try

        ' -1 is the "nothing found" marker. It also stays -1 when the query fails before any row
        ' is read, so errors return False.
        If id_documento_adjunto <> -1 Then
            resultado = True
        End If

        Return resultado
    End Function

End Class
