' Saves the room types ticked in the hotel form and their prices, and reloads the
' selection-process and matter combo boxes when those controls change. The save handler takes the
' hotel id from the provider group box. For each checked room type it either inserts a type row
' (plus an optional price row), or adds or updates the price of the type that already exists. Four
' helper functions run the same lookups on cptcn_tipos_habitacion and
' cptcn_tipos_habitacion_precio, counting only rows whose f_eliminar is null. Every method builds
' its own ConsultasCaptador from the form's id_asunto_, _auth_id and id_cliente_ fields.
Imports Renci.SshNet.Messages
Imports MySqlConnector

Partial Public Class Nuevo_Alojamiento
    Inherits System.Windows.Forms.Form

    Private Sub guardar_tipo_habitacion_Click(sender As Object, e As EventArgs)
        Dim clase As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim gb_tipos_habitacion As New GroupBox
        Dim gb_proveedor As New GroupBox
        ' Either the new-hotel panel or the hotel-data panel can hold the provider fields; if both
        ' are present, the last one returned wins.
        For Each txt As Control In clase.ObtenerControles(Of GroupBox)(Me)
            If txt.Name = "gb_nuevo_hotel" Or txt.Name = "gb_datos_hotel" Then
                gb_proveedor = txt
            End If
        Next
        ' If no panel matched, gb_proveedor is still an empty GroupBox, so this text box keeps an
        ' empty Text.
        Dim tb_id_hotel As New TextBox
        For Each txt As Control In clase.ObtenerControles(Of TextBox)(gb_proveedor)
            If txt.Name = "tb_id_hotel" Then
                tb_id_hotel = txt
            End If
        Next
        ' Text is converted implicitly to Integer, so an empty or non-numeric hotel id raises
        ' InvalidCastException before anything is written.
        Dim id_hotel As Integer = tb_id_hotel.Text

        ' The name is matched with Contains, so any group box whose name includes
        ' gb_tipos_habitacion qualifies; the last match is used.
        For Each txt As Control In clase.ObtenerControles(Of GroupBox)(gb_proveedor)
            If txt.Name.Contains("gb_tipos_habitacion") Then
                gb_tipos_habitacion = txt
            End If
        Next
        Dim check_box As CheckBox
        For Each ch As Control In clase.ObtenerControles(Of CheckBox)(gb_tipos_habitacion)
            check_box = ch
            Dim tipo_habitacion As String = ""
            Dim precio_tipo_habitacion As Decimal = 0
            If check_box.Checked = True Then
                'se consulta si el tipo de habitacion existe en el hotel
                tipo_habitacion = LCase(check_box.Text)
                'hay dos tablas la de tipos habitacion y tipos habitacion precio
                For Each txt_precio As Control In clase.ObtenerControles(Of TextBox)(gb_tipos_habitacion)
                    Dim tb_precio_tipo_hab As TextBox = txt_precio
                    ' Price boxes are paired to the check box by name: a check box reading "Doble"
                    ' uses a text box whose name contains "doble". Contains is case-sensitive,
                    ' hence the LCase above. If several boxes match, the last non-blank one sets
                    ' the price.
                    If tb_precio_tipo_hab.Name.Contains(tipo_habitacion) AndAlso Not String.IsNullOrWhiteSpace(tb_precio_tipo_hab.Text) Then
                        ' Decimal.Parse uses the current culture. An empty price box of a checked
                        ' type leaves the price at 0.
                        precio_tipo_habitacion = Decimal.Parse(tb_precio_tipo_hab.Text)
                    End If
                Next
                ' The check box text is passed as shown, while the insert branch below looks up
                ' the pax code in upper case.
                Dim un As Boolean = existe_tipo_habitacion(check_box.Text, id_hotel)
                Dim id_tipo_hab As Integer
                Dim existio_tipo_habitacion As Boolean
                Dim id_tipo_hab_precio As Integer
                Dim dt_tp As New DataTable
                ' Not yet linked to this hotel: the type row is created first, because its
                ' returned id is the foreign key of the price row.
                If un = False Then ', insertar precio en la tabla
                    ' Backslashes and single quotes are doubled before the text goes inside the
                    ' SQL literal, so O'X is sent as O''X.
                    Dim cod_tipo_habitacion_pax As String = clase.consulta_string("SELECT id_tipo_habitacion_pax FROM cptcn_tipos_habitacion_pax WHERE cod_tipo_habitacion_pax = '" & Replace(Replace(UCase(check_box.Text), "\", "\\"), "'", "''") & "';", "id_tipo_habitacion_pax")
                    ' Reset drops columns as well as rows, which lets the same table be rebuilt
                    ' with a different layout for each insert.
                    dt_tp.Reset()
                    dt_tp.Columns.Add("id_tipo_habitacion_pax")
                    dt_tp.Columns.Add("id_hotel")
                    dt_tp.Columns.Add("e_crear")
                    dt_tp.Columns.Add("f_crear")
                    dt_tp.Rows.Add(cod_tipo_habitacion_pax, id_hotel, _auth_id, Now)
                    id_tipo_hab = clase.insert_tabla(dt_tp, "cptcn_tipos_habitacion")
                    ' A zero price, which is also what an empty price box gives, creates the type
                    ' without any price row.
                    If precio_tipo_habitacion <> 0 Then
                        dt_tp.Reset()
                        dt_tp.Columns.Add("id_tipo_habitacion")
                        dt_tp.Columns.Add("precio")
                        dt_tp.Columns.Add("e_crear")
                        dt_tp.Columns.Add("f_crear")
                        dt_tp.Rows.Add(id_tipo_hab, precio_tipo_habitacion, _auth_id, Now)
                        id_tipo_hab_precio = clase.insert_tabla(dt_tp, "cptcn_tipos_habitacion_precio")
                    End If
                Else
                    ' Existing type: a price row is inserted only if no live one exists; otherwise
                    ' that row is updated. A zero price never clears or overwrites a stored price.
                    id_tipo_hab = id_tipo_habitacion(check_box.Text, id_hotel)
                    existio_tipo_habitacion = existe_tipo_habitacion_precio(id_tipo_hab)
                    If existio_tipo_habitacion = False Then
                        If precio_tipo_habitacion <> 0 Then
                            dt_tp.Reset()
                            dt_tp.Columns.Add("id_tipo_habitacion")
                            dt_tp.Columns.Add("precio")
                            dt_tp.Columns.Add("e_crear")
                            dt_tp.Columns.Add("f_crear")
                            dt_tp.Rows.Add(id_tipo_hab, precio_tipo_habitacion, _auth_id, Now)
                            id_tipo_hab_precio = clase.insert_tabla(dt_tp, "cptcn_tipos_habitacion_precio")
                        End If
                    Else
                        If precio_tipo_habitacion <> 0 Then
                            id_tipo_hab_precio = id_tipo_habitacion_precio(id_tipo_hab)
                            dt_tp.Reset()
                            dt_tp.Columns.Add("id_tipo_habitacion_precio")
                            dt_tp.Columns.Add("precio")
                            dt_tp.Columns.Add("e_crear")
                            dt_tp.Columns.Add("f_crear")
                            dt_tp.Rows.Add(id_tipo_hab_precio, precio_tipo_habitacion, _auth_id, Now)
                            ' The key value is read back from the row just added, which holds the
                            ' id found by id_tipo_habitacion_precio.
                            clase.update_insert_select_tabla(dt_tp, "cptcn_tipos_habitacion_precio", "id_tipo_habitacion_precio", dt_tp.Rows(0).Item("id_tipo_habitacion_precio"))
                        End If
                    End If
                End If
            End If
        Next
        ' Shown after the loop whatever happened, including when no box was checked.
        MsgBox("Modificaciones realizadas")
    End Sub
    ''' <summary>
    ''' True when the query result is numeric, that is, when a live type row for this code and hotel
    ''' was found. The WHERE filter on pax rules out unmatched rows despite the LEFT JOIN.
    ''' </summary>
    Public Function existe_tipo_habitacion(cod_tipo_habitacion_pax As String, id_hotel As Integer) As Boolean
        Dim clase As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim existe As Boolean = False
        Dim consulta As String = clase.consulta_string("SELECT th.id_tipo_habitacion FROM cptcn_tipos_habitacion as th LEFT JOIN cptcn_tipos_habitacion_pax as pax on pax.id_tipo_habitacion_pax=th.id_tipo_habitacion_pax 
WHERE th.f_eliminar IS NULL AND pax.cod_tipo_habitacion_pax = '" & Replace(Replace(cod_tipo_habitacion_pax, "\", "\\"), "'", "''") & "' AND th.id_hotel = " & id_hotel, "id_tipo_habitacion")
        If IsNumeric(consulta) Then
            existe = True
        End If
        Return existe
    End Function
    ''' <summary>
    ''' Same query as existe_tipo_habitacion, but it returns the id itself, and 0 (the Integer
    ''' default) when nothing numeric comes back.
    ''' </summary>
    Public Function id_tipo_habitacion(cod_tipo_habitacion_pax As String, id_hotel As Integer) As Integer
        Dim clase As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim existe As Integer
        Dim consulta As String = clase.consulta_string("SELECT th.id_tipo_habitacion FROM cptcn_tipos_habitacion as th LEFT JOIN cptcn_tipos_habitacion_pax as pax on pax.id_tipo_habitacion_pax=th.id_tipo_habitacion_pax 
WHERE th.f_eliminar IS NULL AND pax.cod_tipo_habitacion_pax = '" & Replace(Replace(cod_tipo_habitacion_pax, "\", "\\"), "'", "''") & "' AND th.id_hotel = " & id_hotel, "id_tipo_habitacion")
        If IsNumeric(consulta) Then
            existe = consulta
        End If
        Return existe
    End Function
    ''' <summary>
    ''' True when the room type has a price row that has not been deleted.
    ''' </summary>
    Public Function existe_tipo_habitacion_precio(id_tipo_habitacion As Integer) As Boolean
        Dim clase As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim existe As Boolean = False
        Dim consulta As String = clase.consulta_string("SELECT tp.id_tipo_habitacion_precio FROM cptcn_tipos_habitacion_precio as tp WHERE tp.f_eliminar IS NULL AND tp.id_tipo_habitacion =  " & id_tipo_habitacion, "id_tipo_habitacion_precio")
        If IsNumeric(consulta) Then
            existe = True
        End If
        Return existe
    End Function
    ''' <summary>
    ''' Returns that price row's id, or 0 when none is found; callers check
    ''' existe_tipo_habitacion_precio first.
    ''' </summary>
    Public Function id_tipo_habitacion_precio(id_tipo_habitacion As Integer) As Integer
        Dim clase As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim existe As Integer
        Dim consulta As String = clase.consulta_string("SELECT tp.id_tipo_habitacion_precio FROM cptcn_tipos_habitacion_precio as tp WHERE tp.f_eliminar IS NULL AND tp.id_tipo_habitacion =  " & id_tipo_habitacion, "id_tipo_habitacion_precio")
        If IsNumeric(consulta) Then
            existe = consulta
        End If
        Return existe
    End Function
    ''' <summary>
    ''' Checking the box enables the process list and empties the matter list until a process is
    ''' chosen. Unchecking disables the list and reloads every matter via cargar_asuntos(0).
    ''' </summary>
    Private Sub ck_proceso_seleccion_CheckedChanged(sender As Object, e As EventArgs) Handles ck_proceso_seleccion.CheckedChanged
        Dim clase As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim ck As New CheckBox
        ck = sender
        If ck.Checked = True Then
            Me.cb_proceso_seleccion.Enabled = True
            Me.cb_asunto.DataSource = Nothing
            Dim dt As New DataTable
            ' The handler is detached while the process list is filled, so binding its data does
            ' not reload matters partway through.
            RemoveHandler Me.cb_proceso_seleccion.SelectedIndexChanged, AddressOf Me.cb_proceso_seleccion_SelectedIndexChanged
            dt = cargar_procesos_seleccion()
            Me.cb_proceso_seleccion = clase.cargar_combobox(Me.cb_proceso_seleccion, dt, "nombre", "codigo")
            AddHandler Me.cb_proceso_seleccion.SelectedIndexChanged, AddressOf Me.cb_proceso_seleccion_SelectedIndexChanged
        Else
            Me.cb_proceso_seleccion.Enabled = False
            Me.cb_proceso_seleccion.DataSource = Nothing
            Dim dt As New DataTable
            dt = cargar_asuntos(0)
            Me.cb_asunto = clase.cargar_combobox(Me.cb_asunto, dt, "nombre", "codigo")
        End If
    End Sub
    ''' <summary>
    ''' Each change of process reloads the matter list, filtered by the selected process code.
    ''' </summary>
    Private Sub cb_proceso_seleccion_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_proceso_seleccion.SelectedIndexChanged
        Dim clase As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim cb As New ComboBox
        cb = sender
        Dim dt As New DataTable
        dt = cargar_asuntos(cb.SelectedValue)
        Me.cb_asunto = clase.cargar_combobox(Me.cb_asunto, dt, "nombre", "codigo")
    End Sub
End Class
