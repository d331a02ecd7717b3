''' <summary>
''' Checks that the user identified by _auth_id holds the "Consultar Llamadas" permission when the
''' form loads. If so, it builds a 20x20 grid with a date label and picker, an editable multiline
''' notes box and a disabled multiline box beside it. It then makes sure a fixed folder exists and
''' stores that folder's path. _auth_id must hold a numeric string before Load runs, because it is
''' converted with CInt.
''' </summary>
Public Class BlocNotas

    Public _auth_id As String
    Public _permisos As ArrayList
    Public _permisos_cptcn As ArrayList

    Public id_asunto_ As Integer
    Public id_cliente_ As Integer
    Public _ruta_consultas_llamadas As String = ""


    Private Sub Consultas_llamadas_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim formulario As String = "Consultar Llamadas"

        Dim panelinicio As New Panel_Inicio
        ' The permission names come back as an ArrayList and are matched by exact string through
        ' Contains.
        _permisos_cptcn = panelinicio.recuperar_permisos_cptcn(CInt(_auth_id))

        ' On denial the method returns before anything is built, so the form stays empty and
        ' _ruta_consultas_llamadas keeps its initial "".
        If Not _permisos_cptcn.Contains(formulario) Then
            MsgBox("No tiene acceso a " + formulario)
            Return
        End If


        Dim tlp_blocnotas As New TableLayoutPanel
        tlp_blocnotas = crear_tlp_blocnotas()


        Dim lb_fecha As New Label
        lb_fecha.Name = "lb_fecha"
        lb_fecha.Text = "Fecha"
        lb_fecha.Dock = DockStyle.Fill
        lb_fecha.Margin = New Padding(1)
        lb_fecha.TextAlign = ContentAlignment.MiddleCenter
        ' Copies the form's own Tag onto the label.
        lb_fecha.Tag = Tag

        Dim dtp_fecha As New DateTimePicker
        dtp_fecha.Name = "dtp_fecha"
        dtp_fecha.Format = DateTimePickerFormat.Short
        dtp_fecha.Dock = DockStyle.Fill

        Dim tb_blocnotas As New TextBox
        tb_blocnotas.Name = "tb_blocnotas"
        tb_blocnotas.Text = ""
        tb_blocnotas.TextAlign = HorizontalAlignment.Center
        tb_blocnotas.Dock = DockStyle.Fill
        tb_blocnotas.Margin = New Padding(1)
        tb_blocnotas.Multiline = True

        Dim tb_blocnotas_acumulado As New TextBox
        tb_blocnotas_acumulado.Name = "tb_blocnotas_acumulado"
        tb_blocnotas_acumulado.Text = ""
        tb_blocnotas_acumulado.TextAlign = HorizontalAlignment.Left
        tb_blocnotas_acumulado.Dock = DockStyle.Fill
        tb_blocnotas_acumulado.Margin = New Padding(1)
        tb_blocnotas_acumulado.Multiline = True
        tb_blocnotas_acumulado.Enabled = False

        tlp_blocnotas.Controls.Add(lb_fecha, 0, 0)
        tlp_blocnotas.Controls.Add(dtp_fecha, 1, 0)
        tlp_blocnotas.Controls.Add(tb_blocnotas, 0, 1)
        ' The notes box covers columns 0-9 and rows 1-6, and the accumulated box starts at column
        ' 10 with the same spans, so together they fill all 20 columns side by side.
        tlp_blocnotas.SetColumnSpan(tb_blocnotas, 10)
        tlp_blocnotas.SetRowSpan(tb_blocnotas, 6)
        tlp_blocnotas.Controls.Add(tb_blocnotas_acumulado, 10, 1)
        tlp_blocnotas.SetColumnSpan(tb_blocnotas_acumulado, 10)
        tlp_blocnotas.SetRowSpan(tb_blocnotas_acumulado, 6)

        Me.Controls.Add(tlp_blocnotas)

        ' This runs last, so the folder is created and the path set only after the permission
        ' check passes.
        _ruta_consultas_llamadas = crear_directorio()


    End Sub

    Private Function crear_directorio() As String

        Dim ruta As String = "C:\Solvirel_SeleccionPersonal\Consultas_llamadas"
        If Not IO.Directory.Exists(ruta) Then
            IO.Directory.CreateDirectory(ruta)
        End If

        ' The trailing backslash lets callers append a file name directly.
        Return ruta + "\"

    End Function

    Public Function crear_tlp_blocnotas() As TableLayoutPanel

        Dim tlp_blocnotas As New TableLayoutPanel
        tlp_blocnotas = crear_tlp(20, 20, "tlp_blocnotas", 0)

        Return tlp_blocnotas
    End Function

    Public Function crear_tlp(col As Integer, fila As Integer, nombre As String, scroll_ As Integer) As TableLayoutPanel

        Dim tlp As New TableLayoutPanel
        tlp.Location = New Point(1, 1)
        tlp.Name = nombre
        tlp.ColumnCount = col
        tlp.RowCount = fila
        tlp.AutoSize = True
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink

        ' Only the value 1 turns on scrolling; any other value leaves it off.
        If scroll_ = 1 Then
            tlp.AutoScroll = True
        End If


        For i As Integer = 0 To tlp.ColumnCount - 1
            ' Percent styles are relative weights, so equal 1/col values such as 1/20 = 0.05 split
            ' the width evenly.
            tlp.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 1 / col))
        Next

        For j As Integer = 0 To tlp.RowCount - 1
            tlp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 1 / fila))
        Next

        tlp.Dock = DockStyle.Fill

        Return tlp

    End Function


End Class
