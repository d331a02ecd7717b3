' Declares the designer-managed part of a Windows form: its group boxes, layout panels, labels,
' date pickers, text boxes, combo boxes, check box and button, plus public fields that any code
' holding the form can set. Dispose releases the designer's component container and then the base
' form.
Imports MySqlConnector
Imports System.Runtime.InteropServices
Imports System.Net.NetworkInformation
Imports System.Drawing.Drawing2D


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Nuevo_Alojamiento
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form dispose even if disposing the container throws.
        Try
            ' The container is disposed only on an explicit Dispose call, and it is Nothing when
            ' the form holds no non-visual components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents gb_hotel As GroupBox
    Friend WithEvents gb_transporte As GroupBox
    Friend WithEvents gb_datos_transporte As GroupBox
    Friend WithEvents gb_regimen_alojamiento As GroupBox
    Friend WithEvents gb_datos_reserva_hotel As GroupBox
    Friend WithEvents gb_gestionado_por As GroupBox
    Friend WithEvents tlp_gestionado_por As TableLayoutPanel
    Friend WithEvents lb_empleado_gestiona As Label
    Friend WithEvents lb_fecha_gestion As Label
    Friend WithEvents DateTimePicker1 As DateTimePicker
    Friend WithEvents tb_gestionado_por As TextBox
    Friend WithEvents gb_Solicitante As GroupBox
    Friend WithEvents tlp_solicitante As TableLayoutPanel
    Friend WithEvents lb_f_solicitud As Label
    Friend WithEvents dtp_f_solicitud As DateTimePicker
    Friend WithEvents tb_solicitante As TextBox
    Friend WithEvents lb_asunto As Label
    Friend WithEvents cb_asunto As ComboBox
    Friend WithEvents lb_solicitante As Label
    Friend WithEvents gb_observaciones As GroupBox
    Friend WithEvents tb_cod_solicitante As TextBox
    Friend WithEvents gb_multiple As GroupBox
    Friend WithEvents bt_limpiar_campos As Button
    Friend WithEvents cb_proceso_seleccion As ComboBox
    Friend WithEvents ck_proceso_seleccion As CheckBox

    Public _auth_id As String
    ''' <summary>
    ''' One Dim with two names gives both names the ArrayList type, and both stay Nothing until
    ''' assigned.
    ''' </summary>
    Public _permisos, _permisos_cptcn As ArrayList
    Public id_asunto_ As Integer
    Public id_cliente_ As Integer

    ''' <summary>
    ''' A class-level Dim makes this field Private.
    ''' </summary>
    Dim municipio As DataTable
End Class
