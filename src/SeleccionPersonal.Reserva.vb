Imports System.ComponentModel
Imports System.DirectoryServices
Imports System.Threading

Imports MySql.Data.MySqlClient
Imports System.Net.Security
Imports DataGridViewAutoFilter

Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form

#Region "Menu"

    ''' <summary>
    ''' Builds the change that a listing button applies, as a Hashtable with a single entry chosen
    ''' by tag_button: tags 1 and 2 give a fixed "confirmado" value, 3 takes the zone typed in the
    ''' panel's text box, 4 and 5 take the panel's date, and 6 flips the listing's stored
    ''' "incorporado" flag. Any other tag returns an empty table.
    ''' </summary>
    Public Function hsh_valores_botones_listado(tag_button As Integer, id_listado As Integer, tlp As TableLayoutPanel) As Hashtable

        ' Only the tag 6 case uses this query helper.
        Dim cls_puente As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)

        Dim hsh_valores_btn As New Hashtable

        ' These start as new, unattached controls. If the panel holds no TextBox or
        ' DateTimePicker, the cases below read these defaults instead of failing on Nothing.
        Dim txt_busqueda As New TextBox
        Dim dtp_busqueda As New DateTimePicker


        ' Each loop keeps only the last control of its type that ObtenerControles yields, so the
        ' panel is expected to hold one of each.
        For Each ctrl As TextBox In ObtenerControles(Of TextBox)(tlp)

            txt_busqueda = ctrl

        Next
        For Each ctrl As DateTimePicker In ObtenerControles(Of DateTimePicker)(tlp)

            dtp_busqueda = ctrl

        Next

        Select Case tag_button

            Case 1 ' CONFIRMADO

                hsh_valores_btn.Add("confirmado", "Confirmado")

            Case 2 ' PENDIENTE

                hsh_valores_btn.Add("confirmado", "Pendiente")

            Case 3 ' ZONA

                Dim zona As String = txt_busqueda.Text
                ' A blank or whitespace-only zone is sent as the marker "valor_nulo" instead of an
                ' empty string. Any other text is passed as typed, without trimming.
                If zona.Trim.Length = 0 Then
                    zona = "valor_nulo"
                End If

                hsh_valores_btn.Add("zona", zona)

            Case 4 ' INICIO NEGOCIACION

                ' A chosen date is formatted year first with a zero-padded month and day
                ' (yyyy-MM-dd).
                Dim inicio As String = IIf(dtp_busqueda.Text = "", dtp_busqueda.MinDate, dtp_busqueda.Value.ToString("yyyy-MM-dd"))

                ' This check overrides whatever the IIf chose, so an empty picker always yields ""
                ' and the MinDate branch never reaches the table.
                If dtp_busqueda.Text = "" Then
                    inicio = ""
                End If

                hsh_valores_btn.Add("inicio", inicio)

            Case 5 ' FIN NEGOCIACION

                Dim fin As String = IIf(dtp_busqueda.Text = "", dtp_busqueda.MinDate, dtp_busqueda.Value.ToString("yyyy-MM-dd"))

                If dtp_busqueda.Text = "" Then
                    fin = ""
                End If

                hsh_valores_btn.Add("fin", fin)

            Case 6 ' INCORPORARSE

                ' Reads the current flag of this listing, looking only at rows that are not
                ' deleted. "1" becomes "" (cleared). Anything else, including "" when no row
                ' matches, becomes 1.
                Dim incorporarse As String = cls_puente.consulta_string("SELECT incorporado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_listado = " & id_listado, "incorporado")

                If incorporarse = "1" Then ' si valor = 1 se pone en null, es decir, se quita "incorporado" del candidato
                    incorporarse = ""
                Else
                    'si valor es distinto de 1 = null, se pone 1, es decir se incorpora el candidato
                    incorporarse = 1
                End If

                hsh_valores_btn.Add("incorporado", incorporarse)

        End Select

        ' For tags 1 to 6 the caller gets exactly one key; for any other tag it gets none.
        Return hsh_valores_btn

    End Function

    ''' <summary>
    ''' Moves the employees selected on the grid into a reserve branch of the current process. It
    ''' refuses if any selected item has children. For each parent of the selection, it finds or
    ''' creates a structure node and then a copy of that parent under the process root. It
    ''' re-parents the selected children under that copy and marks their listings with reserva = 1.
    ''' </summary>
    Private Sub bt_reserva_Click(sender As Button, e As EventArgs)
        Dim cls_puente As New ConsultasCaptador(id_asunto_, _auth_id, id_cliente_)
        ' A second instance of this form, built with the same ids, used only for its insert_nodo
        ' and insert_estructura calls.
        Dim cls_seleccion As New SeleccionPersonal(id_asunto_, _auth_id, id_cliente_, _permisos_cptcn)
        Dim cls_formatos_dtg As New Formatos_dtg(_permisos, _auth_id)

        Dim list_empleados As New List(Of Hashtable)

        ''recuperar el proceso en el que estamos situados
        Dim tc_inicio1 As New TabControl
        tc_inicio1 = seleccionar_tcinicio(spc_gestion_principal)
        Dim id_proceso_curso As Integer

        ' The current process is the tab page whose TabIndex equals the control's SelectedIndex.
        ' Its Name starts with the process id before '#', so a name like "42#..." gives 42. If no
        ' page matches, id_proceso_curso stays 0.
        For Each tb As TabPage In tc_inicio1.TabPages
            With tb
                If .TabIndex = tc_inicio1.SelectedIndex Then
                    id_proceso_curso = .Name.Split("#"c)(0)
                End If
            End With
        Next

        Dim empleados_onoffice As New List(Of String)

        ' The ids returned here are used below as id_estructura values of cptcn_nodo_estructura.
        empleados_onoffice = cls_formatos_dtg.empleados_a_mover(Me)

        Dim txt_empleados As String = ""

        If empleados_onoffice.Count = 0 Then

            MsgBox("No ha seleccionado empleados. Proceso cancelado")

        Else

            ' Builds a list such as "12, 15, 20". The Substring drops the trailing ", ", which is
            ' only safe because Count is above zero in this branch.
            For Each s_emp As String In empleados_onoffice

                txt_empleados &= s_emp & ", "

            Next
            txt_empleados = txt_empleados.Substring(0, txt_empleados.Length - 2)

            Dim puede_ejecutar As Boolean = True
            Dim lst_empleados_nodopadre As New List(Of String)

            ' Any row whose id_padre is a selected id means a selected item has children, and the
            ' whole operation stops before any write.
            lst_empleados_nodopadre = cls_puente.consulta_lista_string_campo_definido("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.id_padre IN (" & txt_empleados & ");", "id_estructura")

            If lst_empleados_nodopadre.Count > 0 Then

                puede_ejecutar = False
                MsgBox("No se puede generar el cambio debido a que alguno de los item seleccionados es un nodo padre. Proceso cancelado")

            ElseIf puede_ejecutar = True Then ' No se ha escogido ningún item como padre

                ' ''1º vemos los padres que tienen empleados
                Dim lst_padres_empleados As New List(Of String)

                ' The query uses the full txt_empleados list rather than emp, so every pass
                ' returns the same set: the distinct, non-deleted parent estructuras, with node
                ' tag 3, of all selected items.
                For Each emp As String In empleados_onoffice
                    lst_padres_empleados = cls_puente.consulta_lista_string_campo_definido("SELECT DISTINCT e.id_estructura FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo " & vbCrLf &
"WHERE e.id_estructura IN (SELECT e.id_padre FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo WHERE n.f_eliminar IS NULL AND e.f_eliminar IS NULL AND e.id_estructura IN (" & txt_empleados & ")) " & vbCrLf &
"AND n.tag = 3", "id_estructura")
                Next ' para cada empelado ver su id_Estructura(id_padre) padre
                ' nodos padres con empleados, pero necesito estos para ver en que id_Estructura de reserva se introducen. he creado el THsharray

                '2⁰ Sorted list de los datos del padre de la estructura
                Dim lst_PE As New SortedList

                '' Primera posición siempre estructura
                Dim dt_PE As New DataTable
                ' Row 1 of the configuration table supplies the table, id field and order for the
                ' top structure level (tag 1, id_tabla 6). That level is shared by every parent,
                ' and the row is read once.
                dt_PE = cls_puente.consulta_datatable("SELECT * FROM cptcn_2_configurar_estructura WHERE id_configurar_estructura = 1 LIMIT 1;")
                Dim hs_estructura As New Hashtable

                hs_estructura.Add("tag", 1)
                hs_estructura.Add("id_tabla", 6)
                hs_estructura.Add("tabla", dt_PE.Rows(0).Item("tabla_configurar_estructura"))
                hs_estructura.Add("campo_id", dt_PE.Rows(0).Item("campo_id"))
                hs_estructura.Add("orden", dt_PE.Rows(0).Item("orden"))

                ' Para cada padre
                For Each id_PE As String In lst_padres_empleados

                    ' The Clear is required because adding key "1" or "2" again to the SortedList
                    ' would throw.
                    lst_PE.Clear() ' Eliminar para siguiente id_PE

                    ''hay que averiguar datos  "tag, id_tabla, tabla, campo_id y orden

                    '' CUALQUIER POSICIÓN LOS QUE SEAN TAG 3
                    Dim dt_PEresto As New DataTable
                    ' Row 3 supplies the table, field and order for the tag 3 level, while
                    ' id_tabla comes from the parent's own node.
                    dt_PEresto = cls_puente.consulta_datatable("SELECT * FROM cptcn_2_configurar_estructura WHERE id_configurar_estructura = 3 LIMIT 1;")
                    Dim id_tabla_PE As String = cls_puente.consulta_string("SELECT n.id_tabla FROM cptcn_nodos as n LEFT JOIN cptcn_nodo_estructura as e on e.id_nodo=n.id_nodo WHERE e.id_estructura = " & id_PE, "id_tabla")

                    Dim hs_empleado As New Hashtable

                    hs_empleado.Add("tag", 3)
                    hs_empleado.Add("id_tabla", id_tabla_PE)
                    hs_empleado.Add("tabla", dt_PEresto.Rows(0).Item("tabla_configurar_estructura"))
                    hs_empleado.Add("campo_id", dt_PEresto.Rows(0).Item("campo_id"))
                    hs_empleado.Add("orden", dt_PEresto.Rows(0).Item("orden"))

                    ' Keys "1" and "2" sort the structure level before the parent level, so the
                    ' chain below is built from the top down.
                    lst_PE.Add("1", hs_estructura)
                    lst_PE.Add("2", hs_empleado)

                    ''para cada padre comprobar si ya existe en el proceso su mismo padre
                    Dim id_estructura_padre As String = cls_puente.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e WHERE e.f_eliminar IS NULL AND e.id_padre IS NULL " & vbCrLf &
"AND e.id_proceso_seleccion = " & id_proceso_curso, "id_estructura")

                    ''Para cada nodo hay que insertar en orden
                    Dim nodo_variable As String = ""
                    Dim tag_variable As String = ""
                    Dim tabla_variable As String = ""
                    Dim campo_id_variable As String = ""

                    ' For each level, a matching node is looked up under the current
                    ' id_estructura_padre. It is reused if found; otherwise a node and an
                    ' estructura are inserted. Either way it becomes the parent of the next level.
                    ' Example: root 100, structure level existing as 105, parent level missing, so
                    ' it is inserted as, say, 130. After the loop, id_estructura_padre is 130.
                    For b As Integer = 0 To lst_PE.Count - 1 '' insertar en el insert el resto de nodos en reserva.
                        Dim hs_nodo As New Hashtable
                        hs_nodo = lst_PE.GetByIndex(b)

                        ' Copies the level's values into the working variables. "orden" is read
                        ' into the hashtable but not used here.
                        For Each df As DictionaryEntry In hs_nodo

                            If df.Key = "id_tabla" Then
                                nodo_variable = df.Value
                            ElseIf df.Key = "tag" Then
                                tag_variable = df.Value
                            ElseIf df.Key = "tabla" Then
                                tabla_variable = df.Value
                            ElseIf df.Key = "campo_id" Then
                                campo_id_variable = df.Value
                            End If

                        Next
                        Dim hs_valores As New Hashtable
                        hs_valores = cls_formatos_dtg.datos_listado(tag_variable, nodo_variable)

                        list_empleados.Add(hs_valores)

                        ' Matches on process, tag, table, id_tabla and the current parent. An
                        ' empty result means the level does not exist yet.
                        Dim id_estructura_existente As String = cls_puente.consulta_string("SELECT e.id_estructura FROM cptcn_nodo_estructura as e LEFT JOIN cptcn_nodos as n on n.id_nodo=e.id_nodo WHERE e.f_eliminar IS NULL AND n.f_eliminar IS NULL " & vbCrLf &
"AND e.id_proceso_seleccion = " & id_proceso_curso & " AND n.tag = " & tag_variable & " AND n.tabla = '" & tabla_variable & "' AND n.id_tabla = " & nodo_variable & " AND e.id_padre = " & id_estructura_padre, "id_estructura")

                        If id_estructura_existente = "" Then

                            Dim insert_nodos As Integer = cls_seleccion.insert_nodo(tabla_variable, campo_id_variable, nodo_variable, tag_variable)
                            Dim insert_estructura As Integer = cls_seleccion.insert_estructura(tabla_variable, id_proceso_curso, insert_nodos, id_estructura_padre)
                            ' The new estructura id becomes the parent for the next level, and
                            ' finally for the selected children.
                            id_estructura_padre = insert_estructura
                        Else
                            id_estructura_padre = id_estructura_existente
                        End If

                    Next

                    ' buscar dentro de lo que he seleccionado los hijos de id_PE para crear su estructura y crear su relación
                    Dim list_nodos_comunes As New List(Of String)
                    ' buscar los nodos con mismo padre PE
                    For Each id_emp As String In empleados_onoffice
                        ' Keeps only the selected items whose current parent is this id_PE, so
                        ' each child is moved once, under its own parent's copy.
                        Dim id_padre_emp As String = cls_puente.consulta_string("SELECT e.id_padre FROM cptcn_nodo_estructura as e WHERE e.id_estructura = " & id_emp, "id_padre")

                        If id_padre_emp = id_PE Then
                            list_nodos_comunes.Add(id_emp)
                        End If

                    Next

                    '' por cada nodo comun, insertar estructura con padre id_estructura_padre
                    For Each id_nodo_comun As String In list_nodos_comunes

                        ' A one-row table of column values is passed with the item's own
                        ' id_estructura as key. This points the item's id_padre at the end of the
                        ' chain and stamps the user and time.
                        Dim dt_insert As New DataTable
                        dt_insert.Columns.Add("id_padre")
                        dt_insert.Columns.Add("e_crear")
                        dt_insert.Columns.Add("f_crear")
                        dt_insert.Rows.Add(id_estructura_padre, _auth_id, Now)

                        Dim id_reserva As String = cls_puente.update_insert_select_tabla(dt_insert, "cptcn_nodo_estructura", "id_estructura", id_nodo_comun)

                        ' The item's non-deleted listing then gets reserva = 1, stamped the same
                        ' way.
                        Dim id_listado As String = cls_puente.consulta_string("SELECT id_listado FROM cptcn_listados WHERE f_eliminar IS NULL AND id_estructura = " & id_nodo_comun, "id_listado")
                        Dim dt_reserva As New DataTable
                        dt_reserva.Columns.Add("reserva")
                        dt_reserva.Columns.Add("e_crear")
                        dt_reserva.Columns.Add("f_crear")
                        dt_reserva.Rows.Add(1, _auth_id, Now)

                        id_listado = cls_puente.update_insert_select_tabla(dt_reserva, "cptcn_listados", "id_listado", id_listado)

                    Next ' para cada empleado hijo del padre padre empleado

                Next

                ' Shown once, after every parent has been processed.
                MsgBox("Proceso terminado satisfactoriamente.")

            Else

                MsgBox("El proceso no se ha llevado a cabo.")

            End If

        End If

    End Sub
#End Region

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The designer components are released only when disposing is true. The base Dispose sits
        ' in Finally, so it still runs if that release throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SeleccionPersonal))
        Me.spc_inicial = New System.Windows.Forms.SplitContainer()
        Me.spc_diseño_general = New System.Windows.Forms.SplitContainer()
        Me.spc_gestion_principal = New System.Windows.Forms.SplitContainer()
        Me.spc_encabezado_principal = New System.Windows.Forms.SplitContainer()
        Me.TCmenus = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.spc_titulos_logo = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.tmr_cerrarprograma = New System.Windows.Forms.Timer(Me.components)
        Me.tmr_actualizartreeviw = New System.Windows.Forms.Timer(Me.components)
        Me.Cargar_empleados_worker = New System.ComponentModel.BackgroundWorker()
        Me.tmr_mail_llamadas = New System.Windows.Forms.Timer(Me.components)
        Me.cargar_arbol_Worker = New System.ComponentModel.BackgroundWorker()
        CType(Me.spc_inicial, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spc_inicial.Panel1.SuspendLayout()
        Me.spc_inicial.SuspendLayout()
        CType(Me.spc_diseño_general, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spc_diseño_general.Panel1.SuspendLayout()
        Me.spc_diseño_general.SuspendLayout()
        CType(Me.spc_gestion_principal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spc_gestion_principal.Panel1.SuspendLayout()
        Me.spc_gestion_principal.SuspendLayout()
        CType(Me.spc_encabezado_principal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spc_encabezado_principal.Panel1.SuspendLayout()
        Me.spc_encabezado_principal.Panel2.SuspendLayout()
        Me.spc_encabezado_principal.SuspendLayout()
        Me.TCmenus.SuspendLayout()
        CType(Me.spc_titulos_logo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spc_titulos_logo.Panel1.SuspendLayout()
        Me.spc_titulos_logo.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'spc_inicial
        '
        Me.spc_inicial.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spc_inicial.Location = New System.Drawing.Point(0, 0)
        Me.spc_inicial.Name = "spc_inicial"
        '
        'spc_inicial.Panel1
        '
        Me.spc_inicial.Panel1.Controls.Add(Me.spc_diseño_general)
        Me.spc_inicial.Panel2Collapsed = True
        Me.spc_inicial.Size = New System.Drawing.Size(1350, 588)
        Me.spc_inicial.SplitterDistance = 1082
        Me.spc_inicial.TabIndex = 0
        '
        'spc_diseño_general
        '
        Me.spc_diseño_general.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spc_diseño_general.Location = New System.Drawing.Point(0, 0)
        Me.spc_diseño_general.Name = "spc_diseño_general"
        Me.spc_diseño_general.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spc_diseño_general.Panel1
        '
        Me.spc_diseño_general.Panel1.Controls.Add(Me.spc_gestion_principal)
        Me.spc_diseño_general.Size = New System.Drawing.Size(1350, 588)
        Me.spc_diseño_general.SplitterDistance = 498
        Me.spc_diseño_general.TabIndex = 0
        '
        'spc_gestion_principal
        '
        Me.spc_gestion_principal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spc_gestion_principal.Location = New System.Drawing.Point(0, 0)
        Me.spc_gestion_principal.Name = "spc_gestion_principal"
        Me.spc_gestion_principal.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spc_gestion_principal.Panel1
        '
        Me.spc_gestion_principal.Panel1.Controls.Add(Me.spc_encabezado_principal)
        Me.spc_gestion_principal.Size = New System.Drawing.Size(1350, 498)
        Me.spc_gestion_principal.SplitterDistance = 71
        Me.spc_gestion_principal.TabIndex = 0
        '
        'spc_encabezado_principal
        '
        Me.spc_encabezado_principal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spc_encabezado_principal.Location = New System.Drawing.Point(0, 0)
        Me.spc_encabezado_principal.Name = "spc_encabezado_principal"
        '
        'spc_encabezado_principal.Panel1
        '
        Me.spc_encabezado_principal.Panel1.Controls.Add(Me.TCmenus)
        '
        'spc_encabezado_principal.Panel2
        '
        Me.spc_encabezado_principal.Panel2.Controls.Add(Me.spc_titulos_logo)
        Me.spc_encabezado_principal.Size = New System.Drawing.Size(1350, 71)
        Me.spc_encabezado_principal.SplitterDistance = 939
        Me.spc_encabezado_principal.TabIndex = 0
        '
        'TCmenus
        '
        Me.TCmenus.Controls.Add(Me.TabPage1)
        Me.TCmenus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TCmenus.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TCmenus.Location = New System.Drawing.Point(0, 0)
        Me.TCmenus.Name = "TCmenus"
        Me.TCmenus.Padding = New System.Drawing.Point(40, 5)
        Me.TCmenus.SelectedIndex = 0
        Me.TCmenus.Size = New System.Drawing.Size(939, 71)
        Me.TCmenus.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 26)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(931, 41)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Menu"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'spc_titulos_logo
        '
        Me.spc_titulos_logo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spc_titulos_logo.Location = New System.Drawing.Point(0, 0)
        Me.spc_titulos_logo.Name = "spc_titulos_logo"
        '
        'spc_titulos_logo.Panel1
        '
        Me.spc_titulos_logo.Panel1.Controls.Add(Me.TableLayoutPanel1)
        '
        'spc_titulos_logo.Panel2
        '
        Me.spc_titulos_logo.Panel2.BackgroundImage = My.Resources.Resources.Solvirel_solo
        Me.spc_titulos_logo.Panel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.spc_titulos_logo.Size = New System.Drawing.Size(407, 71)
        Me.spc_titulos_logo.SplitterDistance = 186
        Me.spc_titulos_logo.TabIndex = 0
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Button2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ComboBox1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.PictureBox1, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(186, 71)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Button2
        '
        Me.Button2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button2.Location = New System.Drawing.Point(3, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(87, 29)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Button1"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'ComboBox1
        '
        Me.ComboBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(3, 38)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(87, 21)
        Me.ComboBox1.TabIndex = 0
        Me.ComboBox1.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.InitialImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(96, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.TableLayoutPanel1.SetRowSpan(Me.PictureBox1, 2)
        Me.PictureBox1.Size = New System.Drawing.Size(87, 65)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'SeleccionPersonal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1350, 588)
        Me.Controls.Add(Me.spc_inicial)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SeleccionPersonal"
        Me.Text = "Seleccion de Personal"
        Me.spc_inicial.Panel1.ResumeLayout(False)
        CType(Me.spc_inicial, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spc_inicial.ResumeLayout(False)
        Me.spc_diseño_general.Panel1.ResumeLayout(False)
        CType(Me.spc_diseño_general, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spc_diseño_general.ResumeLayout(False)
        Me.spc_gestion_principal.Panel1.ResumeLayout(False)
        CType(Me.spc_gestion_principal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spc_gestion_principal.ResumeLayout(False)
        Me.spc_encabezado_principal.Panel1.ResumeLayout(False)
        Me.spc_encabezado_principal.Panel2.ResumeLayout(False)
        CType(Me.spc_encabezado_principal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spc_encabezado_principal.ResumeLayout(False)
        Me.TCmenus.ResumeLayout(False)
        Me.spc_titulos_logo.Panel1.ResumeLayout(False)
        CType(Me.spc_titulos_logo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spc_titulos_logo.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
