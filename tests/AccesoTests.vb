''' <summary>Acceso (Panel_Inicio contra slapd y MariaDB), entorno, sesión y menús de la ventana principal.</summary>
Public Class AccesoTests

    Private Function Entrar(correo As String, clave As String) As List(Of String)
        Dim acceso As New Panel_Inicio
        acceso.Show()
        acceso.email.Text = correo
        acceso.password.Text = clave
        Return Contestando(Sub() acceso.btn_autenticar.PerformClick())
    End Function

    <Fact>
    Public Sub Acceso_correcto_abre_la_principal_con_sesion_y_recuerda_el_usuario()
        CerrarVentanas()
        ' Opens a session row for user 1 with no exit time before logging in. The assert below
        ' shows that a successful login stamps fecha_salida on sessions the user left open.
        Dim abierta = CLng(Escalar("INSERT INTO gstpr_acceso (usuario, fecha_acceso) VALUES (1, NOW()); SELECT LAST_INSERT_ID()"))
        Dim textos = Entrar("demo@empresa.example", "demo1234")
        Dim principal = Ventana(Of SeleccionPersonal)()
        Assert.False(IsDBNull(Escalar("SELECT fecha_salida FROM gstpr_acceso WHERE id_acceso = " & abierta)))
        Assert.Empty(textos)
        Assert.NotNull(principal)
        Assert.Contains("Acceso", principal._permisos_cptcn.Cast(Of String))
        ' After that cleanup exactly one open row remains for user 1: the session just created.
        Assert.Equal(1L, CLng(Escalar("SELECT COUNT(*) FROM gstpr_acceso WHERE usuario = 1 AND fecha_salida IS NULL")))
        ' La conexión del programa con la base va cifrada
        Dim lect = New Conexion().consulta("SHOW SESSION STATUS LIKE 'Ssl_version'")
        ' A non-empty Ssl_version for the session proves the program's own connection negotiated
        ' TLS.
        Assert.True(lect.Read() AndAlso lect.GetString(1) <> "")
        lect.Close()

        ' A fresh login panel must come up with the last successful email already filled in.
        Dim siguiente As New Panel_Inicio
        siguiente.Show()
        Assert.Equal("demo@empresa.example", siguiente.email.Text)

        Dim id_acceso = principal.id_acceso
        ' Closing the main window goes through Contestando, and the following assert checks that
        ' closing records the exit time.
        Contestando(Sub() principal.Close())
        Assert.False(IsDBNull(Escalar("SELECT fecha_salida FROM gstpr_acceso WHERE id_acceso = " & id_acceso)))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub La_inactividad_cierra_la_principal_y_la_sesion()
        CerrarVentanas()
        Entrar("demo@empresa.example", "demo1234")
        Dim principal = Ventana(Of SeleccionPersonal)()
        Dim id_acceso = principal.id_acceso
        ' OnTick is protected, so it is invoked by reflection to simulate timer ticks without
        ' waiting in real time.
        Dim tic = GetType(Timer).GetMethod("OnTick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' Starting from 3598, one tick must leave the window open and the next must close it. This
        ' pins the inactivity cut-off between those two counts.
        principal.inactividad = 3598
        tic.Invoke(principal.tmr_cerrarprograma, {EventArgs.Empty})
        Assert.False(principal.IsDisposed)
        Contestando(Sub() tic.Invoke(principal.tmr_cerrarprograma, {EventArgs.Empty}))
        Assert.True(principal.IsDisposed)
        Assert.False(IsDBNull(Escalar("SELECT fecha_salida FROM gstpr_acceso WHERE id_acceso = " & id_acceso)))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Clave_erronea_o_campo_vacio_se_rechazan_y_vacian_la_clave()
        CerrarVentanas()
        Dim textos = Entrar("demo@empresa.example", "mala")
        Assert.Contains(textos, Function(t) t.Contains("compruebe los datos"))
        Assert.Equal("", Ventana(Of Panel_Inicio).password.Text)
        Assert.Null(Ventana(Of SeleccionPersonal))

        textos = Entrar("demo@empresa.example", "")
        Assert.Contains(textos, Function(t) t.Contains("todos los campos"))

        ' An email with no top-level domain is rejected with the same message as a wrong password.
        textos = Entrar("demo@empresa", "demo1234")
        Assert.Contains(textos, Function(t) t.Contains("compruebe los datos"))
        Assert.Null(Ventana(Of SeleccionPersonal))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub Usuario_sin_acceso_es_avisado_y_no_entra()
        CerrarVentanas()
        Dim antes = CLng(Escalar("SELECT COUNT(*) FROM gstpr_acceso"))
        Dim textos = Entrar("sinacceso@empresa.example", "sinacceso1234")
        Assert.Contains(textos, Function(t) t.Contains("No tiene acceso"))
        Assert.Null(Ventana(Of SeleccionPersonal))
        ' A user who is refused must leave no new row in gstpr_acceso.
        Assert.Equal(antes, CLng(Escalar("SELECT COUNT(*) FROM gstpr_acceso")))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub El_entorno_elegido_lleva_las_conexiones_siguientes_a_preproduccion()
        CerrarVentanas()
        Try
            Dim selector As New Entorno_form With {._auth = "demo@empresa.example"}
            selector.Show()
            selector.rb_preproduccion.Checked = True
            selector.bt_aceptar.PerformClick()
            ' The choice is kept in the shared Entorno_form.entorno, which is why the Finally
            ' block resets it to 0. Otherwise later tests would keep connecting to port 43306
            ' instead of 23306.
            Assert.Equal(1, Entorno_form.entorno)
            Assert.Contains("port=43306", New Conexion().conectionString)
            Dim acceso = Ventana(Of Panel_Inicio)()
            Assert.Equal("demo@empresa.example", acceso.email.Text)

            Dim antes = CLng(Escalar("SELECT COUNT(*) FROM gstpr_acceso", 43306))
            acceso.password.Text = "demo1234"
            Contestando(Sub() acceso.btn_autenticar.PerformClick())
            ' The login counts against the preproduction database on port 43306, not the default
            ' one.
            Assert.Equal(antes + 1, CLng(Escalar("SELECT COUNT(*) FROM gstpr_acceso", 43306)))
        Finally
            Entorno_form.entorno = 0
            CerrarVentanas()
        End Try
        Assert.Contains("port=23306", New Conexion().conectionString)
    End Sub

    <Fact>
    Public Sub La_principal_muestra_los_menus_de_la_semilla_y_la_lista_de_procesos()
        CerrarVentanas()
        Dim acceso As New Panel_Inicio
        Dim permisos = acceso.recuperar_permisos_cptcn(DEMO)
        Assert.Contains("Acceso", permisos.Cast(Of String))

        Dim principal As New SeleccionPersonal With {._auth_id = DEMO}
        Contestando(Sub() principal.Show())
        Dim pestañas = principal.TCmenus.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToList
        Assert.Contains("SELECCION", pestañas)
        ' Each tab keeps its buttons inside its first child control, and every button's Name is a
        ' method name.
        Dim botones = principal.TCmenus.TabPages.Cast(Of TabPage).SelectMany(Function(t) t.Controls(0).Controls.OfType(Of Button)).Select(Function(b) b.Name).ToList
        For Each metodo In {"abrir_altas", "abrir_bajas", "abrir_alojamientos", "abrir_consulta_reservas", "abrir_Vehiculos", "abrir_cierre_mensual",
                            "abrir_configurador_cursos", "abrir_formacion", "abrir_incidencias", "abrir_puntuaciones", "abrir_permisos",
                            "abrir_blockk_notas", "abrir_consulta_llamadas"}
            Assert.Contains(metodo, botones)
        Next
        For Each boton In botones
            ' Every button name must match a public instance method of SeleccionPersonal, ignoring
            ' case.
            Assert.True(GetType(SeleccionPersonal).GetMethod(boton, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase) IsNot Nothing, boton)
        Next
        ' The process grid is found by its cod_proceso_seleccion column rather than by control
        ' name.
        Dim procesos = ControlesDe(Of DataGridView)(principal).First(Function(g) g.Columns.Contains("cod_proceso_seleccion"))
        Assert.True(procesos.Rows.Count > 0)

        ' El filtro de la cabecera (DataGridViewAutoFilter) deja solo las filas del valor elegido
        Dim columna = procesos.Columns("delegacion")
        CType(columna.HeaderCell, DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell).ApplyFilter("BARCELONA")
        Assert.True(procesos.Rows.Count > 0)
        Assert.All(procesos.Rows.Cast(Of DataGridViewRow), Sub(f) Assert.Equal("BARCELONA", f.Cells("delegacion").Value))
        CerrarVentanas()
    End Sub

    <Fact>
    Public Sub El_bind_LDAP_acepta_la_clave_buena_y_rechaza_la_mala()
        Dim ldap As New autenticarLDAP
        Assert.True(ldap.autenticarUsuarioLDAP("LDAP://", "localhost", "demo@empresa.example", "demo1234"))
        ' A successful bind also sets id_empleado_auth, which must be the DEMO employee.
        Assert.Equal(DEMO, ldap.id_empleado_auth)
        Assert.False(New autenticarLDAP().autenticarUsuarioLDAP("LDAP://", "localhost", "demo@empresa.example", "otra"))
    End Sub
End Class
