' Declares the controls and fields of a Windows Forms form in one part of a partial class, so the
' other parts can attach handlers to these controls and read the state kept here.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class empleados_para_proceso
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets methods with a Handles clause on these controls be connected whenever the
    ''' field is assigned, and Friend keeps them reachable within the assembly.
    ''' </summary>
    Friend WithEvents bt_categoria_observ As Button
    Friend WithEvents tlp_vencimiento_observ As TableLayoutPanel
    Friend WithEvents bt_baja As Button
    Friend WithEvents bt_no_disponible As Button
    Friend WithEvents bt_confirmado As Button
    Friend WithEvents bt_pendiente As Button
    Friend WithEvents bt_inicio As Button
    Friend WithEvents bt_fin As Button
    Friend WithEvents bt_incorporado As Button
    Friend WithEvents bt_zona As Button
    Friend WithEvents bt_mover_empleado As Button
    Friend WithEvents bt_capitulo_turno_observ As Button
    Friend WithEvents gb_estructura_observ As GroupBox
    Friend WithEvents gb_subcapitulo_observ As GroupBox
    Friend WithEvents gb_capitulo_turno As GroupBox
    Friend WithEvents bt_duplicar_observacion As Button
    Friend WithEvents gb_categoria_observ As GroupBox
    Friend WithEvents gb_turno_observ As GroupBox
    Friend WithEvents bt_reserva As Button
    Friend WithEvents dtg_procesos_seleccion As DataGridView

    ''' <summary>
    ''' Public fields have no property logic, so any code holding the form can overwrite them at any
    ''' time.
    ''' </summary>
    Public id_acceso As Integer
    Public _auth_id As String
    Public _permisos As ArrayList
    Public _permisos_cptcn As ArrayList
    Public asunto_ As String
    Public id_asunto_ As Integer
    Public cliente_ As String
    Public id_cliente_ As Integer
    Public formllamador As Form

    ''' <summary>
    ''' None of these fields has an initializer, so the list fields stay Nothing until something
    ''' assigns them.
    ''' </summary>
    Public todosEmpleados As List(Of String)
    Public todos_datos As List(Of String)
    Public todos_puestos As List(Of String)

    ''' <summary>
    ''' Unlike the fields above, this one cannot be set from outside the class, and it holds 0 until
    ''' assigned.
    ''' </summary>
    Private id_proceso_seleccion As Integer

End Class
