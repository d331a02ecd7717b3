' Designer half of a Windows Forms form: it declares the form's controls, which are raised as
' events through WithEvents, along with public and private state fields. It also overrides Dispose
' so that the designer's component container is released before the base form.
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Baja
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cb_causas_baja As ComboBox
    Friend WithEvents tmr_actualizar_bajas As Timer
    Friend WithEvents bt_actualizar_solicitud As Button
    Friend WithEvents bt_eliminar_solicitud As Button
    Friend WithEvents lb_centro_cotizacion_trabajador As Label
    Friend WithEvents tb_centro_cotizacion_empleado As TextBox
    Friend WithEvents bt_anular_baja As Button

    Friend WithEvents gb_otros_destinatarios As GroupBox
    Friend WithEvents tlp_concopia As TableLayoutPanel
    Friend WithEvents bt_anadir_concopia As Button
    Friend WithEvents lb_concopia As Label
    Friend WithEvents tb_concopia As TextBox
    Friend WithEvents tb_rama As TextBox
    Friend WithEvents tb_especialidad As TextBox
    Friend WithEvents tb_puesto As TextBox
    Friend WithEvents gb_log As GroupBox
    Friend WithEvents flp_log As FlowLayoutPanel

    ''' <summary>
    ''' These are public fields, so any code holding the form can read or set them; nothing here
    ''' assigns them, so they stay Nothing or zero until set.
    ''' </summary>
    Public _auth_id As String
    Public id_acceso As Integer
    Public _permisos As ArrayList
    Public _permisos_cptcn As ArrayList

    Private actualizar_bajas As Integer
    Public asunto_ As String
    Public id_asunto_ As Integer
    Public cliente_ As String
    Public id_cliente_ As Integer

    Private list_cc As List(Of String) = New List(Of String) '-> lista concopias

    Public todosEmpleados As List(Of String) 'lista para guardar todos los empleados
    Public todos_datos As List(Of String)

    Public logUI As UILogManager

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the components throws.
        Try
            ' The components are disposed only on an explicit Dispose (disposing True) and only if
            ' the container was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
