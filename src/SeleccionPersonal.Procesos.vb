Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports Renci.SshNet
Imports System.Net.Mail
Imports DataGridViewAutoFilter

Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

#Region "CAPTACION"
    ''' <summary>
    ''' Nuevo_proceso asks for a name, reads the Asunto combo from the active split container, and
    ''' stops if any required button still has Tag "0". Otherwise it inserts the process and
    ''' everything hanging from it: active traits, a generic subchapter, the state and the root node
    ''' of the structure tree. It then reloads the captación grid.
    ''' </summary>
    Public Sub Nuevo_proceso(sender As Button, e As EventArgs)


        Dim consultas = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tbc_datos As New TabControl
        tbc_datos = seleccionar_tcinicio(spc_gestion_principal)
        Dim id_tipo_proceso_seleccionado As Integer = 1

        ' InputBox returns an empty string when cancelled, so cancelling and leaving the default
        ' text both stop the process at the check below.
        Dim var_nombpe As String = InputBox("Introduce un nombre válido", "NOMBRE NUEVO", "Introduce nombre")
        Dim var_asuntope As Integer
        Dim sc_principal As New SplitContainer
        sc_principal = seleccinar_splitcontainer_activo()

        Dim tbl_master As New TableLayoutPanel
        ' When there are several TableLayoutPanels, tbl_master ends up as the last one, and only
        ' that one is searched for required buttons. If no combo name contains "Asunto",
        ' var_asuntope stays 0.
        For Each ele As Control In ObtenerControles(Of TableLayoutPanel)(sc_principal.Panel1)
            tbl_master = ele
            For Each combos As Control In ObtenerControles(Of ComboBox)(tbl_master)
                If combos.Name.Contains("Asunto") Then
                    Dim combo_asunto As New ComboBox
                    combo_asunto = combos
                    If combo_asunto.Text = "" Then
                        MsgBox("Asunto no valido. Proceso cancelado")
                        Exit Sub
                    End If
                    var_asuntope = CInt(combo_asunto.SelectedValue)
                End If
            Next
        Next

        If var_nombpe = "" Or var_nombpe = "Introduce nombre" Then
            MsgBox("El nombre introducido o el asunto no es válido, proceso cancelado", , "NOMBRE NUEVO")
            Exit Sub
        Else
            For Each btn As Control In ObtenerControles(Of Button)(tbl_master)
                Dim bot_aux As New Button
                bot_aux = btn
                ' A required button counts as unpressed while its Tag is "0".
                ' caracteristicas_activadas reads only buttons whose Tag is 1.
                If bot_aux.Text = "Inicio" And bot_aux.Tag = "0" Then
                    MsgBox("Pulsar boton Inicio para continuar, proceso cancelado", , "NOMBRE NUEVO")
                    Exit Sub
                ElseIf bot_aux.Text = "fin" And bot_aux.Tag = "0" Then
                    MsgBox("Pulsar boton fin para continuar, proceso cancelado", , "NOMBRE NUEVO")
                    Exit Sub
                ElseIf bot_aux.Text = "Tipo_turnos" And bot_aux.Tag = "0" Then
                    MsgBox("Pulsar boton Tipo_turnos para continuar, proceso cancelado", , "NOMBRE NUEVO")
                    Exit Sub
                ElseIf bot_aux.Text = "Asunto" And bot_aux.Tag = "0" Then
                    MsgBox("Pulsar boton Asunto para continuar, proceso cancelado", , "NOMBRE NUEVO")
                    Exit Sub
                End If
            Next
            ' The returned id is used as id_proceso_seleccion by every insert below, so it must
            ' come first.
            Dim codigo_insertado = consultas.wm_anadir_elemento(id_tipo_proceso_seleccionado, var_nombpe, var_asuntope)
            Dim Data_caracteristicas As New DataTable

            Data_caracteristicas = consultas.GetCaracteristicas(id_tipo_proceso_seleccionado, "1,2,3,4,5,6")

            For Each caracteristica In Data_caracteristicas.Rows
                Dim id_caract = CInt(caracteristica("id_caracteristica"))
                ' Results have the form "id_text", e.g. "7_Madrid". An inactive trait gives "",
                ' and a combo with no value and no text gives "_"; both are skipped. Only the text
                ' up to a second "_" is kept, so "0_a_b" stores "a".
                Dim resultados_caracteristicas = caracteristicas_activadas(CStr(caracteristica("cod_caracteristica")), "crear_panel")
                Dim id_tipos_proceso = CInt(caracteristica("id_tipo_caracteristica"))


                If resultados_caracteristicas = "" Or resultados_caracteristicas = "_" Then
                Else
                    consultas.wm_anadir_caracteristicas(id_tipo_proceso_seleccionado, codigo_insertado, id_caract, CInt(resultados_caracteristicas.Split("_")(0)), resultados_caracteristicas.Split("_")(1), id_tipos_proceso)
                End If
            Next
            ' The name goes into the SQL literal with backslashes and single quotes doubled, so
            ' O'Neil becomes 'generico O''Neil'.
            Dim ge_proce As Integer = consultas.ejecutar_insert("INSERT INTO cptcn_subcapitulos (cod_subcapitulo, id_proceso_seleccion, e_crear, f_crear) VALUES " & vbCrLf &
                                                                "('generico " & var_nombpe.Replace("\", "\\").Replace("'", "''") & "', " & codigo_insertado & ", " & _auth_id & ", Now())")


            consultas.wm_anadir_estado(id_tipo_proceso_seleccionado, codigo_insertado)

            Data_caracteristicas = Nothing

            '' CREADO INICIAL PARA EL ARBOL
            Dim nodo_base = insert_nodo("cptcn_proceso_seleccion", "id_proceso_seleccion", codigo_insertado, 0)

            Dim ns As Integer = consultas.ejecutar_insert("INSERT INTO cptcn_nodo_estructura (id_proceso_seleccion, id_nodo, e_crear, f_crear) VALUES (" & codigo_insertado & ", " & nodo_base & ", " & _auth_id & ", Now())")

            ' actualizar_grid_captacion parses the tab Name before "#" with Integer.Parse, so the
            ' Name must start with a number.
            actualizar_grid_captacion(id_tipo_proceso_seleccionado, tbc_datos.TabPages(tbc_datos.SelectedIndex).Text, tbc_datos.TabPages(tbc_datos.SelectedIndex).Name)
        End If
    End Sub

    ''' <summary>
    ''' Modificar_proceso re-saves every active trait and the state for each selected row of the
    ''' last grid in Panel2 of the active split container.
    ''' </summary>
    Public Sub Modificar_proceso(sender As Button, e As EventArgs)

        Dim consultas = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tbc_datos As New TabControl
        tbc_datos = seleccionar_tcinicio(spc_gestion_principal)
        Const id_tipo_proceso_seleccionado As Integer = 1


        Dim sc_principal As New SplitContainer
        sc_principal = seleccinar_splitcontainer_activo()

        Dim cu_grid As New DataGridView
        For Each grid As Control In ObtenerControles(Of DataGridView)(sc_principal.Panel2)
            If TypeOf grid Is DataGridView Then
                cu_grid = grid
            End If
        Next
        ' If no grid was found, cu_grid is a new grid with no selected rows, and nothing is saved.
        For Each row In cu_grid.SelectedRows
            Dim id_tipo_proceso As Integer = id_tipo_proceso_seleccionado
            Dim id_ele_prosel As Integer = CInt(cu_grid.Rows.Item(row.Index).Cells("id_proceso_seleccion").Value)



            Dim Data_caracteristicas As New DataTable
            Data_caracteristicas = consultas.GetCaracteristicas(id_tipo_proceso, "1,2,3,4,5,6")

            For Each caracteristica In Data_caracteristicas.Rows
                Dim id_caract = CInt(caracteristica("id_caracteristica"))
                Dim resultados_caracteristicas = caracteristicas_activadas(CStr(caracteristica("cod_caracteristica")), "crear_panel")
                Dim id_tipos_proceso = CInt(caracteristica("id_tipo_caracteristica"))

                If resultados_caracteristicas = "" Or resultados_caracteristicas = "_" Then
                Else
                    consultas.wm_anadir_caracteristicas(id_tipo_proceso, id_ele_prosel, id_caract, CInt(resultados_caracteristicas.Split("_")(0)), resultados_caracteristicas.Split("_")(1), id_tipos_proceso)
                    ' Trait 4 is also copied into the process row's id_asunto, using the id part
                    ' of the result.
                    If id_caract = 4 Then '' en caso de ser un asunto actualizamos el asunto
                        consultas.ejecutar_update("UPDATE cptcn_proceso_seleccion SET id_asunto = " & CInt(resultados_caracteristicas.Split("_")(0)) & " WHERE id_proceso_seleccion = " & id_ele_prosel)
                    End If
                End If
            Next
            consultas.wm_anadir_estado(id_tipo_proceso, id_ele_prosel)
            Data_caracteristicas = Nothing

            ' The grid is reloaded once for each selected row, inside the loop.
            actualizar_grid_captacion(id_tipo_proceso, tbc_datos.TabPages(tbc_datos.SelectedIndex).Text, tbc_datos.TabPages(tbc_datos.SelectedIndex).Name)
        Next row
    End Sub

    ''' <summary>
    ''' abrir_proceso_seleccion builds a tab key from the element's tag text and the process code.
    ''' It opens a new tab filled with process data, or selects the tab that already has that key.
    ''' </summary>
    Public Sub abrir_proceso_seleccion(id_elemento_general As Integer, id_proceso_seleccion As Integer, cod_proceso_seleccion As String, id_asunto As Integer)


        Dim consultas = New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        Dim tbc_datos As New TabControl
        tbc_datos = seleccionar_tcinicio(spc_gestion_principal)
        Dim tabla_general As String 'Cogemos la tabla general del elemento general (Proceso_seleccion, historial)
        Dim campo_id As String 'Cogemos el campo ID del elemento general (id_proceso_seleccion, id_historial)
        Dim campo_cod As String 'Cogemos el campo cod del elemento general (cod_proceso_seleccion, cod_historial)

        Dim elemento_general = consultas.consulta_datatable("SELECT * FROM cptcn_elementos_generales WHERE id_elemento_general = " & id_elemento_general)
        For Each ele In elemento_general.Rows
            tabla_general = ele("tabla_elemento_general")
            campo_id = ele("campo_id")
            ' The code column is derived from the id column, e.g. "id_proceso_seleccion" becomes
            ' "cod_proceso_seleccion".
            campo_cod = ele("campo_id").ToString.Replace("id_", "cod_")
        Next
        Dim tag_elemento_general As String = consultas.Gettag_texto(id_elemento_general)
        ' For example, tag "PS" and code "P01" give "PS#P01". The same key is compared with tab
        ' names when the tab already exists.
        Dim tag_proceso_seleccion As String = tag_elemento_general & "#" & cod_proceso_seleccion

        ' For example, asunto 3, element 1 and process 25 give "3#1_25". This is passed to the new
        ' tab and to llenar_datagridview.
        Dim asunto_proceso_seleccion As String = id_asunto & "#" & id_elemento_general & "_" & id_proceso_seleccion

        Dim condicion_tabpage As Integer = existe_pestaña(tag_proceso_seleccion)
        ' A result of 0 leads to creating a new tab; any other value selects the matching existing
        ' tab.
        If condicion_tabpage = 0 Then
            Dim resultados_elemento As New DataTable
            Dim ucts As New SplitContainer

            ' The grid is always filled with element 1's trait query, whatever id_elemento_general
            ' was passed.
            resultados_elemento = consultas.consulta_datatable(consultas.wm_caracteristicas_de_proceso_seleccion(1))
            ucts = añadir_pestaña_tabcontrol(tag_proceso_seleccion, asunto_proceso_seleccion, Me.Tag)
            llenar_datagridview(resultados_elemento, ucts, asunto_proceso_seleccion, 1)

        Else
            For Each tb As TabPage In tbc_datos.TabPages
                If tb.Name = tag_elemento_general & "#" & cod_proceso_seleccion Then
                    tbc_datos.SelectedTab = tb
                End If
            Next
        End If

    End Sub
#End Region


End Class
