' Handles a hotel entry group on the form: choosing a province fills the region and country boxes
' and loads that province's towns into the shared municipio table, and typing in the town box then
' autocompletes from that table. The save handler has crear_dt_hoteles gather the group's boxes
' into a one-row DataTable, then inserts it into cptcn_hoteles or updates the existing row,
' depending on whether an id_hotel column came back. Each handler builds its own ConsultasCaptador
' from id_asunto_, _auth_id and id_cliente_, and finds sibling controls by name inside the
' GroupBox that gb_padre returns for the sender. The town autocomplete does nothing until the
' province handler has filled municipio.
Imports MySqlConnector
Partial Public Class Nuevo_Alojamiento
    Inherits Form

    ''' <summary>
    ''' Autocompletes the town box from municipio: the first row whose name starts with the typed
    ''' text replaces the box text, and the part not typed is left selected, so the next keystroke
    ''' overwrites it.
    ''' </summary>
    Private Sub tbh_poblacion_TextChanged(sender As Object, e As EventArgs)
        Dim txb As New TextBox()
        txb = sender
        ' Taken before Text is overwritten, this length marks where the selection of the suggested
        ' remainder begins; for example, typing "mad" gives 3, and with "Madrid" filled in, the
        ' selection starts after "Mad".
        Dim valor_longitud As Integer = Len(txb.Text)
        Dim nombre_actual = txb.Text.ToLower()
        ' StartsWith("") is true for every town, so an empty box is left as it is and nothing is
        ' filled in.
        If municipio Is Nothing OrElse nombre_actual = "" Then Exit Sub
        'comprobar en el datatable de las poblaciones y asignar
        For Each row In municipio.Rows
            ' Both sides are lowercased, so matching ignores case, while the text written back
            ' keeps the table's own casing.
            Dim poblacion_actual = row("poblacion").ToString().ToLower() 'convertimos a minuscula 
            ' The first matching row in table order wins, so when several towns share the prefix,
            ' the order of rows from the province query decides which is suggested.
            If poblacion_actual.StartsWith(nombre_actual) Then
                txb.Text = row("poblacion")
                txb.Select(valor_longitud, row("poblacion").ToString.Length)
                Exit For 'Detenemos la comparacion porque las encuentra alfabéticamente
            End If
        Next
    End Sub


    ''' <summary>
    ''' When the province box loses focus, fills the region and country boxes of the same group from
    ''' the selected province code and caches that province's towns for the town autocomplete.
    ''' </summary>
    Private Sub cbh_provincia_LostFocus(sender As Object, e As EventArgs)
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim cmb As New ComboBox()
        cmb = sender
        Dim grupo_padre As New GroupBox()
        grupo_padre = consulta.gb_padre(cmb)
        Dim tbcom As New TextBox
        Dim tbpais As New TextBox
        ' If the group has no box with one of these names, the new TextBox created above is kept,
        ' and the text written to it never shows on the form.
        For Each Control As Control In consulta.ObtenerControles(Of TextBox)(grupo_padre)
            If Control.Name = "tb_com_autonoma" Then
                tbcom = Control
            ElseIf Control.Name = "tb_pais" Then
                tbpais = Control
            End If
        Next

        ' With no province selected, the boxes keep their old text and municipio keeps the
        ' previous province's towns.
        If cmb.SelectedValue Is Nothing OrElse cmb.SelectedValue.ToString() = "" Then Exit Sub
        ' SelectedValue is used as cod_prov and joined to the regions table through cod_com, and
        ' the single value read from the comunidad_autonoma column goes into tb_com_autonoma.
        Dim com As String = consulta.consulta_string("SELECT c.comunidad_autonoma FROM comunidades_autonomas2 as c LEFT JOIN provincias2 as p ON p.cod_com=c.cod_com WHERE p.cod_prov = " & cmb.SelectedValue, "comunidad_autonoma")
        tbcom.Text = com
        ' Same lookup for the country, joining through cod_pais.
        Dim pais As String = consulta.consulta_string("SELECT c.pais FROM paises2 as c LEFT JOIN provincias2 as p ON p.cod_pais=c.cod_pais WHERE p.cod_prov = " & cmb.SelectedValue, "pais")
        tbpais.Text = pais

        Dim dt_mun As New DataTable
        dt_mun = consulta.consulta_datatable("SELECT poblacion FROM poblaciones2 WHERE cod_prov = " & cmb.SelectedValue)
        ' The copy gives municipio its own table, which tbh_poblacion_TextChanged then scans row
        ' by row.
        municipio = dt_mun.Copy
    End Sub

    ''' <summary>
    ''' Saves the hotel described by the button's group, creating it when no id is known yet and
    ''' updating it otherwise.
    ''' </summary>
    Private Sub Guardar_nuevo_hotel_(sender As Object, e As EventArgs)
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim btn As New Button()
        btn = sender
        Dim id As Integer = 0
        Dim dt = New DataTable
        ' crear_dt_hoteles adds an id_hotel column only when tb_id_hotel holds a non-zero number,
        ' so the presence of that column is what picks insert or update below.
        dt = crear_dt_hoteles(btn)
        Dim coincidencia As Boolean = False
        'Debemos comprobar si tiene el id asignado para comporbar si es nuevo o update
        For Each columna As DataColumn In dt.Columns
            If columna.ColumnName = "id_hotel" Then
                coincidencia = True
                ' The table has exactly one row, so id ends as that row's id.
                For Each row As DataRow In dt.Rows
                    id = row("id_hotel")
                Next
            End If
        Next

        If coincidencia = False Then
            ' The id returned by the insert is written back into tb_id_hotel, so a second click on
            ' the same group takes the update branch instead of inserting again.
            id = consulta.insert_tabla(dt, "cptcn_hoteles")

            Dim grupo_padre As New GroupBox()
            grupo_padre = consulta.gb_padre(btn)
            For Each Control As Control In consulta.ObtenerControles(Of TextBox)(grupo_padre)
                Dim tbname As New TextBox
                If Control.Name = "tb_id_hotel" Then
                    tbname = Control
                    tbname.Text = id
                    Exit For
                End If
            Next
            MsgBox("Se ha creado el hotel con los datos indicados")
        Else
            ' The row is matched on the id_hotel column with the id read from the table.
            id = consulta.update_insert_select_tabla(dt, "cptcn_hoteles", "id_hotel", id)
            MsgBox("Se ha modificado el hotel con los datos indicados")
        End If
    End Sub

    ''' <summary>
    ''' Reads each named box in the button's group and returns a one-row table holding a column only
    ''' for each field that has text, plus the creator and creation time; for example, a group with
    ''' only a name and a phone and no id gives the columns cod_hotel, telefono, e_crear and
    ''' f_crear.
    ''' </summary>
    Public Function crear_dt_hoteles(bt As Button) As DataTable
        Dim consulta As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim grupo_padre As New GroupBox()
        grupo_padre = consulta.gb_padre(bt)
        'variables vacia
        Dim id_hotel As Integer = 0
        Dim nombre As String = ""
        Dim direccion As String = ""
        Dim poblacion As String = ""
        Dim codigo_postal As String = ""
        Dim provincia As String = ""
        Dim comunidad_autonoma As String = ""
        Dim pais As String = ""
        Dim destino As String = ""
        Dim telefono As String = ""
        Dim email As String = ""
        Dim contacto As String = ""
        Dim coordenadas As String = ""
        Dim observaciones = ""
        For Each Control As Control In consulta.ObtenerControles(Of TextBox)(grupo_padre)
            Dim tbname As New TextBox
            If Control.Name = "tb_id_hotel" Then
                tbname = Control
                ' An empty box gives 0, which means no id; any other text is converted to Integer
                ' on assignment, so text that is not a number throws here.
                id_hotel = IIf(tbname.Text = "", 0, tbname.Text)
                Exit For
            End If
        Next
        For Each Control As Control In consulta.ObtenerControles(Of TextBox)(grupo_padre)
            Dim tbname As New TextBox
            If Control.Name = "tb_hotel" Then
                tbname = Control
                ' Both branches give back the box text, so nombre is simply that text; it is
                ' stored under the column cod_hotel further down.
                nombre = IIf(tbname.Text = "", "", tbname.Text)
                Exit For
            End If
        Next
        For Each Control As Control In consulta.ObtenerControles(Of TextBox)(grupo_padre)
            Dim tbname As New TextBox
            If Control.Name = "tb_direccion" Then
                tbname = Control
                direccion = IIf(tbname.Text = "", "", tbname.Text)
                Exit For
            End If
        Next
        For Each Control As Control In consulta.ObtenerControles(Of TextBox)(grupo_padre)
            Dim tbname As New TextBox
            If Control.Name = "tb_poblacion" Then
                tbname = Control
                poblacion = IIf(tbname.Text = "", "", tbname.Text)
                Exit For
            End If
        Next
        For Each Control As Control In consulta.ObtenerControles(Of TextBox)(grupo_padre)
            Dim tbname As New TextBox
            If Control.Name = "tb_codigo_postal" Then
                tbname = Control
                codigo_postal = IIf(tbname.Text = "", "", tbname.Text)
                Exit For
            End If
        Next
        For Each Control As Control In consulta.ObtenerControles(Of ComboBox)(grupo_padre)
            Dim tbname As New ComboBox
            If Control.Name = "cb_provincia" Then
                tbname = Control
                ' Only for the province is a single space treated as blank, so a combo showing " "
                ' adds no provincia column, just as an empty one does.
                provincia = IIf(tbname.Text = " ", "", tbname.Text)
                Exit For
            End If
        Next
        For Each Control As Control In consulta.ObtenerControles(Of TextBox)(grupo_padre)
            Dim tbname As New TextBox
            If Control.Name = "tb_com_autonoma" Then
                tbname = Control
                comunidad_autonoma = IIf(tbname.Text = "", "", tbname.Text)
                Exit For
            End If
        Next
        For Each Control As Control In consulta.ObtenerControles(Of TextBox)(grupo_padre)
            Dim tbname As New TextBox
            If Control.Name = "tb_pais" Then
                tbname = Control
                pais = IIf(tbname.Text = "", "", tbname.Text)
                Exit For
            End If
        Next
        For Each Control As Control In consulta.ObtenerControles(Of TextBox)(grupo_padre)
            Dim tbname As New TextBox
            If Control.Name = "tb_destino" Then
                tbname = Control
                destino = IIf(tbname.Text = "", "", tbname.Text)
                Exit For
            End If
        Next
        For Each Control As Control In consulta.ObtenerControles(Of TextBox)(grupo_padre)
            Dim tbname As New TextBox
            If Control.Name = "tb_telefono" Then
                tbname = Control
                telefono = IIf(tbname.Text = "", "", tbname.Text)
                Exit For
            End If
        Next
        For Each Control As Control In consulta.ObtenerControles(Of TextBox)(grupo_padre)
            Dim tbname As New TextBox
            If Control.Name = "tb_email" Then
                tbname = Control
                email = IIf(tbname.Text = "", "", tbname.Text)
                Exit For
            End If
        Next
        For Each Control As Control In consulta.ObtenerControles(Of TextBox)(grupo_padre)
            Dim tbname As New TextBox
            If Control.Name = "tb_contacto" Then
                tbname = Control
                contacto = IIf(tbname.Text = "", "", tbname.Text)
                Exit For
            End If
        Next
        For Each Control As Control In consulta.ObtenerControles(Of TextBox)(grupo_padre)
            Dim tbname As New TextBox
            If Control.Name = "tb_coordenadas" Then
                tbname = Control
                coordenadas = IIf(tbname.Text = "", "", tbname.Text)
                Exit For
            End If
        Next
        For Each Control As Control In consulta.ObtenerControles(Of TextBox)(grupo_padre)
            Dim tbname As New TextBox
            If Control.Name = "tb_observaciones" Then
                tbname = Control
                observaciones = IIf(tbname.Text = "", "", tbname.Text)
                Exit For
            End If
        Next
        'Creamos la tabla

        Dim dt As New DataTable
        Dim drNew As DataRow
        ' The row is made first and each column is added right before its value is set, so the
        ' table ends with exactly the columns that have data and the row is attached only at the
        ' end.
        drNew = dt.NewRow
        'formamos la tabla
        If id_hotel <> 0 Then
            ' Every column is added without a type, so DataTable makes it a String column and the
            ' id is stored as text.
            dt.Columns.Add("id_hotel")
            drNew("id_hotel") = id_hotel
        End If
        If nombre <> "" Then
            dt.Columns.Add("cod_hotel")
            drNew("cod_hotel") = nombre
        End If
        If direccion <> "" Then
            dt.Columns.Add("direccion")
            drNew("direccion") = direccion
        End If
        If poblacion <> "" Then
            dt.Columns.Add("poblacion")
            drNew("poblacion") = poblacion
        End If
        If codigo_postal <> "" Then
            dt.Columns.Add("codigo_postal")
            drNew("codigo_postal") = codigo_postal
        End If
        If provincia <> "" Then
            dt.Columns.Add("provincia")
            drNew("provincia") = provincia
        End If
        If comunidad_autonoma <> "" Then
            dt.Columns.Add("comunidad_autonoma")
            drNew("comunidad_autonoma") = comunidad_autonoma
        End If
        If pais <> "" Then
            dt.Columns.Add("pais")
            drNew("pais") = pais
        End If
        If destino <> "" Then
            dt.Columns.Add("destino")
            drNew("destino") = destino
        End If
        If telefono <> "" Then
            dt.Columns.Add("telefono")
            drNew("telefono") = telefono
        End If
        If email <> "" Then
            ' The column name is e_mail, which differs from the variable name.
            dt.Columns.Add("e_mail")
            drNew("e_mail") = email
        End If
        If contacto <> "" Then
            dt.Columns.Add("contacto")
            drNew("contacto") = contacto
        End If
        If coordenadas <> "" Then
            dt.Columns.Add("coordenadas")
            drNew("coordenadas") = coordenadas
        End If
        If observaciones <> "" Then
            dt.Columns.Add("observaciones")
            drNew("observaciones") = observaciones
        End If
        'posiciones fijas
        dt.Columns.Add("e_crear")
        drNew("e_crear") = _auth_id
        dt.Columns.Add("f_crear")
        drNew("f_crear") = Now()
        dt.Rows.Add(drNew)
        Return dt
    End Function
End Class
