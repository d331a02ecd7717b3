''' <summary>
''' Buscador con autocompletado de las parejas TextBox "tb_X" / ListBox "lbx_X" de un mismo
''' contenedor, sobre una lista de elementos "(id) texto" (empleados, centros, puestos...).
''' </summary>
Public Class Empleado

    Public id_asunto_ As String
    Public _auth_id As String
    Public todosEmpleados As List(Of String)
    ''' <summary>
    ''' Maps each list entry's text to its employee code as an Integer. Only getEmpleados fills it,
    ''' and getEmpleados_bajasdefinitivas reads it, so it must be filled before that filter runs.
    ''' </summary>
    Public ids As New Hashtable 'texto del empleado -> cod_empleado

    Sub New(asunto As String, auth As String, Optional datos As List(Of String) = Nothing)
        id_asunto_ = asunto
        _auth_id = auth
        todosEmpleados = datos
    End Sub

    'Todos los empleados como "(000042) APELLIDOS, NOMBRE"; también pasan a ser la lista de búsqueda
    Function getEmpleados() As List(Of String)
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, 0)
        todosEmpleados = consulta.consulta_lista_string("SELECT LPAD(e.cod_empleado, 6, '0') as id, UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS cod FROM empleados AS e ORDER BY cod")
        ids.Clear()
        For Each dato In todosEmpleados
            ' For "(000042) GARCÍA, JOSÉ", IndexOf(")") is 7, so Substring(1, 6) gives "000042"
            ' and CInt gives 42. Two entries with the same text share one key, and the later value
            ' wins.
            ids(dato) = CInt(dato.Substring(1, dato.IndexOf(")") - 1))
        Next
        Return todosEmpleados
    End Function

    'Con "1" se quitan de la lista los empleados con baja definitiva en vigor
    Function getEmpleados_bajasdefinitivas(excluir As String) As List(Of String)
        ' Called first so the full list is reloaded and ids holds every entry before filtering.
        getEmpleados()
        If excluir = "1" Then
            Dim bajas = New ConsultasCaptador(id_asunto_, _auth_id, 0).bajas_definitivas_en_array()
            ' The key becomes an unpadded string such as "42", so a match needs the same form in
            ' the returned collection.
            todosEmpleados = todosEmpleados.Where(Function(s) Not bajas.Contains(ids(s).ToString)).ToList
        End If
        Return todosEmpleados
    End Function

    'La pareja de un control: tb_X <-> lbx_X (el nombre de la lista puede llevar algo más, lbx_empleados)
    Private Function pareja(Of T As Control)(ctrl As Control) As T
        ' Takes the text after the first underscore, or the whole name when there is none.
        ' Matching tries an exact suffix, then a prefix in either direction ("empleado" against
        ' "empleados"), then any name containing "lbx".
        Dim nombre = ctrl.Name.Substring(ctrl.Name.IndexOf("_") + 1)
        Dim candidatos = ctrl.Parent.Controls.OfType(Of T)().ToList
        For Each c In candidatos
            Dim otro = c.Name.Substring(c.Name.IndexOf("_") + 1)
            If otro = nombre Then Return c
        Next
        For Each c In candidatos
            Dim otro = c.Name.Substring(c.Name.IndexOf("_") + 1)
            If otro.StartsWith(nombre) Or nombre.StartsWith(otro) Then Return c
        Next
        Return candidatos.FirstOrDefault(Function(c) c.Name.Contains("lbx"))
    End Function

    Sub input_Click(sender As Object, e As EventArgs)
        Dim lbx As ListBox = pareja(Of ListBox)(sender)
        If lbx Is Nothing Then Exit Sub
        ' Fills the list only on its first open, with every entry of the search list.
        If lbx.Items.Count = 0 AndAlso todosEmpleados IsNot Nothing Then lbx.Items.AddRange(todosEmpleados.ToArray)
        If lbx.Items.Count > 0 Then
            lbx.Show()
            lbx.BringToFront()
        End If
    End Sub

    Sub lista_autocomplete_KeyUp(sender As Object, e As KeyEventArgs)
        Dim lbx As New ListBox
        lbx = CType(sender, ListBox)

        Dim tb As TextBox = pareja(Of TextBox)(lbx)

        If e.KeyCode = Keys.Escape Then lbx.Hide()
        If e.KeyCode = Keys.Enter Then

            If lbx.SelectedItem = Nothing Then

                ' Enter with nothing selected takes the first entry.
                lbx.SelectedIndex = 0

            End If
            tb.Text = lbx.SelectedItem.ToString
            lbx.Hide()
            elegirEmpleado(lbx, tb)


        End If

    End Sub

    Sub elegirEmpleado(lbx As ListBox, tb As TextBox)
        If lbx.SelectedIndex >= 0 Then
            Dim empleado As String = lbx.SelectedItem.ToString
            ' Detached so writing the chosen text does not start a new search.
            RemoveHandler tb.TextChanged, AddressOf tb_TextChanged
            tb.Text = empleado
            tb.Select(tb.Text.Length, 0) 'lo que se siga escribiendo va al final (y se descarta), no delante
            AddHandler tb.TextChanged, AddressOf tb_TextChanged
            lbx.Items.Clear()
            lbx.Hide()
        End If

    End Sub


    Sub tb_TextChanged(sender As Object, e As EventArgs)

        Dim tb As New TextBox
        tb = CType(sender, TextBox)

        Dim txt As String

        Dim lbx As ListBox = pareja(Of ListBox)(tb)

        ' Filtering starts at two characters.
        If sender.Text.ToString.Count > 1 Then

            txt = tb.Text.ToLower

            Dim args() As String = txt.Split(New Char() {" "c})

            lbx.Items.Clear()

            Dim collection As String()
            collection = todosEmpleados.ToArray()
            For Each x As String In args
                If x <> "" Then
                    ' Every space-separated word must appear, ignoring case and accents. The
                    ' result narrows with each word, so "garcia jose" keeps "(000042) GARCÍA,
                    ' JOSÉ".
                    collection = (From s In collection Where RemoveDiacritics(s.ToLower).Contains(RemoveDiacritics(x)) Select s).Distinct.ToArray
                End If
            Next

            ' A single match is chosen at once, without waiting for Enter.
            If collection.Count = 1 Then
                lbx.Items.AddRange(collection)
                lbx.Height = lbx.ItemHeight * (lbx.Items.Count + 1) 'con menos de un elemento de alto, Mono falla al seleccionar
                lbx.SetSelected(0, True)
                elegirEmpleado(lbx, tb)

                lbx.Hide()

            ElseIf collection.Count = 0 Then

                ' With no match, the last character typed is removed. Setting Text raises
                ' TextChanged again, so the shorter text is searched again.
                tb.Text = tb.Text.Remove(tb.Text.Length - 1)
                tb.Select(tb.Text.Length, 0)
            Else
                lbx.Items.AddRange(collection)
                lbx.Show()
                lbx.BringToFront()
            End If


            ' The list is one row taller than its items.
            lbx.Height = lbx.ItemHeight * (lbx.Items.Count + 1)

        End If

    End Sub


    Shared Function RemoveDiacritics(s As String) As String
        ' FormD splits "é" into "e" plus a combining mark, and dropping the NonSpacingMark
        ' characters leaves "e".
        Dim normalizedString As String = s.Normalize(System.Text.NormalizationForm.FormD)
        Dim stringBuilder As New System.Text.StringBuilder()

        For i As Integer = 0 To normalizedString.Length - 1
            Dim c As Char = normalizedString(i)
            If Globalization.CharUnicodeInfo.GetUnicodeCategory(c) <> Globalization.UnicodeCategory.NonSpacingMark Then
                stringBuilder.Append(c)
            End If
        Next

        Return stringBuilder.ToString()
    End Function
End Class
