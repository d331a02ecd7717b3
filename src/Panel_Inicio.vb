''' <summary>
''' Handles the login screen, and on a successful login opens the SeleccionPersonal form with the
''' user's employee id and two permission lists. A click on the login button runs the whole flow in
''' order. It checks the credentials through autenticarLDAP, which also sets the employee id. It
''' then loads both permission lists from the database, requires "Acceso" in the second list, and
''' closes any open access record before inserting a new one. The cnx connection and the lect reader
''' are shared with both permission loaders, and the last used email is kept in My.Settings.
''' </summary>
Public Class Panel_Inicio
    Public usuario As String
    Public contraseña As String
    Public permisos As ArrayList = New ArrayList   'Permisos antigua gestion
    Public permisos_cptcn As ArrayList = New ArrayList   'Permisos nuevos
    Private auth = New autenticarLDAP
    Private cnx As New Conexion
    Private lect As MySqlConnector.MySqlDataReader

    Private Sub Panelinicio_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' After an earlier successful login the saved email is filled in and focus goes to the
        ' password, so the user only types the password.
        If My.Settings.ChkUser Then
            email.Text = My.Settings.StrUser
            password.Select()
            password.Focus()
        Else
            email.Text = ""
        End If


        Me.AcceptButton = btn_autenticar

    End Sub

    Private Sub btn_autenticar_Click(sender As Object, e As EventArgs) Handles btn_autenticar.Click
        ' In VB, comparing a string to Nothing also matches an empty string, so blank fields land
        ' in the Else branch.
        If email.Text <> Nothing And password.Text <> Nothing Then
            'recupermos las credenciales y validamos con LDAP
            Dim r = auth.autenticarUsuarioLDAP("LDAP://", My.Settings.ServidorLDAP, email.Text, password.Text)
            If r Then
                'si login correcto cargamos permisos usuario
                recuperar_permisos()
                ' The list is cleared and refilled, and the same ArrayList instance is returned,
                ' so the field and the form's _permisos_cptcn end up as one object.
                permisos_cptcn = recuperar_permisos_cptcn(auth.id_empleado_auth)
                Dim form = New SeleccionPersonal
                form._auth_id = auth.id_empleado_auth
                form._permisos = permisos
                form._permisos_cptcn = permisos_cptcn
                ' The email is saved before the "Acceso" check, so a user who is then refused is
                ' still prefilled next time.
                My.Settings.ChkUser = True
                My.Settings.StrUser = email.Text
                My.Settings.Save()
                My.Settings.Reload()
                Me.Hide()

                Dim comp = "Acceso"
                If permisos_cptcn.Contains(comp) = False Then
                    MsgBox("No tiene acceso a SELECCION DE PERSONAL")
                    ' The form is already hidden, so ExitThread ends the message loop instead of
                    ' leaving an invisible window running.
                    Application.ExitThread()
                    Exit Sub
                End If

                If cnx.isOpen = False Then cnx.abrirConexion()

                Dim seleccion As String
                Dim id_acceso As Integer
                'Miro si está en la tabla como usuario conectado
                seleccion = "SELECT id_acceso FROM gstpr_acceso WHERE fecha_salida IS NULL AND usuario = " & auth.id_empleado_auth
                lect = cnx.consulta(seleccion)
                If lect.HasRows Then
                    While lect.Read
                        id_acceso = lect("id_acceso")
                    End While
                    lect.Close()
                    'Actualizo la fecha de salida
                    Dim consulta As String
                    Dim cn As New Conexion
                    consulta = "UPDATE gstpr_acceso SET fecha_salida = Now() WHERE id_acceso = " & id_acceso
                    cn.manipuladorDatos(consulta)
                    cn.cerrarConexion()
                Else
                    lect.Close()
                End If

                ' The new row opens this session with a null exit time. ultimo_id must run on the
                ' same cnx before it is closed at the end, or the new id may not be readable.
                seleccion = "INSERT INTO gstpr_acceso (usuario, fecha_acceso) VALUES (" & auth.id_empleado_auth & ", Now())"
                cnx.manipuladorDatos(seleccion)
                'id de acceso
                form.id_acceso = cnx.ultimo_id("gstpr_acceso")

                form.Show()

                cnx.cerrarConexion()

            Else
                'si no es correcto advertencia
                password.Text = ""
                MsgBox("Error de autenticación, compruebe los datos.", vbExclamation)
            End If

        Else
            password.Text = ""
            MsgBox("Error de autenticación, compruebe que todos los campos estan rellenos.", vbExclamation)
        End If
        ' These fields are set after every click, successful or not. After a failed attempt the
        ' password is already blank.
        usuario = email.Text
        contraseña = password.Text
    End Sub

    'Recuperacion de permisos menu inicio gestion
    Private Sub recuperar_permisos()
        ' Collects slugs from permissions granted directly to the user and from permissions
        ' granted through the user's roles. UNION merges the two sources and GROUP BY leaves one
        ' row per permission id.
        Dim seleccion As String = "SELECT p.slug 
         FROM(SELECT p.permission_id
              FROM permission_user AS p
              WHERE p.user_id = " & auth.id_empleado_auth & " UNION
              SELECT pr.permission_id
              FROM permission_role AS pr
              WHERE pr.role_id IN (SELECT role_id FROM role_user WHERE user_id = " & auth.id_empleado_auth & ")) AS s
              LEFT JOIN permissions AS p On p.id = s.permission_id
              GROUP BY s.permission_id"

        lect = cnx.consulta(seleccion)
        While lect.Read()
            permisos.Add(lect("slug"))
        End While
        lect.Close()
    End Sub

    'Recuperacion de permisos menu inicio cptcn
    Public Function recuperar_permisos_cptcn(cod_empleado As Integer) As ArrayList
        permisos_cptcn.Clear()
        ' Only assignments that are not deleted (f_eliminar is NULL) and that have acceso = '1'
        ' are counted.
        Dim seleccion = "SELECT n.cod_permiso FROM cptcn_permisos_empleado AS p LEFT JOIN cptcn_permisos as n on n.id_permiso=p.id_permiso
WHERE p.f_eliminar IS NULL AND p.acceso = '1' AND p.cod_empleado = " & cod_empleado

        lect = cnx.consulta(seleccion)
        While lect.Read()
            permisos_cptcn.Add(lect("cod_permiso"))
        End While
        lect.Close()
        Return permisos_cptcn
    End Function

    Private Sub btn_entorno_Click(sender As Object, e As EventArgs) Handles btn_entorno.Click
        Dim form = New Entorno_form
        form = New Entorno_form
        form._auth = email.Text
        form.Show()

    End Sub
End Class
