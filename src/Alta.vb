' Declares a partial Windows Forms form, marked as designer generated, whose fields hold its child
' controls, two background workers, a timer and public state such as access, permission, subject
' and client values. Because the class is Partial, these declarations merge with every other
' Partial declaration of Alta into one type, so members declared under that name can use these
' fields directly.
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Alta
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared WithEvents, so any method whose Handles clause names it is wired up
    ''' automatically, and assigning a different instance to the field moves those handlers to the
    ''' new object.
    ''' </summary>
    Friend WithEvents lb_cod_empleado As Label
    Friend WithEvents lb_nombre_empleado As Label
    Friend WithEvents lb_nif As Label
    Friend WithEvents lb_f_nacimiento As Label
    Friend WithEvents dtp_f_nacimiento As DateTimePicker
    Friend WithEvents tlp_buscar_empleado As TableLayoutPanel
    Friend WithEvents tb_buscar_empleado As TextBox
    Friend WithEvents lbx_buscar_empleado As ListBox
    Friend WithEvents bt_seleccionar_empleado As Button
    Friend WithEvents bt_empleado_sin_codigo As Button
    Friend WithEvents ck_nuevo_NAF As CheckBox
    ''' <summary>
    ''' The full namespace selects the Windows Forms timer, whose Tick event runs on the UI thread
    ''' rather than on a thread-pool thread.
    ''' </summary>
    Friend WithEvents tmr_actualizar_altas As System.Windows.Forms.Timer
    Friend WithEvents bt_actualizar_solicitud As Button
    Friend WithEvents bt_eliminar_solicitud As Button
    Friend WithEvents bt_anular_alta As Button
    Friend WithEvents tlp_datos_alta_puestos As TableLayoutPanel
    Friend WithEvents lb_puestos As Label
    Friend WithEvents lbx_puestos As ListBox
    Friend WithEvents tb_puestos As TextBox
    Friend WithEvents ck_solicitar_sin_autorizacion As CheckBox
    Friend WithEvents gb_otros_destinatarios As GroupBox
    Friend WithEvents tlp_concopia As TableLayoutPanel
    Friend WithEvents bt_anadir_concopia As Button
    Friend WithEvents lb_concopia As Label
    Friend WithEvents tb_concopia As TextBox
    ''' <summary>
    ''' DoWork runs on a thread-pool thread, while ProgressChanged and RunWorkerCompleted are raised
    ''' on the synchronization context that called RunWorkerAsync, so control updates belong in
    ''' those two events.
    ''' </summary>
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker
    Friend WithEvents bt_ver_codigo As Button
    Friend WithEvents tb_porcentaje_jornada As TextBox
    Friend WithEvents lb_porcentaje_jornada As Label
    Friend WithEvents bt_urgente As Button
    Friend WithEvents dtp_f_subrogacion As DateTimePicker
    Friend WithEvents lb_f_subrogacion As Label
    Friend WithEvents ck_subrogado As CheckBox
    Friend WithEvents gb_subrogacion As GroupBox
    Friend WithEvents tlp_subrogacion As TableLayoutPanel
    Friend WithEvents gb_tipos_subrogacion As GroupBox
    Friend WithEvents lb_vencimiento As Label
    Friend WithEvents lb_meses As Label
    Friend WithEvents lb_dias As Label
    Friend WithEvents nud_dias As NumericUpDown
    Friend WithEvents nud_meses As NumericUpDown
    Friend WithEvents dtp_fin_contrato As DateTimePicker
    Friend WithEvents ck_extranjero As CheckBox
    Friend WithEvents tb_letra_ext As TextBox
    Friend WithEvents lb_letra_ext As Label
    Friend WithEvents ck_llamamiento As CheckBox
    Friend WithEvents gb_log As GroupBox
    Friend WithEvents flp_log As FlowLayoutPanel

    Public _auth_id As String
    Public id_acceso As Integer
    ''' <summary>
    ''' ArrayList is untyped, so items read from these permission lists come back as Object and need
    ''' a cast.
    ''' </summary>
    Public _permisos As ArrayList
    Public _permisos_cptcn As ArrayList
    Public asunto_ As String
    Public id_asunto_ As Integer
    Public cliente_ As String
    Public id_cliente_ As Integer

    Public todosEmpleados As List(Of String)
    Public todos_datos As List(Of String)
    Public todos_puestos As List(Of String)

    ' Log panel
    Public logUI As UILogManager
End Class
