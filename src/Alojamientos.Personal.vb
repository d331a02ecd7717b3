' Builds the dynamic parts of the Alojamientos form: a hotel editing panel generated from the
' column list of the cptcn_hoteles table, and four interchangeable personnel lists, each shown as
' a paged grid under a title button. configurar_hoteles puts its panel into cell (1,1) of
' tlp_alojamientos. cambiar_grid_personal swaps the panel held in tlp_procesos at cell (0,1),
' choosing a builder by the Tag of the clicked button. The four añadir_tlp_* builders share one
' layout: a title in row 0 and a grid spanning two columns in row 1. Each builder creates its own
' ConsultasCaptador from id_asunto_, _auth_id and id_cliente_.
Partial Public Class Alojamientos
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Generates one label button and one multiline text box for each table column returned by the
    ''' query, laid out three pairs per row, then adds the action buttons on the last row.
    ''' </summary>
    Private Sub configurar_hoteles(sender As System.Windows.Forms.Button, e As EventArgs)
        Dim f As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)


        Dim x As TableLayoutPanel
        ' Looks for an existing panel named tlp_configurar. A panel with Tag 1 makes the method
        ' return, so repeated clicks never stack a second copy. Any other Tag gets the panel
        ' removed before it is rebuilt.
        For Each obj As Control In ObtenerControles(Of TableLayoutPanel)(tlp_alojamientos)
            If obj.Name = "tlp_configurar" Then
                x = obj
                If Not x.Tag = 1 Then
                    tlp_alojamientos.Controls.Remove(x)
                Else
                    Exit Sub
                End If

            End If

        Next



        Dim tabla_campos As New DataTable
        ' Reads the upper-cased column names and types of cptcn_hoteles from Information_Schema,
        ' leaving out E_CREAR, F_CREAR, E_ELIMINAR and F_ELIMINAR; only nombre is used below.
        tabla_campos = consulta_datatable("SELECT UCASE(COLUMN_NAME) as nombre, COLUMN_TYPE as tipo FROM Information_Schema.Columns WHERE TABLE_SCHEMA='intranet' and TABLE_NAME = 'cptcn_hoteles' 
                                AND COLUMN_NAME NOT IN ('E_CREAR','F_CREAR','E_ELIMINAR','F_ELIMINAR')")

        Dim tabla As New TableLayoutPanel
        tabla.Name = "tlp_configurar"
        ' Every panel built here carries Tag 1, which is what the duplicate check above tests.
        tabla.Tag = 1
        tabla.ColumnCount = 6
        ' Sizes the grid for three field pairs per row plus three extra rows. With 20 columns,
        ' Ceiling(20/3) is 7 and RowCount is 10, so the action buttons land on row 9.
        tabla.RowCount = Math.Ceiling((tabla_campos.Rows.Count / 3)) + 3
        tabla.AutoSize = True
        tabla.AutoSizeMode = AutoSizeMode.GrowAndShrink

        For i = 0 To tabla.ColumnCount - 1
            ' Percent sizes act as relative weights, so 1/6 for each of six columns gives equal
            ' widths; the rows are split the same way.
            tabla.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / tabla.ColumnCount))
        Next

        For i = 0 To tabla.RowCount - 1
            tabla.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / tabla.RowCount))
        Next

        tabla.Dock = DockStyle.Fill

        tlp_alojamientos.Controls.Add(tabla, 1, 1)
        Dim columna = 0
        Dim fila = 0
        ' columna steps through 0, 2 and 4 so each pair uses a label column and a box column. For
        ' example, fields A, B, C and D land at (0,0), (2,0), (4,0) and (0,1).
        For Each dr In tabla_campos.Rows
            Dim lbl As New Button
            ' Label and box are both named after the column, so a box can later be found by column
            ' name.
            lbl = nuevo_objeto(5, dr("nombre"), dr("nombre"), 0)
            AddHandler lbl.Click, AddressOf seleccionar_boton

            Dim obj As New TextBox
            obj = nuevo_objeto(2, dr("nombre"), dr("nombre"), 0)
            obj.Multiline = True
            ' Column names come upper-cased from the query, so they match these upper-case
            ' literals.
            If obj.Name = "ID_HOTEL" Then obj.ReadOnly = True
            ' OBSERVACIONES and COORDENADAS take a full row. With columna at 2 on row 0, the label
            ' goes to (0,1), the box spans columns 1–5 of row 1, and the next field starts at
            ' (0,2).
            If obj.Name = "OBSERVACIONES" Or obj.Name = "COORDENADAS" Then
                If columna > 0 Then
                    columna = 0
                    fila = fila + 1
                End If
                tabla.Controls.Add(lbl, columna, fila)
                tabla.Controls.Add(obj, columna + 1, fila)
                tabla.SetColumnSpan(obj, 5)
                fila = fila + 1
            Else
                tabla.Controls.Add(lbl, columna, fila)
                tabla.Controls.Add(obj, columna + 1, fila)
                ' Only columns 0 and 2 advance within the row; after a pair at column 4 the next
                ' pair wraps to column 0 of the next row.
                If columna < 4 Then
                    columna = columna + 2
                    fila = fila
                Else
                    columna = 0
                    fila = fila + 1
                End If
            End If

        Next


        Dim bt_nuevo As New Button
        bt_nuevo = nuevo_objeto(5, "bt_nuevo", "Nuevo Hotel", 0)
        AddHandler bt_nuevo.Click, AddressOf acciones_hotel
        ' The three hotel buttons share acciones_hotel, which can only tell them apart through
        ' sender. Cerrar goes to seleccionar_boton like the field labels.
        tabla.Controls.Add(bt_nuevo, 0, tabla.RowCount - 1)

        Dim bt_modificar As New Button
        bt_modificar = nuevo_objeto(5, "bt_modificar", "Modificar Hotel", 0)
        AddHandler bt_modificar.Click, AddressOf acciones_hotel
        tabla.Controls.Add(bt_modificar, 1, tabla.RowCount - 1)

        Dim bt_eliminar As New Button
        bt_eliminar = nuevo_objeto(5, "bt_eliminar", "Eliminar Hotel", 0)
        AddHandler bt_eliminar.Click, AddressOf acciones_hotel
        tabla.Controls.Add(bt_eliminar, 2, tabla.RowCount - 1)

        Dim bt_cerrar As New Button
        bt_cerrar = nuevo_objeto(5, "bt_cerrar", "Cerrar", 0)
        AddHandler bt_cerrar.Click, AddressOf seleccionar_boton
        tabla.Controls.Add(bt_cerrar, 5, tabla.RowCount - 1)


    End Sub

    ''' <summary>
    ''' Builds the selection-process needs panel. obj only supplies the name prefix, and col and
    ''' fila set the grid size (2 and 2 when called from cambiar_grid_personal).
    ''' </summary>
    Function añadir_tlp_necesidades_proceso_seleccion(ByVal obj As TableLayoutPanel, ByVal col As Integer, ByVal fila As Integer) As TableLayoutPanel
        Dim f As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tlp = New TableLayoutPanel
        tlp.Location = New Point(1, 1)
        tlp.Name = obj.Name & "_proceso_seleccion"
        tlp.ColumnCount = col
        tlp.RowCount = fila
        tlp.AutoSize = True
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        For i = 0 To tlp.ColumnCount - 1
            If i = 0 Then
                ' The first column is weighted 0.9 against 0.1 for the others, and the first row
                ' 0.2 against 0.8. With a 2×2 grid, the title row gets 20% and the grid row 80%.
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.9))
            Else
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.1))
            End If

        Next
        For i = 0 To tlp.RowCount - 1
            If i = 0 Then
                tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 0.2))
            Else
                tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 0.8))
            End If

        Next
        tlp.Dock = DockStyle.Fill

        Dim bt_titulo = New Button
        Dim cb_proceso = New ComboBox
        ' If tlp_encabezado holds no combo box named cb_proceso, the new empty ComboBox is kept
        ' and the title ends with its empty Text.
        For Each ctl As Control In ObtenerControles(Of ComboBox)(tlp_encabezado)
            If ctl.Name = "cb_proceso" Then
                cb_proceso = ctl
            End If
        Next
        bt_titulo = nuevo_objeto(5, "bt_titulo", "Necesidades Proceso Seleccion " & cb_proceso.Text, "")
        tlp.Controls.Add(bt_titulo, 0, 0)


        ' The DataGridView sits inside a TableLayoutPanel within dgv_paginado, so the loop walks
        ' two levels of Controls to apply formato_dtg style 1 to it.
        Dim dgv = New dgv_paginado(f.consulta_datatable(f.GetEmpleados_Listado_alojamiento_completo), 5, 0)
        dgv.Dock = DockStyle.Fill
        dgv.Location = New Point(1, 1)
        For Each ctl As Control In dgv.Controls
            If TypeOf ctl Is TableLayoutPanel Then
                Dim x As TableLayoutPanel = ctl
                For Each obj2 As Control In x.Controls
                    If TypeOf obj2 Is DataGridView Then
                        Dim y As DataGridView = obj2
                        formato_dtg(1, y)
                    End If
                Next
            End If
        Next
        tlp.Controls.Add(dgv, 0, 1)
        ' The grid spans both columns so it is not squeezed into the narrow 0.9 column alone.
        tlp.SetColumnSpan(dgv, 2)
        Return tlp
    End Function

    ''' <summary>
    ''' Same layout as the needs panel but lists employees in alta; its name also ends in
    ''' _proceso_seleccion.
    ''' </summary>
    Function añadir_tlp_empleados(ByVal obj As TableLayoutPanel, ByVal col As Integer, ByVal fila As Integer) As TableLayoutPanel
        Dim f As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tlp = New TableLayoutPanel
        tlp.Location = New Point(1, 1)
        tlp.Name = obj.Name & "_proceso_seleccion"
        tlp.ColumnCount = col
        tlp.RowCount = fila
        tlp.AutoSize = True
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        For i = 0 To tlp.ColumnCount - 1
            If i = 0 Then
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.9))
            Else
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.1))
            End If

        Next
        For i = 0 To tlp.RowCount - 1
            If i = 0 Then
                tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 0.2))
            Else
                tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 0.8))
            End If
        Next
        tlp.Dock = DockStyle.Fill

        ' The query date is today's date, formatted as yyyy-MM-dd.
        Dim dgv = New dgv_paginado(f.GetEmpleadosAlta(Now.ToString("yyyy-MM-dd")), 5, 0)
        dgv.Dock = DockStyle.Fill
        dgv.Location = New Point(1, 1)
        For Each ctl As Control In dgv.Controls
            If TypeOf ctl Is TableLayoutPanel Then
                Dim x As TableLayoutPanel = ctl
                For Each obj2 As Control In x.Controls
                    If TypeOf obj2 Is DataGridView Then
                        Dim y As DataGridView = obj2
                        formato_dtg(1, y)
                    End If
                Next
            End If
        Next
        tlp.Controls.Add(dgv, 0, 1)
        tlp.SetColumnSpan(dgv, 2)


        Dim bt_titulo = New Button
        Dim cb_proceso = New ComboBox
        For Each ctl As Control In ObtenerControles(Of ComboBox)(tlp_encabezado)
            If ctl.Name = "cb_proceso" Then
                cb_proceso = ctl
            End If
        Next
        bt_titulo = nuevo_objeto(5, "bt_titulo", "Empleados en Alta ", "")
        tlp.Controls.Add(bt_titulo, 0, 0)
        Return tlp
    End Function

    ''' <summary>
    ''' Same layout, listing directivos as of today; the name suffix is _directivos.
    ''' </summary>
    Function añadir_tlp_directivos(ByVal obj As TableLayoutPanel, ByVal col As Integer, ByVal fila As Integer) As TableLayoutPanel
        Dim f As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tlp = New TableLayoutPanel
        tlp.Location = New Point(1, 1)
        tlp.Name = obj.Name & "_directivos"
        tlp.ColumnCount = col
        tlp.RowCount = fila
        tlp.AutoSize = True
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        For i = 0 To tlp.ColumnCount - 1
            If i = 0 Then
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.9))
            Else
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.1))
            End If
        Next
        For i = 0 To tlp.RowCount - 1
            If i = 0 Then
                tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 0.2))
            Else
                tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 0.8))
            End If

        Next
        tlp.Dock = DockStyle.Fill

        Dim dgv = New dgv_paginado(f.GetDirectivos(Now.ToString("yyyy-MM-dd")), 5, 0)
        dgv.Dock = DockStyle.Fill
        dgv.Location = New Point(1, 1)
        For Each ctl As Control In dgv.Controls
            If TypeOf ctl Is TableLayoutPanel Then
                Dim x As TableLayoutPanel = ctl
                For Each obj2 As Control In x.Controls
                    If TypeOf obj2 Is DataGridView Then
                        Dim y As DataGridView = obj2
                        formato_dtg(1, y)
                    End If
                Next
            End If
        Next
        tlp.Controls.Add(dgv, 0, 1)
        tlp.SetColumnSpan(dgv, 2)


        Dim bt_titulo = New Button
        Dim cb_proceso = New ComboBox
        For Each ctl As Control In ObtenerControles(Of ComboBox)(tlp_encabezado)
            If ctl.Name = "cb_proceso" Then
                cb_proceso = ctl
            End If
        Next
        bt_titulo = nuevo_objeto(5, "bt_titulo", "Directivos", "")
        tlp.Controls.Add(bt_titulo, 0, 0)
        Return tlp
    End Function

    ''' <summary>
    ''' Same layout, listing employees from GetEmpleadosPortugal as of today; the name suffix is
    ''' _empleados_portugal.
    ''' </summary>
    Function añadir_tlp_empleados_portugal(ByVal obj As TableLayoutPanel, ByVal col As Integer, ByVal fila As Integer) As TableLayoutPanel
        Dim f As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tlp = New TableLayoutPanel
        tlp.Location = New Point(1, 1)
        tlp.Name = obj.Name & "_empleados_portugal"
        tlp.ColumnCount = col
        tlp.RowCount = fila
        tlp.AutoSize = True
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        For i = 0 To tlp.ColumnCount - 1
            If i = 0 Then
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.9))
            Else
                tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 0.1))
            End If

        Next
        For i = 0 To tlp.RowCount - 1
            If i = 0 Then
                tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 0.2))
            Else
                tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 0.8))
            End If

        Next
        tlp.Dock = DockStyle.Fill

        Dim dgv = New dgv_paginado(f.GetEmpleadosPortugal(Now.ToString("yyyy-MM-dd")), 5, 0)
        dgv.Dock = DockStyle.Fill
        dgv.Location = New Point(1, 1)
        For Each ctl As Control In dgv.Controls
            If TypeOf ctl Is TableLayoutPanel Then
                Dim x As TableLayoutPanel = ctl
                For Each obj2 As Control In x.Controls
                    If TypeOf obj2 Is DataGridView Then
                        Dim y As DataGridView = obj2
                        formato_dtg(1, y)
                    End If
                Next
            End If
        Next
        tlp.Controls.Add(dgv, 0, 1)
        tlp.SetColumnSpan(dgv, 2)


        Dim bt_titulo = New Button
        Dim cb_proceso = New ComboBox
        For Each ctl As Control In ObtenerControles(Of ComboBox)(tlp_encabezado)
            If ctl.Name = "cb_proceso" Then
                cb_proceso = ctl
            End If
        Next
        bt_titulo = nuevo_objeto(5, "bt_titulo", "Empleados Portugal", "")
        tlp.Controls.Add(bt_titulo, 0, 0)
        Return tlp
    End Function


    Private Sub acciones_hotel(sender As System.Windows.Forms.Button, e As System.Windows.Forms.MouseEventArgs)

    End Sub

    ''' <summary>
    ''' Picks the personnel list from the sender's Tag: 1 employees in alta, 2 selection-process
    ''' needs, 3 directivos, 4 Portugal employees. Any other Tag leaves the current panel in place.
    ''' </summary>
    Private Sub cambiar_grid_personal(sender As Button, e As MouseEventArgs)
        Dim boton As New Button
        boton = sender
        If boton.Tag = 1 Then
            tlp_alojamientos.Controls.Remove(tlp_procesos)
            ' The old panel is removed, then disposed so its grid and child controls release their
            ' handles. The IsNot Nothing guard covers the first switch, when tlp_procesos has not
            ' been built yet.
            If tlp_procesos IsNot Nothing Then tlp_procesos.Dispose()
            tlp_procesos = añadir_tlp_empleados(tlp_alojamientos, 2, 2)
            ' Each new panel goes to cell (0,1) of tlp_alojamientos, beside the hotel panel at
            ' (1,1).
            tlp_alojamientos.Controls.Add(tlp_procesos, 0, 1)
        ElseIf boton.Tag = 2 Then

            tlp_alojamientos.Controls.Remove(tlp_procesos)
            If tlp_procesos IsNot Nothing Then tlp_procesos.Dispose()
            tlp_procesos = añadir_tlp_necesidades_proceso_seleccion(tlp_alojamientos, 2, 2)
            tlp_alojamientos.Controls.Add(tlp_procesos, 0, 1)
        ElseIf boton.Tag = 3 Then
            tlp_alojamientos.Controls.Remove(tlp_procesos)
            If tlp_procesos IsNot Nothing Then tlp_procesos.Dispose()
            tlp_procesos = añadir_tlp_directivos(tlp_alojamientos, 2, 2)
            tlp_alojamientos.Controls.Add(tlp_procesos, 0, 1)
        ElseIf boton.Tag = 4 Then
            tlp_alojamientos.Controls.Remove(tlp_procesos)
            If tlp_procesos IsNot Nothing Then tlp_procesos.Dispose()
            tlp_procesos = añadir_tlp_empleados_portugal(tlp_alojamientos, 2, 2)
            tlp_alojamientos.Controls.Add(tlp_procesos, 0, 1)
        End If
    End Sub

End Class
