<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Listado
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' The container is released only on an explicit Dispose call, not from the finalizer.
            ' It can be Nothing when the form holds no designer components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These public fields are Nothing or 0 until the caller assigns them.
    ''' </summary>
    Public _auth_id As String 'lo introducimos desde proceso al firmarlo como usuario
    Public _permisos As ArrayList ' se establecen los permisos en el form proceso
    Public _permisos_cptcn As ArrayList ' se establecen los permisos en el form proceso
    Public id_asunto_, id_listado, id_cliente_ As Integer
    Public empleado As String
    Public cod_empleado As Integer

    ''' <summary>
    ''' This stays Nothing until assigned, so reading it earlier throws a NullReferenceException.
    ''' </summary>
    Public hsh As Hashtable
    ' ****************************************************
    Public formllamador As Form
    ''' <summary>
    ''' Because this field is private, only this class can set it, and it is 0 until then.
    ''' </summary>
    Private id_proceso_seleccion As Integer
    '***************************************************************************

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
