' Finds which split container is on the selected tab of the calling form and loads tree data for
' the active process. obtener_arbol_seleccionado uses ObtenerControles to find the "TCInicio" tab
' control in formllamador, stores the split container in spc_activo, and reports whether the
' number before "#" in its name is nonzero. datos_resumen_arbol reads the ids set by the
' constructor.
Imports MySqlConnector
Imports Renci.SshNet
Imports DataGridViewAutoFilter

Public Class Resumenes
#Region "Variables"
    Public _auth_id As String
    Public _permisos As ArrayList
    Public id_asunto As Integer
    Public id_cliente As Integer
    Public _permisos_cptcn As ArrayList
    Public formllamador As Form
    ''' <summary>
    ''' Replaced by obtener_arbol_seleccionado with the last SplitContainer placed directly on the
    ''' selected tab page.
    ''' </summary>
    Public spc_activo As New SplitContainer
    Public id_proceso_activo As Integer
#End Region
    ''' <summary>
    ''' The ids arrive as strings and are converted implicitly to the Integer fields, so a
    ''' non-numeric id throws here.
    ''' </summary>
    Sub New(id_asunto As String, _auth_id As String, id_cliente As String, id_proceso_activo As String, formllamador As Form)
        Me.id_asunto = id_asunto
        Me._auth_id = _auth_id
        Me.id_proceso_activo = id_proceso_activo
        Me.id_cliente = id_cliente
        Me.formllamador = formllamador
    End Sub

    Public Function obtener_arbol_seleccionado() As Boolean
        'Comprobar la ID del tab seleccionado
        Dim id_spc As Integer
        Dim sp As New SeleccionPersonal(id_asunto, _auth_id, id_cliente, _permisos_cptcn)
        Dim pnl_diseño_general As New Panel
        Dim frm_llamador As New SeleccionPersonal
        frm_llamador = New SeleccionPersonal
        pnl_diseño_general = frm_llamador.spc_diseño_general.Panel2
        Dim tcinicio As New TabControl

        ' If more than one TabControl is named "TCInicio", the last one found in depth-first order
        ' is used.
        For Each ctrl As Control In ObtenerControles(Of TabControl)(formllamador)
            If ctrl.Name = "TCInicio" Then
                tcinicio = ctrl
            End If
        Next
        For Each item In tcinicio.TabPages
            Dim tp As TabPage = item
            If tcinicio.TabPages.IndexOf(tp) = tcinicio.SelectedIndex Then
                For Each ctrl In tp.Controls
                    If TypeOf ctrl Is SplitContainer Then
                        spc_activo = ctrl
                    End If
                Next
            End If
        Next
        ' For example, the name "15#abc" gives 15, so the function returns True, while "0#abc"
        ' returns False.
        id_spc = spc_activo.Name.ToString.Split("#")(0)
        If id_spc Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Each match is added before its descendants, so a container comes before the controls nested
    ''' inside it.
    ''' </summary>
    Public Function ObtenerControles(Of T As Control)(contenedor As Control) As List(Of T)
        Dim controles As New List(Of T)()
        ' Recorremos los controles dentro del contenedor
        For Each ctrl As Control In contenedor.Controls
            If TypeOf ctrl Is T Then
                controles.Add(DirectCast(ctrl, T))  ' Convertimos el control al tipo deseado
            End If

            ' Si el control tiene controles anidados, buscamos recursivamente
            controles.AddRange(ObtenerControles(Of T)(ctrl))
        Next

        Return controles
    End Function
    Public Function datos_resumen_arbol() As DataTable
        Dim _ConsultasCaptador As New ConsultasCaptador(id_asunto, _auth_id, id_cliente)
        Dim dt_arbol As New DataTable
        ' Reads id_proceso_activo from the field, which the constructor sets.
        dt_arbol = _ConsultasCaptador.consulta_datatable(_ConsultasCaptador.consulta_arbol(id_proceso_activo))
        Return dt_arbol
    End Function
End Class
