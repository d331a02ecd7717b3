''' <summary>
''' Lets the user pick one check-out cause and returns it to the caller through id_causa and
''' DialogResult. On load it reads every row of cptcn_causas_check_out, builds one radio button per
''' row inside a nested panel named tlp_opciones, and places that panel, a label and OK/Cancel
''' buttons on tlp_causas_checkout. The OK handler finds that panel again by name and reads the
''' checked button's Tag. The caller must set _auth_id, id_asunto_ and id_cliente_ before the form
''' loads, because both handlers build their ConsultasCaptador from them.
''' </summary>
Public Class Causas_checkout
    Inherits Form
    Public _auth_id As String
    Public id_asunto_ As Integer
    Public id_cliente_ As Integer
    Public Property id_causa() As Integer
    Private Sub Causas_checkout_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim consultas As ConsultasCaptador = New ConsultasCaptador(CStr(id_asunto_), _auth_id, CStr(id_cliente_))
        Dim datas As DataTable = New DataTable
        datas = consultas.consulta_datatable("SELECT id_causa, cod_causa FROM cptcn_causas_check_out ORDER BY id_causa")
        Dim num As Integer = datas.Rows.Count
        Dim tlp_objetivo As New TableLayoutPanel
        ' The name passed here is the one btnOk_Click searches for, so the two strings must stay
        ' equal.
        tlp_objetivo = consultas.crear_tlp(1, num, "tlp_opciones", 1)
        Dim con_lista = 0
        For Each fila In datas.Rows
            Dim rb As New RadioButton
            rb = consultas.nuevo_objeto(8, CStr(fila("id_causa")), CStr(fila("cod_causa")), CStr(fila("id_causa")))
            tlp_objetivo.Controls.Add(rb, 0, con_lista)
            con_lista += 1
            ' con_lista has already been incremented, so it equals 1 only for the first row: with
            ' three causes, the first is checked and the other two are not.
            If con_lista = 1 Then
                rb.Checked = True
            Else
                rb.Checked = False
            End If
        Next

        Dim lb As New Label
        lb = consultas.nuevo_objeto(4, "lb_comentario", "Selecciona la causa de check out", "3")

        Dim bt_ok As New Button
        bt_ok = consultas.nuevo_objeto(5, "bt_Ok", "OK", "1")
        AddHandler bt_ok.Click, AddressOf btnOk_Click
        Dim bt_cancel As New Button
        bt_cancel = consultas.nuevo_objeto(5, "bt_cancel", "Cancelar", "2")
        AddHandler bt_cancel.Click, AddressOf btnCancel_Click

        ' Outer grid layout: label in row 0, options in rows 1–3, and buttons in row 4.
        Me.tlp_causas_checkout.Controls.Add(lb, 1, 0)
        Me.tlp_causas_checkout.SetColumnSpan(lb, 5)

        Me.tlp_causas_checkout.Controls.Add(tlp_objetivo, 2, 1)
        Me.tlp_causas_checkout.SetColumnSpan(tlp_objetivo, 4)
        Me.tlp_causas_checkout.SetRowSpan(tlp_objetivo, 3)

        Me.tlp_causas_checkout.Controls.Add(bt_ok, 1, 4)
        Me.tlp_causas_checkout.SetColumnSpan(bt_ok, 2)
        Me.tlp_causas_checkout.Controls.Add(bt_cancel, 4, 4)
        Me.tlp_causas_checkout.SetColumnSpan(bt_cancel, 2)

    End Sub
    Private Sub btnOk_Click(sender As Object, e As EventArgs)
        Dim consultas As ConsultasCaptador = New ConsultasCaptador(CStr(id_asunto_), _auth_id, CStr(id_cliente_))
        Dim tlp_opciones As New TableLayoutPanel
        ' If several panels carry this name, the last one found wins.
        For Each ctrl As Control In consultas.ObtenerControles(Of TableLayoutPanel)(Me)
            If ctrl.Name = "tlp_opciones" Then
                tlp_opciones = CType(ctrl, TableLayoutPanel)
            End If
        Next
        id_causa = 1
        Dim selectedRadioButton = tlp_opciones.Controls.OfType(Of RadioButton)().FirstOrDefault(Function(r) r.Checked)
        id_causa = CInt(selectedRadioButton.Tag)
        ' Setting DialogResult is how a ShowDialog caller learns that id_causa holds a chosen
        ' cause.
        DialogResult = DialogResult.OK
        Close()
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs)
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class
