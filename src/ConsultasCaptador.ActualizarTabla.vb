Partial Public Class ConsultasCaptador

    ''' <summary>
    ''' Updates one row of tabla, chosen by campo_id = id, with the first row of dt, and only when
    ''' at least one column differs from what is stored. Each helper below feeds the next: schema
    ''' types, stored values, new values, then valores_after builds one Hashtable per dt column
    ''' holding "campo", "type", "new" (an SQL literal) and usually "cambio". Returns id when the
    ''' UPDATE runs without an exception, otherwise 0.
    ''' </summary>
    Public Function update_tabla(dt As DataTable, tabla As String, campo_id As String, id As Integer) As Integer
        Dim rsl As Integer
        Dim hs_data_type_schema As New Hashtable
        Dim hs_valores_before_update As New Hashtable
        Dim hs_valores_news As New Hashtable
        Dim al_list_hs_valores_after As New List(Of Hashtable)

        ' Maps each column name to its information_schema DATA_TYPE. This map decides how
        ' convertir_dato turns both the old and the new values into literals.
        hs_data_type_schema = Me.data_type_schema(tabla)
        ' Reads the row that is not soft-deleted (f_eliminar IS NULL). A stored NULL comes back as
        ' "", because DBNull.ToString returns an empty string.
        hs_valores_before_update = Me.valores_before_update(tabla, campo_id, id)
        hs_valores_news = Me.valores_news(dt)
        ' The "update" mode makes valores_after compare each new literal with the converted stored
        ' value and set "cambio" to "True" or "False".
        al_list_hs_valores_after = Me.valores_after(hs_data_type_schema, hs_valores_before_update, hs_valores_news, "update")

        Dim sql_update As String = Nothing
        Dim str_values As String = Nothing
        Dim str_value As String = Nothing
        Dim b_existe_cambio As Boolean = False
        Dim rsl_update As Integer = 0

        ' Scans every entry, and the loop keeps going after a match, so any one changed column is
        ' enough to run the UPDATE.
        For al_i = 0 To al_list_hs_valores_after.Count - 1
            Dim hs As New Hashtable
            hs = al_list_hs_valores_after.Item(al_i)
            For Each item As System.Collections.DictionaryEntry In hs
                If item.Key = "cambio" Then
                    If item.Value = "True" Then
                        b_existe_cambio = True
                    End If
                End If
            Next
        Next
        ' When no entry carries cambio = "True", no SQL runs and rsl keeps its default of 0.
        If b_existe_cambio Then

            For al_i = 0 To al_list_hs_valores_after.Count - 1
                Dim hs As New Hashtable
                hs = al_list_hs_valores_after.Item(al_i)
                Dim ac As String = Nothing
                Dim nw As String = Nothing
                For Each item As System.Collections.DictionaryEntry In hs
                    If item.Key = "campo" Then
                        ac = item.Value
                    ElseIf item.Key = "new" Then
                        nw = item.Value
                    End If
                Next

                ' Every entry is written into the SET clause, changed or not. For example a
                ' varchar "nombre" with new value O'Neil gives "nombre = 'O''Neil', ".
                str_value = ac & " = " & nw & ", "
                str_values = str_values & str_value

            Next

            ' This line is reached only when some entry was flagged, so the list holds at least
            ' one entry and the string ends in ", ". Those last two characters are cut off.
            str_values = str_values.Substring(0, str_values.Length - 2)

            Try
                sql_update = "UPDATE " & tabla & " SET " & str_values & " WHERE " & campo_id & " = " & id
                rsl_update = ejecutar_update(sql_update)

                ' Set only after ejecutar_update returns without throwing. If it throws, rsl stays
                ' 0.
                rsl = id
            Catch ex As Exception
                MsgBox("Excepcion: " & ex.Message)
                ' Writes the failed statement and the exception message to cptcn_log. Each single
                ' quote is swapped for a double quote (Chr(34)) so that the text fits inside the
                ' quoted literals.
                Dim sql_log As Integer = Me.ejecutar_insert("INSERT INTO cptcn_log (descripcion, ex, e_crear, f_crear) VALUES (" & "'" & sql_update.Replace("'", Chr(34)) & "', '" & ex.Message.Replace("'", Chr(34)) & "', " & _auth_id & ", Now())")
            End Try
        End If

        Return rsl
    End Function

    ''' <summary>
    ''' Works like update_tabla, but first keeps a history copy. All columns except campo_id are
    ''' copied into a new row, that copy is marked deleted by the current user, and then the live
    ''' row is updated in place. Returns id on success and 0 when nothing changed or any step threw.
    ''' </summary>
    Public Function update_insert_select_tabla(dt As DataTable, tabla As String, campo_id As String, id As Integer) As Integer
        Dim rsl As Integer
        Dim hs_data_type_schema As New Hashtable
        Dim hs_valores_before_update As New Hashtable
        Dim hs_valores_news As New Hashtable
        Dim al_list_hs_valores_after As New List(Of Hashtable)

        hs_data_type_schema = Me.data_type_schema(tabla)
        hs_valores_before_update = Me.valores_before_update(tabla, campo_id, id)
        hs_valores_news = Me.valores_news(dt)
        al_list_hs_valores_after = Me.valores_after(hs_data_type_schema, hs_valores_before_update, hs_valores_news, "update")

        Dim sql_update As String = Nothing
        Dim str_values As String = Nothing
        Dim str_value As String = Nothing
        Dim b_existe_cambio As Boolean = False
        Dim rsl_update As Integer = 0

        For al_i = 0 To al_list_hs_valores_after.Count - 1
            Dim hs As New Hashtable
            hs = al_list_hs_valores_after.Item(al_i)
            For Each item As System.Collections.DictionaryEntry In hs
                If item.Key = "cambio" Then
                    If item.Value = "True" Then
                        b_existe_cambio = True
                        ' Exit For leaves only the inner For Each. The outer loop still visits the
                        ' remaining entries, but the flag cannot be cleared once set.
                        Exit For
                    End If
                End If
            Next
        Next
        If b_existe_cambio Then

            For al_i = 0 To al_list_hs_valores_after.Count - 1
                Dim hs As New Hashtable
                hs = al_list_hs_valores_after.Item(al_i)
                Dim ac As String = Nothing
                Dim nw As String = Nothing
                For Each item As System.Collections.DictionaryEntry In hs
                    If item.Key = "campo" Then
                        ac = item.Value
                    ElseIf item.Key = "new" Then
                        nw = item.Value
                    End If
                Next

                str_value = ac & " = " & nw & ", "
                str_values = str_values & str_value

            Next

            str_values = str_values.Substring(0, str_values.Length - 2)

            Try

                ' The same column list is used for both the INSERT and the SELECT, so the values
                ' line up column for column whatever order string_campos_schema produces.
                Dim str_select As String = Me.string_campos_schema(tabla, campo_id)

                ' Leaving out campo_id lets the database give the copy its own key, while every
                ' other column, including f_eliminar, is copied as stored.
                sql_update = "INSERT INTO " & tabla & " (" & str_select & ") SELECT " & str_select & " FROM " & tabla & " WHERE " & campo_id & " = " & id
                Dim rsl_insert As Integer = Me.ejecutar_insert(sql_update)

                ' The value returned by ejecutar_insert is used as the key of the copy. Setting
                ' f_eliminar hides the copy from valores_before_update and from any query that
                ' filters on f_eliminar IS NULL.
                sql_update = "UPDATE " & tabla & " SET f_eliminar = Now(), e_eliminar = " & _auth_id & " WHERE " & campo_id & " = " & rsl_insert
                rsl_update = Me.ejecutar_update(sql_update)


                ' Runs after the copy, so the history row keeps the values from before this
                ' update.
                sql_update = "UPDATE " & tabla & " SET " & str_values & " WHERE " & campo_id & " = " & id
                rsl_update = Me.ejecutar_update(sql_update)

                rsl = id
            Catch ex As Exception
                MsgBox("Excepcion: " & ex.Message)
                Dim sql_log As Integer = Me.ejecutar_insert("INSERT INTO cptcn_log (descripcion, ex, e_crear, f_crear) VALUES (" & "'" & sql_update.Replace("'", Chr(34)) & "', '" & ex.Message.Replace("'", Chr(34)) & "', " & _auth_id & ", Now())")

                ' Any exception resets the result to 0, even when the copy or the soft-delete had
                ' already run.
                rsl = 0
            End Try

        Else

        End If

        Return rsl
    End Function

    ''' <summary>
    ''' Reads only schema 'intranet'. Columns of a table with the same name in another schema are
    ''' not read.
    ''' </summary>
    Public Function data_type_schema(tabla As String) As Hashtable
        Dim dt As New DataTable
        dt = Me.consulta_datatable("SELECT COLUMN_NAME, DATA_TYPE FROM information_schema.COLUMNS WHERE TABLE_SCHEMA='intranet' and TABLE_NAME = '" & tabla & "'")
        Dim rsl As New Hashtable
        For Each dtr As DataRow In dt.Rows
            rsl.Add(dtr("COLUMN_NAME"), dtr("DATA_TYPE"))
        Next

        Return rsl
    End Function

    ''' <summary>
    ''' Builds a comma-separated list of every column of tabla except campo_id.
    ''' </summary>
    Public Function string_campos_schema(tabla As String, campo_id As String) As String
        Dim dt As New DataTable
        dt = Me.consulta_datatable("SELECT COLUMN_NAME, DATA_TYPE FROM information_schema.COLUMNS WHERE TABLE_SCHEMA='intranet' and TABLE_NAME = '" & tabla & "'")
        Dim rsl As String = ""
        For Each dtr As DataRow In dt.Rows
            If Not dtr("COLUMN_NAME") = campo_id Then
                ' Each name is put in front of the ones before it. Columns returned as id, a, b
                ' therefore give "b, a, " before the trim.
                rsl = dtr("COLUMN_NAME") & ", " & rsl
            End If
        Next
        ' Removes the trailing ", ". When campo_id is the only column, rsl is "" and Substring
        ' throws ArgumentOutOfRangeException.
        rsl = rsl.Substring(0, rsl.Length - 2)
        Return rsl
    End Function

    ''' <summary>
    ''' Returns column name to stored text for the live row. The query must return at least one row,
    ''' because Rows(0) throws IndexOutOfRangeException when it returns none.
    ''' </summary>
    Public Function valores_before_update(tabla As String, campo_id As String, id As Integer) As Hashtable
        Dim rsl As New Hashtable

        Dim dt As New DataTable
        dt = Me.consulta_datatable("SELECT * FROM " & tabla & " WHERE f_eliminar IS NULL AND " & campo_id & " = " & id)
        For Each col As DataColumn In dt.Columns
            rsl.Add(col.ColumnName, dt.Rows(0).Item(col).ToString)
        Next

        Return rsl
    End Function

    ''' <summary>
    ''' Only the first row of dt is read. Its column names become the set of fields that
    ''' valores_after processes.
    ''' </summary>
    Public Function valores_news(dt As DataTable) As Hashtable
        Dim rsl As New Hashtable
        For Each col As DataColumn In dt.Columns
            rsl.Add(col.ColumnName, dt.Rows(0).Item(col).ToString)
        Next

        Return rsl
    End Function

    ''' <summary>
    ''' Builds one Hashtable per new value. Its type comes from dts and its old value from vbu, and
    ''' insert_update decides whether "cambio" is computed by comparison or always set to "True".
    ''' </summary>
    Public Function valores_after(dts As Hashtable, vbu As Hashtable, vn As Hashtable, insert_update As String) As List(Of Hashtable)

        Dim rsl As New List(Of Hashtable)
        Dim type As String = Nothing
        Dim convertido As String = Nothing
        Dim formateado As String = Nothing
        Dim campo As String = Nothing

        Dim iter_vn As IDictionaryEnumerator = vn.GetEnumerator()
        Do While (iter_vn.MoveNext)
            Dim hs As DictionaryEntry = iter_vn.Current
            Dim hs_val As New Hashtable
            campo = hs.Key

            ' Linear search of the schema map. A new column with no schema entry matches nothing,
            ' and its empty Hashtable is still added to the result.
            Dim iter_dt As IDictionaryEnumerator = dts.GetEnumerator()
            Do While (iter_dt.MoveNext)
                Dim hs_dt As DictionaryEntry = iter_dt.Current
                If hs_dt.Key = campo Then
                    type = hs_dt.Value
                    convertido = Me.convertir_dato(hs.Value, type)

                    hs_val.Add("campo", hs_dt.Key)
                    hs_val.Add("type", type)
                    hs_val.Add("new", convertido)

                    ' Both values go through convertir_dato with the same type before they are
                    ' compared. For an int column, stored "7" and new "7" both become 7, so cambio
                    ' is "False".
                    If insert_update = "update" Then
                        Dim iter_vbu As IDictionaryEnumerator = vbu.GetEnumerator()
                        Do While (iter_vbu.MoveNext)
                            Dim hs_vbu As DictionaryEntry = iter_vbu.Current
                            If hs_vbu.Key = campo Then
                                ' An empty stored value cannot be converted for comparison. It
                                ' counts as a change only when the new literal is not "Null".
                                If Not hs_vbu.Value = "" Then
                                    formateado = Me.convertir_dato(hs_vbu.Value, type)
                                    ' The comparison is between strings, so two values count as
                                    ' equal only when their SQL literals match character for
                                    ' character.
                                    If formateado = convertido Then
                                        hs_val.Add("cambio", "False")
                                    Else
                                        hs_val.Add("cambio", "True")
                                    End If

                                    Exit Do
                                ElseIf convertido <> "Null" Then
                                    ' An empty stored value filled with a new one is a change too.
                                    hs_val.Add("cambio", "True")
                                    Exit Do
                                End If
                            End If
                        Loop
                    Else
                        ' In any mode other than "update", every field is flagged as changed.
                        hs_val.Add("cambio", "True")
                    End If

                    Exit Do
                End If
            Loop
            ' The list follows the Hashtable enumeration order of vn, not the column order of dt.
            rsl.Add(hs_val)
        Loop

        Return rsl
    End Function

    ''' <summary>
    ''' Turns a text value into an SQL literal according to the MySQL type name.
    ''' </summary>
    Public Function convertir_dato(valor As String, tipo_dato As String) As String
        ' An empty value becomes the bare keyword Null, whatever the type.
        If valor = "" Then
            valor = "Null"
        Else
            ' Doubles backslashes first and then single quotes, so the quotes added afterwards
            ' close the literal. A type not listed below is returned escaped but unquoted.
            valor = valor.Replace("\", "\\").Replace("'", "''")
            Select Case tipo_dato
                Case "int"
                    valor = Me.literal_numerico(valor)
                Case "bigint"
                    valor = Me.literal_numerico(valor)
                Case "bit"
                    valor = Me.literal_numerico(valor)
                Case "binary"
                    valor = "'" & valor & "'"
                Case "longblob"
                    valor = "'" & valor & "'"
                Case "decimal"
                    ' A comma decimal separator becomes a dot. For example "12,5" becomes 12.5,
                    ' left bare because it matches the numeric pattern.
                    valor = Me.literal_numerico(valor.Replace(",", "."))
                Case "double"
                    valor = Me.literal_numerico(valor)
                Case "enum"
                    valor = "'" & valor & "'"
                Case "float"
                    valor = "'" & valor & "'"
                Case "varchar"
                    valor = "'" & valor & "'"
                Case "char"
                    valor = "'" & valor & "'"
                Case "longtext"
                    valor = "'" & valor & "'"
                Case "text"
                    valor = "'" & valor & "'"
                Case "blob"
                    valor = "'" & valor & "'"
                Case "timestamp"
                    ' CDate parses the text using the current culture, and the result is written
                    ' in a fixed format. For example "31/01/2024 8:05" becomes '2024-01-31
                    ' 08:05:00' under a day-first culture.
                    valor = "'" & CDate(valor).ToString("yyyy-MM-dd HH:mm:ss") & "'"
                Case "time"
                    valor = "'" & CDate(valor).ToString("HH:mm:ss") & "'"
                Case "date"
                    valor = "'" & CDate(valor).ToString("yyyy-MM-dd") & "'"
                Case "datetime"
                    valor = "'" & CDate(valor).ToString("yyyy-MM-dd HH:mm:ss") & "'"
            End Select
        End If

        Return valor
    End Function

    ''' <summary>
    ''' Returns the text bare when it reads as a number or as True/False, and wraps it in single
    ''' quotes otherwise.
    ''' </summary>
    Private Function literal_numerico(valor As String) As String
        ' Matches forms such as " -3.5e2 ", "7." and ".5". For example "12a" fails the pattern and
        ' comes back as '12a'.
        If System.Text.RegularExpressions.Regex.IsMatch(valor, "^\s*[-+]?(\d+\.?\d*|\.\d+)([eE][-+]?\d+)?\s*$") _
            OrElse String.Equals(valor, "True", StringComparison.OrdinalIgnoreCase) _
            OrElse String.Equals(valor, "False", StringComparison.OrdinalIgnoreCase) Then
            Return valor
        End If
        Return "'" & valor & "'"
    End Function

    ''' <summary>
    ''' Each result row must have "id" and "cod" columns. The row becomes the text "(id) cod", which
    ''' id_dato and nombre_dato split back apart. Duplicate texts are kept once, in first-seen
    ''' order.
    ''' </summary>
    Public Function consulta_lista_string(sql As String) As List(Of String)
        Dim rsl As New List(Of String)

        Dim conn As New Conexion

        If Not conn.isOpen() Then
            conn.abrirConexion()
        End If

        Dim reader As MySqlConnector.MySqlDataReader
        reader = conn.consulta(sql)
        While reader.Read

            Dim campos_str As String = ""

            ' For example id 15 and cod ABC give "(15) ABC".
            campos_str = "(" & reader.Item("id") & ") " & reader.Item("cod")

            If Not rsl.Contains(campos_str) Then
                rsl.Add(campos_str)
            End If
        End While
        reader.Close()

        conn.cerrarConexion()

        Return rsl
    End Function

    ''' <summary>
    ''' Collects the distinct non-null values of one column, in the order they are read. Rows where
    ''' that column is NULL are skipped.
    ''' </summary>
    Public Function consulta_lista_string_campo_unico(sql As String, campo As String) As List(Of String)
        Dim rsl As New List(Of String)

        Dim conn As New Conexion

        If Not conn.isOpen() Then
            conn.abrirConexion()
        End If

        Dim reader As MySqlConnector.MySqlDataReader
        reader = conn.consulta(sql)
        While reader.Read
            If Not IsDBNull(reader.Item(campo)) Then
                Dim campos_str As String = ""

                campos_str = reader.Item(campo)

                If Not rsl.Contains(campos_str) Then
                    rsl.Add(campos_str)
                End If
            End If
        End While
        reader.Close()

        conn.cerrarConexion()

        Return rsl
    End Function

    ''' <summary>
    ''' Returns the text between the first "(" and the first ")". Text missing either bracket is
    ''' returned unchanged.
    ''' </summary>
    Public Function id_dato(txt As String) As String
        Dim rsl As String = ""
        Dim str_1 As String = "("
        Dim str_2 As String = ")"

        If txt.Contains(str_1) = False Or txt.Contains(str_2) = False Then
            rsl = txt
        Else

            Dim pos_ini As Integer = txt.IndexOf(str_1) + 1
            Dim pos_fin As Integer = txt.IndexOf(str_2) - 1

            ' For "(15) ABC", pos_ini is 1 and pos_fin is 2, so Substring(1, 2) gives "15".
            rsl = txt.Substring(pos_ini, pos_fin - pos_ini + 1)
        End If
        Return rsl
    End Function

    ''' <summary>
    ''' Returns what follows the first ")" and the single character after it, with spaces trimmed.
    ''' </summary>
    Public Function nombre_dato(txt As String) As String
        Dim rsl As String = ""
        Dim str_1 As String = "("
        Dim str_2 As String = ")"

        If txt.Contains(str_1) = False Or txt.Contains(str_2) = False Then
            rsl = txt
        Else

            Dim pos_ini As Integer = txt.IndexOf(str_2) + 2
            Dim pos_fin As Integer = txt.Length

            ' For "(15) ABC", pos_ini is 3 + 2 = 5 and the length is 8 - 5 = 3, so the result is
            ' "ABC".
            rsl = txt.Substring(pos_ini, pos_fin - pos_ini).Trim
        End If
        Return rsl
    End Function

    ''' <summary>
    ''' Walks the control tree depth-first and returns every descendant of type T, with parents
    ''' listed before their children. The container itself is never included.
    ''' </summary>
    Function ObtenerControles(Of T As Control)(contenedor As Control) As List(Of T)
        Dim controles As New List(Of T)

        For Each control As Control In contenedor.Controls
            If TypeOf control Is T Then
                controles.Add(CType(control, T))
            End If

            ' Obtener recursivamente los controles secundarios
            controles.AddRange(ObtenerControles(Of T)(control))
        Next

        Return controles
    End Function

    ''' <summary>
    ''' Expects at most one live upload row per file type. A second row makes Hashtable.Add throw
    ''' ArgumentException on a duplicate key. When no row matches, the Hashtable comes back empty.
    ''' </summary>
    Public Function consulta_id_documento(id_tipo_fichero As Integer) As Hashtable
        Dim rsl As New Hashtable

        Dim conn As New Conexion

        If Not conn.isOpen() Then
            conn.abrirConexion()
        End If

        Dim reader As MySqlConnector.MySqlDataReader
        reader = conn.consulta("SELECT u.* FROM gestorDocumental_gestion_upload AS u WHERE u.id_tipo_fichero = " & id_tipo_fichero & " AND u.f_eliminar IS NULL;")
        While reader.Read

            rsl.Add("id_gestordocumental", reader.Item("id_gestordocumental"))
            rsl.Add("documento", reader.Item("documento"))
            rsl.Add("tabla_upload", reader.Item("tabla_upload"))
            rsl.Add("id_ruta", reader.Item("id_ruta"))
        End While

        reader.Close()
        conn.cerrarConexion()


        Return rsl
    End Function

    ''' <summary>
    ''' Meant to handle KeyPress. Any key whose character IsNumeric rejects is swallowed by setting
    ''' Handled, so the text box never receives it.
    ''' </summary>
    Public Sub bloquear_caracteres_texto(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        Dim tb As New TextBox

        tb = sender
        If Not IsNumeric(e.KeyChar) Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' After binding, hides the key columns id_dato_solicitud_altabaja and id_puesto. Any exception
    ''' is ignored.
    ''' </summary>
    Public Sub dgv_DataBindingComplete_ocultar_id(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Dim dgv As New DataGridView
        dgv = sender

        Try
            For Each col As DataGridViewColumn In dgv.Columns
                If col.Name = "id_dato_solicitud_altabaja" Or col.Name = "id_puesto" Then
                    col.Visible = False
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Hides cod_empleado, ult_dia, meses and dias once the grid is bound.
    ''' </summary>
    Public Sub dgv_DataBindingComplete_ocultar_codigo_empleado(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Dim dgv As New DataGridView
        dgv = sender

        Try
            For Each col As DataGridViewColumn In dgv.Columns
                If col.Name = "cod_empleado" Or col.Name = "ult_dia" Or col.Name = "meses" Or col.Name = "dias" Then
                    col.Visible = False
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Draws every row whose "Anulado" cell reads "Anulado" in strike-through. If the grid has no
    ''' such column, the lookup throws, the loop stops, and the exception is swallowed.
    ''' </summary>
    Public Sub dgv_DataBindingComplete_empleado_anulado(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Dim dgv As New DataGridView
        dgv = sender

        Try
            For Each row As DataGridViewRow In dgv.Rows
                Dim i = row.Index
                If row.Cells("Anulado").Value = "Anulado" Then
                    row.DefaultCellStyle.Font = New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 8.0F, FontStyle.Strikeout)
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

End Class
