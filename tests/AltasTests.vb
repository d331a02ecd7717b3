''' <summary>Altas: solicitudes de alta desde su creación hasta tramitada (Alta, Autorizacion_direccion).</summary>
Public Class AltasTests

#Region "Ayudas de esta clase"
    ''' <summary>Opción que se elige en el diálogo Autorizacion_direccion (0 = Cancelar).</summary>
    Private autorizacion_elegida As Integer = 1

    ''' <summary>Abre la ventana principal del usuario demo y pulsa el botón de menú abrir_altas.</summary>
    Private Function AbrirAltas(Optional usuario As Integer = DEMO) As Alta
        Dim p As New SeleccionPersonal With {._auth_id = usuario}
        Contestando(Sub() p.Show())
        Dim pestaña = p.TCmenus.TabPages.Cast(Of TabPage).First(Function(t) ControlesDe(Of Button)(t).Any(Function(b) b.Name = "abrir_altas"))
        p.TCmenus.SelectedTab = pestaña
        Dim boton = ControlesDe(Of Button)(pestaña).First(Function(b) b.Name = "abrir_altas")
        Respondiendo(Sub() p.asignar_evento_dinamico_button_name(boton, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        Return ControlesDe(Of Alta)(p).First
    End Function

    ''' <summary>
    ''' Como Contestando, pero pulsa en cada ventana modal el botón de la respuesta indicada, en
    ''' orden (sin respuestas pendientes, Aceptar o Sí), y escribe en los InputBox los textos dados.
    ''' Devuelve los textos mostrados.
    ''' </summary>
    Private Function Respondiendo(accion As Action, ParamArray respuestas As DialogResult()) As List(Of String)
        Dim cola As New Queue(Of DialogResult)(respuestas)
        Dim textos As New List(Of String)
        Dim reloj As New Timer With {.Interval = 150}
        AddHandler reloj.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                       If Not f.Modal OrElse "contestado".Equals(f.Tag) Then Continue For
                                       f.Tag = "contestado"
                                       If TypeOf f Is Autorizacion_direccion Then
                                           Dim dialogo = CType(f, Autorizacion_direccion)
                                           If autorizacion_elegida = 2 Then dialogo.rb_no_requiere_aut.Checked = True
                                           If autorizacion_elegida = 3 Then dialogo.rb_aut_telefonica.Checked = True
                                           textos.Add(f.Name & ": " & dialogo.lb_autorizacion.Text)
                                           If autorizacion_elegida = 0 Then dialogo.bt_cancelar.PerformClick() Else dialogo.bt_solicitar.PerformClick()
                                           Continue For
                                       End If
                                       Dim texto = f.Text & ":"
                                       Dim campo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                       If campo IsNot Nothing Then texto &= " " & CStr(campo.GetValue(f))
                                       For Each c As Control In ControlesDe(Of Label)(f) : texto &= " " & c.Text : Next
                                       textos.Add(texto)
                                       Dim botones = ControlesDe(Of Button)(f)
                                       Dim quiero = If(cola.Count > 0, cola.Dequeue(), DialogResult.OK)
                                       ' Los botones del MessageBox de Mono no llevan DialogResult: se buscan por su texto
                                       Dim nombres = {quiero.ToString, If(quiero = DialogResult.OK, "Yes", If(quiero = DialogResult.Yes, "OK", ""))}
                                       Dim boton = botones.FirstOrDefault(Function(b) b.DialogResult = quiero OrElse nombres.Contains(b.Text.Replace("&", "")))
                                       If boton IsNot Nothing Then boton.PerformClick() Else f.DialogResult = DialogResult.OK
                                   Next
                               End Sub
        reloj.Start()
        Try
            accion()
            Application.DoEvents()
        Finally
            reloj.Stop()
        End Try
        Return textos
    End Function

    Private Function Registro(alta As Alta) As List(Of String)
        Return alta.flp_log.Controls.Cast(Of Control).Select(Function(c) c.Text).ToList
    End Function

    Private Sub Ver(alta As Alta, paso As String, Optional textos As List(Of String) = Nothing)
        Console.WriteLine("== " & paso & " codigo=" & alta.tb_codigo.Text & " tag=" & CStr(alta.tb_codigo.Tag) & " estado=" & alta.tb_estado.Text & "/" & CStr(alta.tb_estado.Tag))
        If textos IsNot Nothing Then
            For Each t In textos : Console.WriteLine("   MSG " & t) : Next
        End If
        For Each t In Registro(alta) : Console.WriteLine("   LOG " & t) : Next
        alta.flp_log.Controls.Clear()
    End Sub

    ''' <summary>Doble clic en una celda de la rejilla (lanza CellDoubleClick como el ratón).</summary>
    Private Sub DobleClic(dgv As DataGridView, fila As Integer, Optional columna As Integer = 0)
        Dim m = GetType(DataGridView).GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        m.Invoke(dgv, {New DataGridViewCellEventArgs(columna, fila)})
    End Sub

    ''' <summary>Pide una centro por su nombre en el buscador y crea la solicitud; devuelve su id.</summary>
    Private Function NuevaSolicitud(alta As Alta, Optional centro As String = "MADRID") As Integer
        alta.tb_centro_cotizacion.Text = centro
        Respondiendo(Sub() alta.bt_nueva_solicitud.PerformClick())
        Return CInt(alta.tb_codigo.Tag)
    End Function

    Private Sub DatosAlta(alta As Alta, puesto As String, tc As String)
        alta.tb_puestos.Text = puesto
        alta.dtp_f_alta.Value = Today.AddDays(3)
        alta.tb_tc.Text = tc
        alta.nud_meses.Value = 2
        alta.tb_condiciones.Text = "Jornada completa"
    End Sub

    ''' <summary>Busca un empleado con código en el buscador, lo selecciona y rellena el alta.</summary>
    Private Function AñadirConCodigo(alta As Alta, busqueda As String, puesto As String, ParamArray respuestas As DialogResult()) As List(Of String)
        alta.tb_buscar_empleado.Text = busqueda
        alta.bt_seleccionar_empleado.PerformClick()
        DatosAlta(alta, puesto, "401")
        Return Respondiendo(Sub() alta.bt_añadir_empleado.PerformClick(), respuestas)
    End Function

    ''' <summary>Empleado sin código: NIF (solo cifras), NAF, nombre y nacimiento, como con el tabulador.</summary>
    Private Function AñadirSinCodigo(alta As Alta, cifras As String, nombre As String, puesto As String, ParamArray respuestas As DialogResult()) As List(Of String)
        alta.bt_empleado_sin_codigo.PerformClick()
        alta.tb_nif.Text = cifras
        alta.tb_condiciones.Focus()   ' el foco sale del NIF: calcula la letra y pasa al NAF
        alta.tb_naf.Text = "28" & cifras & "55"
        alta.tb_condiciones.Focus()   ' sale del NAF: se habilitan nombre y fecha de nacimiento
        Console.WriteLine("nif=" & alta.tb_nif.Text & " nombre=" & alta.tb_nombre_empleado.Text & " en=" & alta.tb_nombre_empleado.Enabled)
        alta.tb_nombre_empleado.Text = nombre
        alta.dtp_f_nacimiento.Value = New Date(1995, 5, 17)
        DatosAlta(alta, puesto, "402")
        Return Respondiendo(Sub() alta.bt_añadir_empleado.PerformClick(), respuestas)
    End Function

    Private Function CifrasNuevas() As String
        Return (97000000 + New Random().Next(999999)).ToString
    End Function
#End Region

    Private Function Reabrir(alta As Alta, id As Integer) As List(Of String)
        alta.bt_actualizar_solicitud.PerformClick()
        Dim fila = alta.dtg_solicitudes.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("id").Value) = id).Index
        Return Respondiendo(Sub() DobleClic(alta.dtg_solicitudes, fila))
    End Function

    <Fact>
    Public Sub Exploracion4()
        CerrarVentanas()
        Dim puerto = 43306
        Entorno_form.entorno = 1
        Try
            Dim alta = AbrirAltas(96003)
            Dim id = NuevaSolicitud(alta)
            AñadirConCodigo(alta, "096001", "soldador")
            AñadirConCodigo(alta, "096002", "ayudante", DialogResult.Yes)
            Ver(alta, "dos líneas")
            Dim t = Respondiendo(Sub() alta.bt_solicitar_vb.PerformClick())
            Ver(alta, "solicitar vb", t)
            alta.tb_codigo_vb.Text = CStr(Escalar("SELECT codigo_vb FROM cptcn_altasbajas_solicitud_autorizacion WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id, puerto))
            t = Respondiendo(Sub() alta.bt_codigo_vb.PerformClick())
            Ver(alta, "codigo vb", t)
            CerrarVentanas()
            alta = AbrirAltas()
            t = Reabrir(alta, id)
            Ver(alta, "gestor reabre", t)
            Console.WriteLine("autorizar en=" & alta.bt_solicitar_autorizacion.Enabled)
            t = Respondiendo(Sub() alta.bt_solicitar_autorizacion.PerformClick())
            Ver(alta, "solicitar autorizacion", t)
            alta.tb_codigo_autorizacion.Text = CStr(Escalar("SELECT codigo_direccion FROM cptcn_altasbajas_solicitud_autorizacion WHERE f_eliminar IS NULL AND id_solicitud_altabaja = " & id, puerto))
            Console.WriteLine("codigo dir=" & alta.tb_codigo_autorizacion.Text)
            t = Respondiendo(Sub() alta.bt_codigo_autorizacion.PerformClick())
            Ver(alta, "codigo autorizacion", t)
            t = Respondiendo(Sub() alta.bt_solicitud_tramitada.PerformClick(), DialogResult.Yes)
            Ver(alta, "tramitada", t)
            CerrarVentanas()
            alta = AbrirAltas(96003)
            t = Reabrir(alta, id)
            Ver(alta, "administrativo reabre", t)
            Dim f1 = alta.dtg_empleados.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("cod_empleado").Value) = "096002").Index
            Dim dato = CInt(alta.dtg_empleados.Rows(f1).Cells("id_dato_solicitud_altabaja").Value)
            alta.dtg_empleados.ClearSelection()
            alta.dtg_empleados.Rows(f1).Selected = True
            t = Respondiendo(Sub() alta.bt_anular_alta.PerformClick())
            Ver(alta, "anular " & dato, t)
            For Each r As DataRow In Consulta("SELECT id_dato_solicitud_altabaja, e_anular, f_anular, f_eliminar, observaciones FROM cptcn_altasbajas_solicitud_datos WHERE id_dato_solicitud_altabaja IN (1, " & dato & ")", puerto).Rows
                Console.WriteLine(String.Join(" | ", r.ItemArray.Select(Function(x) CStr(If(IsDBNull(x), "NULL", x)))))
            Next
            For Each r As DataRow In Consulta("SELECT id_tipodeestado, f_eliminar FROM cptcn_altasbajas_solicitud_estados WHERE id_solicitud_altabaja = " & id, puerto).Rows
                Console.WriteLine("estado " & String.Join(" | ", r.ItemArray.Select(Function(x) CStr(If(IsDBNull(x), "NULL", x)))))
            Next
        Finally
            Entorno_form.entorno = 0
            CerrarVentanas()
        End Try
    End Sub

    <Fact>
    Public Sub Exploracion3()
        CerrarVentanas()
        Dim alta = AbrirAltas()
        Dim id = NuevaSolicitud(alta)
        AñadirConCodigo(alta, "096001", "soldador")
        AñadirConCodigo(alta, "096002", "ayudante", DialogResult.Yes)
        Ver(alta, "dos líneas")
        Dim t = Respondiendo(Sub() alta.bt_solicitar_vb.PerformClick())
        Ver(alta, "solicitar vb", t)
        Dim ruta = IO.Directory.GetFiles(".", "*_" & id & ".xlsx").Single
        Using libro As New ClosedXML.Excel.XLWorkbook(ruta)
            Dim hoja = libro.Worksheet("Altas")
            For Each c In hoja.CellsUsed()
                Console.WriteLine(c.Address.ColumnLetter & c.Address.RowNumber & " = " & c.GetString())
            Next
        End Using
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Exploracion2()
        CerrarVentanas()
        Dim alta = AbrirAltas()
        Dim id = NuevaSolicitud(alta)
        Ver(alta, "nueva")
        Dim t = AñadirConCodigo(alta, "096001", "soldador")
        Ver(alta, "añadir 1", t)
        Dim cifras = CifrasNuevas()
        t = AñadirSinCodigo(alta, cifras, "NUEVO ALTAS " & cifras & ", PERSONA", "ayudante", DialogResult.Yes)
        Ver(alta, "añadir 2", t)
        Console.WriteLine("filas=" & alta.dtg_empleados.Rows.Count)
        For Each r As DataGridViewRow In alta.dtg_empleados.Rows
            Console.WriteLine(String.Join(" | ", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(If(IsDBNull(c.Value), "", c.Value)))))
        Next
        t = AñadirConCodigo(alta, "096001", "soldador")
        Ver(alta, "añadir repetido", t)
        Console.WriteLine("filas=" & alta.dtg_empleados.Rows.Count)
        ' reabrir
        alta.bt_actualizar_solicitud.PerformClick()
        Dim fila = alta.dtg_solicitudes.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("id").Value) = id).Index
        t = Respondiendo(Sub() DobleClic(alta.dtg_solicitudes, fila))
        Ver(alta, "reabrir", t)
        Console.WriteLine("filas=" & alta.dtg_empleados.Rows.Count & " cc=" & alta.tb_centro_cotizacion.Text & " idcc=" & alta.tb_id_centro_cotizacion.Text)
        ' editar la línea del empleado 96001
        Dim f1 = alta.dtg_empleados.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("cod_empleado").Value) = "096001").Index
        t = Respondiendo(Sub() DobleClic(alta.dtg_empleados, f1, 5))
        Ver(alta, "doble clic línea", t)
        Console.WriteLine("cod=" & alta.tb_codigo_empleado.Text & " puesto=" & alta.tb_puestos.Text & " tc=" & alta.tb_tc.Text & " falta=" & alta.dtp_f_alta.Text)
        alta.dtg_empleados.ClearSelection()
        alta.dtg_empleados.Rows(f1).Selected = True
        alta.tb_observaciones.Text = "Cambiada"
        alta.tb_tc.Text = "410"
        t = Respondiendo(Sub() alta.bt_actualizar_empleado.PerformClick())
        Ver(alta, "actualizar", t)
        For Each r As DataGridViewRow In alta.dtg_empleados.Rows
            Console.WriteLine(String.Join(" | ", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(If(IsDBNull(c.Value), "", c.Value)))))
        Next
        ' borrar la línea nueva
        Dim f2 = alta.dtg_empleados.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("cod_empleado").Value) <> "096001").Index
        alta.dtg_empleados.ClearSelection()
        alta.dtg_empleados.Rows(f2).Selected = True
        t = Respondiendo(Sub() alta.bt_eliminar_empleado.PerformClick(), DialogResult.Yes)
        Ver(alta, "eliminar línea", t)
        Console.WriteLine("filas=" & alta.dtg_empleados.Rows.Count)
        ' solicitud vacía y borrarla
        Dim vacia = NuevaSolicitud(alta)
        alta.bt_actualizar_solicitud.PerformClick()
        Dim fv = alta.dtg_solicitudes.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("id").Value) = vacia).Index
        alta.dtg_solicitudes.ClearSelection()
        alta.dtg_solicitudes.Rows(fv).Selected = True
        t = Respondiendo(Sub() alta.bt_eliminar_solicitud.PerformClick())
        Ver(alta, "eliminar solicitud vacía " & vacia, t)
        ' y la que tiene líneas no se borra
        Dim fl = alta.dtg_solicitudes.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("id").Value) = id).Index
        alta.dtg_solicitudes.ClearSelection()
        alta.dtg_solicitudes.Rows(fl).Selected = True
        t = Respondiendo(Sub() alta.bt_eliminar_solicitud.PerformClick())
        Ver(alta, "eliminar solicitud con líneas " & id, t)
        CerrarVentanas()
    End Sub
End Class
