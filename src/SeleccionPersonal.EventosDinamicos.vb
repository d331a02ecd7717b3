' Handles events for controls built at runtime on the selection form. The generic dispatchers read
' a control's Tag or Name and invoke the form member of that name through CallByName, so the
' wiring only works if a public member with that exact name exists. acciones_procesos_inicio
' checks the "Procesos" permission, toggles the visible flag of the selected process rows in the
' active split container's grid, and then rebinds that grid. The two tab-closing handlers share
' one convention: after any removal, each page's TabIndex is renumbered to its position, and
' cerrar_pestaña relies on this to find the selected page.
Imports System
Imports MySqlConnector
Imports Renci.SshNet
Imports System.DirectoryServices
Imports DataGridViewAutoFilter
Imports System.Drawing.Drawing2D


Partial Public Class SeleccionPersonal
  Inherits System.Windows.Forms.Form

  'Permisos

  Public Sub acciones_procesos_inicio(sender As Object, e As EventArgs)
    Dim nombre_permiso_consultado_ As String = "Procesos"
    ' Permission names are matched exactly against _permisos_cptcn, and a missing entry stops the
    ' handler before any database access.
    Dim existe_permiso As Boolean = _permisos_cptcn.Contains(nombre_permiso_consultado_)
    If existe_permiso = False Then
      MsgBox("No tiene acceso a " + nombre_permiso_consultado_)
      Exit Sub
    End If

    Dim objecto_acceso_datos_cptcn = New ConsultasCaptador(Me.id_asunto_, Me._auth_id, Me.id_cliente_)
    Dim boton_presionado As New Button
    boton_presionado = sender
    Dim objetivo_split_panel As New SplitContainer
    objetivo_split_panel = seleccinar_splitcontainer_activo()
    Dim DGV_ventas_ As New DataGridView
    ' The loop keeps the last DataGridView found in Panel2, so with several grids only the final
    ' one is acted on; with none, the blank grid created above is used and the selection loops do
    ' nothing.
    For Each d In ObtenerControles(Of DataGridView)(objetivo_split_panel.Panel2)
      DGV_ventas_ = d
    Next

    Dim lista_procesos_dt As New DataTable
    Dim lista_procesos_venta_bs As New BindingSource
    lista_procesos_venta_bs.DataSource = lista_procesos_dt

    ' The button's Name picks the action, and a name not listed here falls through without loading
    ' anything.
    Select Case boton_presionado.Name
      Case "bt_cerrar_proceso"
        ' Each selected row gets its own update setting visible to '0', after which the grid is
        ' reloaded with the argument 1 query, the same one bt_ver_procesos_abiertos uses.
        For Each row In DGV_ventas_.SelectedRows
          Dim index = row.Index
          Dim id_proceso As Integer = DGV_ventas_.Rows(index).Cells("id_proceso_seleccion").Value
          objecto_acceso_datos_cptcn.ejecutar_update("UPDATE cptcn_proceso_seleccion SET visible = '0' WHERE id_proceso_seleccion = " & id_proceso)
        Next
        'Entoces agregamos la logica para buscar las ventas con estatus activo
        lista_procesos_dt = objecto_acceso_datos_cptcn.consulta_datatable(objecto_acceso_datos_cptcn.wm_caracteristicas_de_proceso_seleccion(1))
        lista_procesos_venta_bs.DataSource = lista_procesos_dt
        DGV_ventas_.DataSource = lista_procesos_venta_bs

      Case "bt_ver_procesos_cerrados"
        lista_procesos_dt = objecto_acceso_datos_cptcn.consulta_datatable(objecto_acceso_datos_cptcn.wm_caracteristicas_de_proceso_seleccion(0))
        lista_procesos_venta_bs.DataSource = lista_procesos_dt
        DGV_ventas_.DataSource = lista_procesos_venta_bs

      Case "bt_abrir_proceso"
        ' This mirrors closing: each selected row gets visible '1', then the grid is reloaded with
        ' the argument 0 query used by bt_ver_procesos_cerrados.
        For Each row In DGV_ventas_.SelectedRows
          Dim index = row.Index
          Dim id_proceso As Integer = DGV_ventas_.Rows(index).Cells("id_proceso_seleccion").Value
          objecto_acceso_datos_cptcn.ejecutar_update("UPDATE cptcn_proceso_seleccion SET visible = '1' WHERE id_proceso_seleccion = " & id_proceso)
        Next
        'Entoces agregamos la logica para buscar las ventas con estatus cerrdo
        lista_procesos_dt = objecto_acceso_datos_cptcn.consulta_datatable(objecto_acceso_datos_cptcn.wm_caracteristicas_de_proceso_seleccion(0))
        lista_procesos_venta_bs.DataSource = lista_procesos_dt
        DGV_ventas_.DataSource = lista_procesos_venta_bs

      Case "bt_ver_procesos_abiertos"
        lista_procesos_dt = objecto_acceso_datos_cptcn.consulta_datatable(objecto_acceso_datos_cptcn.wm_caracteristicas_de_proceso_seleccion(1))
        lista_procesos_venta_bs.DataSource = lista_procesos_dt
        DGV_ventas_.DataSource = lista_procesos_venta_bs

    End Select
  End Sub

  Public Sub cerrar_tabpage(sender As Object, e As MouseEventArgs)
    Dim tcinicio_ As TabControl = sender
    Dim contador As Integer
    For contador = 0 To tcinicio_.TabPages.Count - 1 Step 1
      ' The close hot spot is a 20-by-20 square at the top-left corner of each tab header, tested
      ' against the mouse location.
      Dim r As Rectangle = tcinicio_.GetTabRect(contador)
      Dim closeImage = New Rectangle(r.Left, r.Top, 20, 20)
      If closeImage.Contains(e.Location) Then
        ' The first page is never closed, whatever was clicked.
        If tcinicio_.TabPages.IndexOf(tcinicio_.TabPages(contador)) = 0 Then
        Else
          tcinicio_.TabPages.RemoveAt(contador)
          Dim contador_titulo As Integer = 0
          ' TabIndex is renumbered to match position; for example, closing tab 2 of four leaves
          ' three pages with TabIndex 0, 1 and 2, and SelectedIndex becomes 2, the last page.
          For Each pagina As TabPage In tcinicio_.TabPages
            pagina.TabIndex = contador_titulo
            contador_titulo = contador_titulo + 1
          Next
          tcinicio_.SelectedIndex = contador_titulo - 1
          Exit For
        End If
      End If
    Next
  End Sub

  Public Sub asignar_evento_dinamico_button(sender As Object, e As EventArgs)
    Dim boton_presionado As Button = sender
    Dim funcion_a_buscar_ As String = boton_presionado.Tag
    ' CallByName looks up the member named in Tag at runtime and passes sender and e, so a Tag
    ' with no matching member only fails when the control is used.
    CallByName(Me, funcion_a_buscar_, CallType.Get, sender, e)
  End Sub
  Public Sub asignar_evento_dinamico_button_name(sender As Object, e As EventArgs)
    Dim boton_presionado As Button = sender
    Dim funcion_a_buscar_ As String = boton_presionado.Name
    CallByName(Me, funcion_a_buscar_, CallType.Get, sender, e)
  End Sub
  Public Sub asignar_evento_dinamico_combobox(sender As Object, e As EventArgs)
    Dim objeto_presionado As ComboBox = sender
    Dim funcion_a_buscar_ As String = objeto_presionado.Tag
    CallByName(Me, funcion_a_buscar_, CallType.Get, sender, e)
  End Sub
  Public Sub asignar_evento_dinamico_textbox(sender As Object, e As EventArgs)
    Dim objeto_presionado As TextBox = sender
    Dim funcion_a_buscar_ As String = objeto_presionado.Tag
    CallByName(Me, funcion_a_buscar_, CallType.Get, sender, e)
  End Sub
  Public Sub asignar_evento_dinamico_datetimepicker(sender As Object, e As EventArgs)
    Dim objeto_presionado As DateTimePicker = sender
    Dim funcion_a_buscar_ As String = objeto_presionado.Tag
    CallByName(Me, funcion_a_buscar_, CallType.Get, sender, e)
  End Sub
  Public Sub asignar_evento_dinamico_submenu_sin_tabpage(sender As Object, e As EventArgs)
    Dim boton_presionado As Button = sender
    Dim funcion_a_buscar_ As String = boton_presionado.Tag
    ' Both submenu dispatchers call a fixed member name regardless of the button's Tag.
    CallByName(Me, "crear_panel_submenu_sin_tabpage", CallType.Get, sender, e)
  End Sub
  Public Sub asignar_evento_dinamico_submenu_con_tabpage(sender As Object, e As EventArgs)
    Dim boton_presionado As Button = sender
    Dim funcion_a_buscar_ As String = boton_presionado.Tag
    CallByName(Me, "crear_panel_submenu_con_tabpage", CallType.Get, sender, e)
  End Sub

  Public Sub cerrar_pestaña(sender As Button, e As EventArgs)
    Dim this_tcinicio_ As New TabControl
    this_tcinicio_ = seleccionar_tcinicio(Me.spc_gestion_principal)
    For Each pagina_ As TabPage In this_tcinicio_.TabPages
      Dim pagina_visible_ = pagina_
      ' Matching works because TabIndex is kept equal to each page's position, and the
      ' SelectedIndex 0 test keeps the first page from being removed.
      If pagina_visible_.TabIndex = this_tcinicio_.SelectedIndex And this_tcinicio_.SelectedIndex <> 0 Then
        this_tcinicio_.TabPages.Remove(pagina_)
      End If
    Next
    Dim contador_titulo As Integer = 0
    For Each pagina As TabPage In this_tcinicio_.TabPages
      pagina.TabIndex = contador_titulo
      contador_titulo = contador_titulo + 1
    Next
    ' Selection moves to the last remaining page; three pages left gives index 2.
    this_tcinicio_.SelectedIndex = contador_titulo - 1
  End Sub
End Class
