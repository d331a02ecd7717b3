' Part of a Windows Forms window, declaring its controls and some per-form state. Each control
' field is WithEvents, so handlers in any part of this partial class can bind to it with Handles
' clauses, and assigning a new control to the field moves those bindings.
Imports System.Runtime.InteropServices.ComTypes

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Alojamientos
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Friend WithEvents cb_asunto_reserva As ComboBox
    Friend WithEvents lb_asunto As Label
    Friend WithEvents tb_destino_obra As TextBox
    Friend WithEvents lb_destino_obra As Label
    Friend WithEvents dgv_alojamiento_multiple As DataGridView
    Friend WithEvents tb_compartido As TextBox
    Friend WithEvents lb_compartido As Label
    Friend WithEvents Codigo As DataGridViewTextBoxColumn
    Friend WithEvents Nombre As DataGridViewTextBoxColumn
    Friend WithEvents cbh_provincia As ComboBox
    Friend WithEvents tb_modo_devolucion As TextBox
    Friend WithEvents gb_dto_empleado As GroupBox
    Friend WithEvents rb_dto_empleado_no As RadioButton
    Friend WithEvents rb_dto_empleado_si As RadioButton

    Friend WithEvents ch_vehiculo As CheckBox
    Friend WithEvents lb_f_solicitud As Label
    Friend WithEvents dtp_f_solicitud As DateTimePicker
    Friend WithEvents cb_solicitante As ComboBox
    Friend WithEvents bt_email_reserva_hotel As Button
    Friend WithEvents bt_sms_reserva_hotel As Button
    Friend WithEvents tb_id_factura As TextBox
    Friend WithEvents tbN_factura As TextBox
    Friend WithEvents lb_factura As Label
    Friend WithEvents bt_limpiar_hotel As Button
    Friend WithEvents ck_vuelta As CheckBox

    ''' <summary>
    ''' These are plain public fields, so any code holding the form can read or overwrite them.
    ''' </summary>
    Public _auth_id As String
    ''' <summary>
    ''' ArrayList is untyped, so each element comes back as Object and needs a cast.
    ''' </summary>
    Public _permisos As ArrayList
    Public _permisos_cptcn As ArrayList
    Public id_asunto_ As Integer
    Public id_cliente_ As Integer
    ''' <summary>
    ''' This field stays Nothing until it is assigned.
    ''' </summary>
    Private municipio As DataTable
End Class
