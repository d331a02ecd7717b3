' Opens the personnel-selection modules as forms embedded in tabs of the main tab control, one
' public handler per module. Every handler follows the same path: it reloads the module
' permissions for _auth_id from Panel_Inicio into the shared _permisos_cptcn field, and stops with
' a message if the module's permission key is missing. Otherwise it either creates a tab holding a
' borderless, non-top-level form, or selects the tab already open with that title. Session values
' (_auth_id, _permisos, _permisos_cptcn, id_asunto_, id_cliente_) are copied into a new form
' before Show, but which of them each handler copies differs. The permission key and the tab title
' are separate strings, so one key can guard two tabs.
Imports Renci.SshNet
Imports System.Runtime.InteropServices
Imports DataGridViewAutoFilter
Imports VB = Microsoft.VisualBasic

Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

#Region "Declaraciones"

#End Region
#Region "inicio menu"
    ''' <summary>
    ''' Opens or focuses the training tab, guarded by the key "Formacion". Neither parameter is
    ''' read, so the method can also be called directly with any Button and Nothing for e.
    ''' </summary>
    Public Sub abrir_formacion(ByVal sender As System.Windows.Forms.Button, ByVal e As System.EventArgs)
        Dim ventana As String = "Formacion"
        Dim inicio As New Panel_Inicio
        ' Whatever recuperar_permisos_cptcn returns now replaces the field for the whole form, not
        ' only for this call, so later handlers and the forms it is passed to share this list.
        _permisos_cptcn = inicio.recuperar_permisos_cptcn(_auth_id)
        If _permisos_cptcn.Contains(ventana) Then
            Dim tabcontrol As New TabControl
            ' The page is added to, and in the Else branch searched in, the tab control that
            ' seleccionar_tcinicio picks from spc_gestion_principal.
            tabcontrol = seleccionar_tcinicio(spc_gestion_principal)
            Dim tabPage1 As New TabPage
            Dim cantidad As Integer
            ' existe_pestaña is asked with the bare title. A result of zero creates a new tab; any
            ' other count falls to the Else branch, which looks the tab up by its Text.
            cantidad = existe_pestaña("Formacion")
            If cantidad = 0 Then
                'creamos el tabpage
                tabPage1.Name = "0#Formacion"
                tabPage1.Text = "Formacion"
                ' The page takes this form's Tag, so code reading the page's Tag gets the same
                ' value as the host form.
                tabPage1.Tag = Me.Tag
                tabPage1.Visible = False
                'añadimos el tabpage al tabcontrol
                tabcontrol.TabPages.Add(tabPage1)
                'nos situamos en la nueva pestaña
                tabcontrol.SelectedTab = tabPage1
                '-----------------------------------------
                Dim f As Formacion
                f = New Formacion
                ' TopLevel must be False before the form goes into the page's Controls, because
                ' Windows Forms will not parent a top-level form; with no border it looks like
                ' part of the tab. The five session values are set here, before Show, so they are
                ' already in place when the form's Load event runs.
                f = New Formacion With {
                    .TopLevel = False,
                    .FormBorderStyle = FormBorderStyle.None,
                    ._auth_id = _auth_id,
                    ._permisos = _permisos,
                    ._permisos_cptcn = _permisos_cptcn,
                    .id_asunto_ = id_asunto_,
                    .id_cliente_ = id_cliente_
                }
                ' Adding the form to the page's Controls makes the page its parent, so the form is
                ' disposed along with the page.
                tabPage1.Controls.Add(f)
                f.Show()
                ' Maximizing after Show makes the embedded form fill the tab page's client area,
                ' and Focus then moves keyboard input into it.
                f.WindowState = FormWindowState.Maximized
                f.Focus()
            Else
                ' If several tabs share the title, each is selected in turn and the last one stays
                ' selected. If none matches, the current selection is left as it is and no tab is
                ' created.
                For Each tp As TabPage In tabcontrol.TabPages
                    If tp.Text = "Formacion" Then
                        tabcontrol.SelectedTab = tp
                    End If
                Next
            End If
        Else
            ' Reached only when the permission key is absent; nothing is created or selected.
            MsgBox("No tiene acceso a " & ventana)
        End If
    End Sub


#End Region
#Region "menu"
#Region "configuracion"
    ''' <summary>
    ''' Same flow as abrir_formacion, for the course configurator. Here "Configurador_cursos" is at
    ''' once the permission key, the lookup title and the text searched for.
    ''' </summary>
    Public Sub abrir_configurador_cursos(ByVal sender As System.Windows.Forms.Button, ByVal e As System.EventArgs)
        Dim ventana As String = "Configurador_cursos"
        Dim inicio As New Panel_Inicio
        _permisos_cptcn = inicio.recuperar_permisos_cptcn(_auth_id)
        If _permisos_cptcn.Contains(ventana) Then
            Dim tabcontrol As New TabControl
            tabcontrol = seleccionar_tcinicio(spc_gestion_principal)
            Dim tabPage1 As New TabPage
            Dim cantidad As Integer
            cantidad = existe_pestaña("Configurador_cursos")
            If cantidad = 0 Then
                'creamos el tabpage
                tabPage1.Name = "0#Configurador_cursos"
                tabPage1.Text = "Configurador_cursos"
                tabPage1.Tag = Me.Tag
                tabPage1.Visible = False
                'añadimos el tabpage al tabcontrol
                tabcontrol.TabPages.Add(tabPage1)
                'nos situamos en la nueva pestaña
                tabcontrol.SelectedTab = tabPage1
                '-----------------------------------------
                Dim frm As Configurador_cursos
                frm = New Configurador_cursos
                ' All five session values go in through the initializer, so they are set before
                ' the form is parented or shown.
                frm = New Configurador_cursos With {
                    .TopLevel = False,
                    .FormBorderStyle = FormBorderStyle.None,
                    ._auth_id = _auth_id,
                    ._permisos = _permisos,
                    ._permisos_cptcn = _permisos_cptcn,
                    .id_asunto_ = id_asunto_,
                    .id_cliente_ = id_cliente_
                }
                tabPage1.Controls.Add(frm)
                frm.Show()
                frm.WindowState = FormWindowState.Maximized
                frm.Focus()
            Else
                For Each tp As TabPage In tabcontrol.TabPages
                    ' The match is on Text exactly as written at creation; the Name with its "0#"
                    ' prefix is not compared.
                    If tp.Text = "Configurador_cursos" Then
                        tabcontrol.SelectedTab = tp
                    End If
                Next
            End If
        Else
            MsgBox("No tiene acceso a " & ventana)
        End If
    End Sub
    ''' <summary>
    ''' Opens the accommodation form under the key and title "Alojamientos". Unlike the two handlers
    ''' above, it assigns the session values after adding the form to the page, but still before
    ''' Show.
    ''' </summary>
    Public Sub abrir_alojamientos(ByVal sender As System.Windows.Forms.Button, ByVal e As System.EventArgs)
        Dim ventana As String = "Alojamientos"
        Dim inicio As New Panel_Inicio
        _permisos_cptcn = inicio.recuperar_permisos_cptcn(_auth_id)
        If _permisos_cptcn.Contains(ventana) Then
            Dim tabcontrol As New TabControl
            tabcontrol = seleccionar_tcinicio(spc_gestion_principal)
            Dim tabPage1 As New TabPage
            Dim cantidad As Integer
            cantidad = existe_pestaña("Alojamientos")
            If cantidad = 0 Then
                'creamos el tabpage
                tabPage1.Name = "0#Alojamientos"
                tabPage1.Text = "Alojamientos"
                tabPage1.Tag = Me.Tag
                tabPage1.Visible = False
                'añadimos el tabpage al tabcontrol
                tabcontrol.TabPages.Add(tabPage1)
                'nos situamos en la nueva pestaña
                tabcontrol.SelectedTab = tabPage1
                '-----------------------------------------
                Dim nuevo_alojamiento As Nuevo_Alojamiento
                nuevo_alojamiento = New Nuevo_Alojamiento
                ' Only the embedding properties are set in the initializer. Moving the assignments
                ' below Show would leave them unset while the form's Load event runs.
                nuevo_alojamiento = New Nuevo_Alojamiento With {
                    .TopLevel = False,
                    .FormBorderStyle = FormBorderStyle.None
                }
                tabPage1.Controls.Add(nuevo_alojamiento)

                ' All five values are handed over, including the permission list reloaded at the
                ' top of this call.
                nuevo_alojamiento._auth_id = _auth_id
                nuevo_alojamiento._permisos = _permisos
                nuevo_alojamiento._permisos_cptcn = _permisos_cptcn
                nuevo_alojamiento.id_asunto_ = id_asunto_
                nuevo_alojamiento.id_cliente_ = id_cliente_

                nuevo_alojamiento.Show()
                nuevo_alojamiento.WindowState = FormWindowState.Maximized
                nuevo_alojamiento.Focus()
            Else
                For Each tp As TabPage In tabcontrol.TabPages
                    If tp.Text = "Alojamientos" Then
                        tabcontrol.SelectedTab = tp
                    End If
                Next
            End If
        Else
            MsgBox("No tiene acceso a " & ventana)
        End If
    End Sub
    ''' <summary>
    ''' Opens the vehicles form, guarded by "Vehiculos". It is the only handler here that passes no
    ''' session values, so the Vehiculos form keeps whatever values its own fields start with.
    ''' </summary>
    Public Sub abrir_Vehiculos(ByVal sender As System.Windows.Forms.Button, ByVal e As System.EventArgs)
        Dim ventana As String = "Vehiculos"
        Dim inicio As New Panel_Inicio
        _permisos_cptcn = inicio.recuperar_permisos_cptcn(_auth_id)
        If _permisos_cptcn.Contains(ventana) Then
            Dim tabcontrol As New TabControl
            tabcontrol = seleccionar_tcinicio(spc_gestion_principal)
            Dim tabPage1 As New TabPage
            Dim cantidad As Integer
            cantidad = existe_pestaña("Vehiculos")
            If cantidad = 0 Then
                'creamos el tabpage
                tabPage1.Name = "0#Vehiculos"
                tabPage1.Text = "Vehiculos"
                tabPage1.Tag = Me.Tag
                tabPage1.Visible = False
                'añadimos el tabpage al tabcontrol
                tabcontrol.TabPages.Add(tabPage1)
                'nos situamos en la nueva pestaña
                tabcontrol.SelectedTab = tabPage1
                '-----------------------------------------
                Dim frm As Vehiculos
                frm = New Vehiculos
                frm = New Vehiculos With {
                    .TopLevel = False,
                    .FormBorderStyle = FormBorderStyle.None
                }
                ' The form is parented and shown straight after creation; none of _auth_id,
                ' _permisos or the client and matter ids reach it from here.
                tabPage1.Controls.Add(frm)
                frm.Show()
                frm.WindowState = FormWindowState.Maximized
                frm.Focus()
            Else
                For Each tp As TabPage In tabcontrol.TabPages
                    If tp.Text = "Vehiculos" Then
                        ' No tab is created in this branch, even if the search finds nothing.
                        tabcontrol.SelectedTab = tp
                    End If
                Next
            End If
        Else
            MsgBox("No tiene acceso a " & ventana)
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Opens the registrations tab. Its permission key "Altas y Bajas" differs from the tab title
    ''' "Altas" and is shared with abrir_bajas. A list containing "Altas y Bajas" opens both tabs,
    ''' and a list without it blocks both.
    ''' </summary>
    Public Sub abrir_altas(ByVal sender As System.Windows.Forms.Button, ByVal e As System.EventArgs)
        Dim ventana As String = "Altas y Bajas"
        Dim inicio As New Panel_Inicio
        _permisos_cptcn = inicio.recuperar_permisos_cptcn(_auth_id)
        If _permisos_cptcn.Contains(ventana) Then
            Dim tabcontrol As New TabControl
            tabcontrol = seleccionar_tcinicio(spc_gestion_principal)
            Dim tabPage1 As New TabPage
            Dim cantidad As Integer
            ' The lookup uses the title "Altas", not the permission key, and the Else search below
            ' must use the same text.
            cantidad = existe_pestaña("Altas")
            If cantidad = 0 Then
                'creamos el tabpage
                tabPage1.Name = "0#Altas"
                tabPage1.Text = "Altas"
                tabPage1.Tag = Me.Tag
                tabPage1.Visible = False
                'añadimos el tabpage al tabcontrol
                tabcontrol.TabPages.Add(tabPage1)
                'nos situamos en la nueva pestaña
                tabcontrol.SelectedTab = tabPage1
                '-----------------------------------------
                Dim frm As Alta
                frm = New Alta
                frm = New Alta With {
                    .TopLevel = False,
                    .FormBorderStyle = FormBorderStyle.None
                }
                tabPage1.Controls.Add(frm)
                ' Alta receives the user id, the general permissions and the matter and client
                ' ids, but not _permisos_cptcn.
                frm._auth_id = _auth_id
                frm._permisos = _permisos
                frm.id_asunto_ = id_asunto_
                frm.id_cliente_ = id_cliente_
                frm.Show()
                frm.WindowState = FormWindowState.Maximized
                frm.Focus()
            Else
                For Each tp As TabPage In tabcontrol.TabPages
                    If tp.Text = "Altas" Then
                        ' With tabs "Altas" and "Bajas" both open, this loop selects only "Altas".
                        tabcontrol.SelectedTab = tp
                    End If
                Next
            End If
        Else
            MsgBox("No tiene acceso a " & ventana)
        End If
    End Sub
    ''' <summary>
    ''' Mirror of abrir_altas for the Baja form under the tab "Bajas". With "Altas" already open,
    ''' this still goes through its own lookup of "Bajas", so the two tabs are tracked apart even
    ''' though one key guards both.
    ''' </summary>
    Public Sub abrir_bajas(ByVal sender As System.Windows.Forms.Button, ByVal e As System.EventArgs)
        Dim ventana As String = "Altas y Bajas"
        Dim inicio As New Panel_Inicio
        _permisos_cptcn = inicio.recuperar_permisos_cptcn(_auth_id)
        If _permisos_cptcn.Contains(ventana) Then
            Dim tabcontrol As New TabControl
            tabcontrol = seleccionar_tcinicio(spc_gestion_principal)
            Dim tabPage1 As New TabPage
            Dim cantidad As Integer
            cantidad = existe_pestaña("Bajas")
            If cantidad = 0 Then
                'creamos el tabpage
                tabPage1.Name = "0#Bajas"
                tabPage1.Text = "Bajas"
                tabPage1.Tag = Me.Tag
                tabPage1.Visible = False
                'añadimos el tabpage al tabcontrol
                tabcontrol.TabPages.Add(tabPage1)
                'nos situamos en la nueva pestaña
                tabcontrol.SelectedTab = tabPage1
                '-----------------------------------------
                Dim frm As Baja
                frm = New Baja
                frm = New Baja With {
                    .TopLevel = False,
                    .FormBorderStyle = FormBorderStyle.None
                }
                tabPage1.Controls.Add(frm)
                ' Same four values as Alta; _permisos_cptcn is not passed.
                frm._auth_id = _auth_id
                frm._permisos = _permisos
                frm.id_asunto_ = id_asunto_
                frm.id_cliente_ = id_cliente_
                frm.Show()
                frm.WindowState = FormWindowState.Maximized
                frm.Focus()
            Else
                For Each tp As TabPage In tabcontrol.TabPages
                    If tp.Text = "Bajas" Then
                        ' Only the tab whose Text is exactly "Bajas" is selected here.
                        tabcontrol.SelectedTab = tp
                    End If
                Next
            End If
        Else
            MsgBox("No tiene acceso a " & ventana)
        End If
    End Sub
    ''' <summary>
    ''' Opens the incidents form; the permission key and the tab title are both "Incidencias".
    ''' </summary>
    Public Sub abrir_incidencias(ByVal sender As System.Windows.Forms.Button, ByVal e As System.EventArgs)
        Dim ventana As String = "Incidencias"
        Dim inicio As New Panel_Inicio
        _permisos_cptcn = inicio.recuperar_permisos_cptcn(_auth_id)
        If _permisos_cptcn.Contains(ventana) Then
            Dim tabcontrol As New TabControl
            tabcontrol = seleccionar_tcinicio(spc_gestion_principal)
            Dim tabPage1 As New TabPage
            Dim cantidad As Integer
            cantidad = existe_pestaña("Incidencias")
            If cantidad = 0 Then
                'creamos el tabpage
                tabPage1.Name = "0#Incidencias"
                tabPage1.Text = "Incidencias"
                tabPage1.Tag = Me.Tag
                tabPage1.Visible = False
                'añadimos el tabpage al tabcontrol
                tabcontrol.TabPages.Add(tabPage1)
                'nos situamos en la nueva pestaña
                tabcontrol.SelectedTab = tabPage1
                '-----------------------------------------
                Dim frm As Incidencias
                frm = New Incidencias
                frm = New Incidencias With {
                    .TopLevel = False,
                    .FormBorderStyle = FormBorderStyle.None
                }
                tabPage1.Controls.Add(frm)
                frm._auth_id = _auth_id
                frm._permisos = _permisos
                frm.id_asunto_ = id_asunto_
                frm.id_cliente_ = id_cliente_
                ' Incidencias also receives the reloaded module permission list. It is set last,
                ' but still before Show.
                frm._permisos_cptcn = _permisos_cptcn
                frm.Show()
                frm.WindowState = FormWindowState.Maximized
                frm.Focus()
            Else
                For Each tp As TabPage In tabcontrol.TabPages
                    If tp.Text = "Incidencias" Then
                        tabcontrol.SelectedTab = tp
                    End If
                Next
            End If
        Else
            MsgBox("No tiene acceso a " & ventana)
        End If
    End Sub
    ''' <summary>
    ''' Opens the call-lookup form. The permission key "Consultar Llamadas" differs from the tab
    ''' title "Consultas_llamadas": the key only gates access, while the title drives the lookup,
    ''' the Name, the Text and the Else search.
    ''' </summary>
    Public Sub abrir_consulta_llamadas(ByVal sender As System.Windows.Forms.Button, ByVal e As System.EventArgs)
        Dim ventana As String = "Consultar Llamadas"
        Dim inicio As New Panel_Inicio
        _permisos_cptcn = inicio.recuperar_permisos_cptcn(_auth_id)
        If _permisos_cptcn.Contains(ventana) Then
            Dim tabcontrol As New TabControl
            tabcontrol = seleccionar_tcinicio(spc_gestion_principal)
            Dim tabPage1 As New TabPage
            Dim cantidad As Integer
            ' This lookup, and the loop in the Else branch, both use the title and not the
            ' permission key.
            cantidad = existe_pestaña("Consultas_llamadas")
            If cantidad = 0 Then
                'creamos el tabpage
                tabPage1.Name = "0#Consultas_llamadas"
                tabPage1.Text = "Consultas_llamadas"
                tabPage1.Tag = Me.Tag
                tabPage1.Visible = False
                'añadimos el tabpage al tabcontrol
                tabcontrol.TabPages.Add(tabPage1)
                'nos situamos en la nueva pestaña
                tabcontrol.SelectedTab = tabPage1
                '-----------------------------------------
                Dim frm As Consultas_llamadas
                frm = New Consultas_llamadas
                frm = New Consultas_llamadas With {
                    .TopLevel = False,
                    .FormBorderStyle = FormBorderStyle.None
                }
                tabPage1.Controls.Add(frm)
                frm._auth_id = _auth_id
                frm._permisos = _permisos
                frm.id_asunto_ = id_asunto_
                frm.id_cliente_ = id_cliente_
                frm.Show()
                frm.WindowState = FormWindowState.Maximized
                frm.Focus()
            Else
                For Each tp As TabPage In tabcontrol.TabPages
                    If tp.Text = "Consultas_llamadas" Then
                        tabcontrol.SelectedTab = tp
                    End If
                Next
            End If
        Else
            MsgBox("No tiene acceso a " & ventana)
        End If
    End Sub
    ''' <summary>
    ''' Opens the notes form. The permission key is "BlockNotas" with a capital B, while the lookup,
    ''' Name, Text and Else search all use "blockNotas". Keep those four title strings identical
    ''' when changing any of them.
    ''' </summary>
    Public Sub abrir_blockk_notas(ByVal sender As System.Windows.Forms.Button, ByVal e As System.EventArgs)
        Dim ventana As String = "BlockNotas"
        Dim inicio As New Panel_Inicio
        _permisos_cptcn = inicio.recuperar_permisos_cptcn(_auth_id)
        If _permisos_cptcn.Contains(ventana) Then
            Dim tabcontrol As New TabControl
            tabcontrol = seleccionar_tcinicio(spc_gestion_principal)
            Dim tabPage1 As New TabPage
            Dim cantidad As Integer
            cantidad = existe_pestaña("blockNotas")
            If cantidad = 0 Then
                'creamos el tabpage
                tabPage1.Name = "0#blockNotas"
                tabPage1.Text = "blockNotas"
                tabPage1.Tag = Me.Tag
                tabPage1.Visible = False
                'añadimos el tabpage al tabcontrol
                tabcontrol.TabPages.Add(tabPage1)
                'nos situamos en la nueva pestaña
                tabcontrol.SelectedTab = tabPage1
                '-----------------------------------------
                Dim frm As blockNotas
                frm = New blockNotas
                frm = New blockNotas With {
                    .TopLevel = False,
                    .FormBorderStyle = FormBorderStyle.None
                }
                tabPage1.Controls.Add(frm)
                ' The form gets four session values and no _permisos_cptcn.
                frm._auth_id = _auth_id
                frm._permisos = _permisos
                frm.id_asunto_ = id_asunto_
                frm.id_cliente_ = id_cliente_
                frm.Show()
                frm.WindowState = FormWindowState.Maximized
                frm.Focus()
            Else
                For Each tp As TabPage In tabcontrol.TabPages
                    If tp.Text = "blockNotas" Then
                        ' Compared against "blockNotas", the Text given at creation, not against
                        ' the permission key.
                        tabcontrol.SelectedTab = tp
                    End If
                Next
            End If
        Else
            MsgBox("No tiene acceso a " & ventana)
        End If
    End Sub
    ''' <summary>
    ''' Opens the Consultas_reservas form under "Consultar Personal Disponible". Here the permission
    ''' key, the lookup, the Name suffix and the Text are all that same string, spaces included.
    ''' </summary>
    Public Sub abrir_consulta_reservas(ByVal sender As System.Windows.Forms.Button, ByVal e As System.EventArgs)
        Dim ventana As String = "Consultar Personal Disponible"
        Dim inicio As New Panel_Inicio
        _permisos_cptcn = inicio.recuperar_permisos_cptcn(_auth_id)
        If _permisos_cptcn.Contains(ventana) Then
            Dim tabcontrol As New TabControl
            tabcontrol = seleccionar_tcinicio(spc_gestion_principal)
            Dim tabPage1 As New TabPage
            Dim cantidad As Integer
            cantidad = existe_pestaña("Consultar Personal Disponible")
            If cantidad = 0 Then
                'creamos el tabpage
                tabPage1.Name = "0#Consultar Personal Disponible"
                tabPage1.Text = "Consultar Personal Disponible"
                tabPage1.Tag = Me.Tag
                tabPage1.Visible = False
                'añadimos el tabpage al tabcontrol
                tabcontrol.TabPages.Add(tabPage1)
                'nos situamos en la nueva pestaña
                tabcontrol.SelectedTab = tabPage1
                '-----------------------------------------
                Dim frm As Consultas_reservas
                frm = New Consultas_reservas
                frm = New Consultas_reservas With {
                    .TopLevel = False,
                    .FormBorderStyle = FormBorderStyle.None
                }
                tabPage1.Controls.Add(frm)
                ' Like Alta and Baja, this form gets four session values and no _permisos_cptcn.
                frm._auth_id = _auth_id
                frm._permisos = _permisos
                frm.id_asunto_ = id_asunto_
                frm.id_cliente_ = id_cliente_
                frm.Show()
                frm.WindowState = FormWindowState.Maximized
                frm.Focus()
            Else
                For Each tp As TabPage In tabcontrol.TabPages
                    If tp.Text = "Consultar Personal Disponible" Then
                        ' The spaces in the title are part of the match, so this text must equal
                        ' the Text set at creation.
                        tabcontrol.SelectedTab = tp
                    End If
                Next
            End If
        Else
            MsgBox("No tiene acceso a " & ventana)
        End If
    End Sub
    ''' <summary>
    ''' Opens the scores form under the key and title "Puntuaciones". It passes all five session
    ''' values after parenting and before Show.
    ''' </summary>
    Public Sub abrir_puntuaciones(ByVal sender As System.Windows.Forms.Button, ByVal e As System.EventArgs)
        Dim ventana As String = "Puntuaciones"
        Dim inicio As New Panel_Inicio
        _permisos_cptcn = inicio.recuperar_permisos_cptcn(_auth_id)
        If _permisos_cptcn.Contains(ventana) Then
            Dim tabcontrol As New TabControl
            tabcontrol = seleccionar_tcinicio(spc_gestion_principal)
            Dim tabPage1 As New TabPage
            Dim cantidad As Integer
            cantidad = existe_pestaña("Puntuaciones")
            If cantidad = 0 Then
                'creamos el tabpage
                tabPage1.Name = "0#Puntuaciones"
                tabPage1.Text = "Puntuaciones"
                tabPage1.Tag = Me.Tag
                tabPage1.Visible = False
                'añadimos el tabpage al tabcontrol
                tabcontrol.TabPages.Add(tabPage1)
                'nos situamos en la nueva pestaña
                tabcontrol.SelectedTab = tabPage1
                '-----------------------------------------
                Dim frm As Puntuaciones
                frm = New Puntuaciones
                frm = New Puntuaciones With {
                    .TopLevel = False,
                    .FormBorderStyle = FormBorderStyle.None
                }
                tabPage1.Controls.Add(frm)
                frm._auth_id = _auth_id
                frm._permisos = _permisos
                ' The permission list passed here is the one just reloaded, so the form sees the
                ' same list that let it open.
                frm._permisos_cptcn = _permisos_cptcn
                frm.id_asunto_ = id_asunto_
                frm.id_cliente_ = id_cliente_
                frm.Show()
                frm.WindowState = FormWindowState.Maximized
                frm.Focus()
            Else
                For Each tp As TabPage In tabcontrol.TabPages
                    If tp.Text = "Puntuaciones" Then
                        tabcontrol.SelectedTab = tp
                    End If
                Next
            End If
        Else
            MsgBox("No tiene acceso a " & ventana)
        End If
    End Sub
    ''' <summary>
    ''' Opens the permissions form. Access depends on "Permisos" being in the reloaded list, and the
    ''' form receives that same list in _permisos_cptcn.
    ''' </summary>
    Public Sub abrir_permisos(ByVal sender As System.Windows.Forms.Button, ByVal e As System.EventArgs)
        Dim ventana As String = "Permisos"
        Dim inicio As New Panel_Inicio
        _permisos_cptcn = inicio.recuperar_permisos_cptcn(_auth_id)
        If _permisos_cptcn.Contains(ventana) Then
            Dim tabcontrol As New TabControl
            tabcontrol = seleccionar_tcinicio(spc_gestion_principal)
            Dim tabPage1 As New TabPage
            Dim cantidad As Integer
            cantidad = existe_pestaña("Permisos")
            If cantidad = 0 Then
                'creamos el tabpage
                tabPage1.Name = "0#Permisos"
                tabPage1.Text = "Permisos"
                tabPage1.Tag = Me.Tag
                tabPage1.Visible = False
                'añadimos el tabpage al tabcontrol
                tabcontrol.TabPages.Add(tabPage1)
                'nos situamos en la nueva pestaña
                tabcontrol.SelectedTab = tabPage1
                '-----------------------------------------
                Dim frm As Permisos
                frm = New Permisos
                frm = New Permisos With {
                    .TopLevel = False,
                    .FormBorderStyle = FormBorderStyle.None
                }
                tabPage1.Controls.Add(frm)
                frm._auth_id = _auth_id
                frm._permisos = _permisos
                ' The form gets the list loaded at the top of this call, so it holds exactly the
                ' permissions that let it open.
                frm._permisos_cptcn = _permisos_cptcn
                frm.id_asunto_ = id_asunto_
                frm.id_cliente_ = id_cliente_
                frm.Show()
                frm.WindowState = FormWindowState.Maximized
                frm.Focus()
            Else
                For Each tp As TabPage In tabcontrol.TabPages
                    If tp.Text = "Permisos" Then
                        tabcontrol.SelectedTab = tp
                    End If
                Next
            End If
        Else
            ' The message names the permission key, which for this handler is also the tab title.
            MsgBox("No tiene acceso a " & ventana)
        End If
    End Sub
#End Region
End Class
