Imports MySqlConnector
Imports System.DirectoryServices

Public Class autenticarLDAP

    ''' <summary>
    ''' Set from the employees table after a successful bind. If no row matches or the code is NULL,
    ''' it keeps its previous value, 0 at first.
    ''' </summary>
    Public id_empleado_auth As Integer
    Public validado As Boolean = False
    Private cnx As New Conexion
    Private lect As MySqlDataReader

    ''' <summary>
    ''' <para>Autenticación LDAP</para>
    ''' </summary>
    Function autenticarUsuarioLDAP(ByVal path As String, ByVal dominio As String, ByVal email As String, ByVal contrasena As String) As Boolean

        ' Default base used when the login has no "@".
        Dim ou As String = "dc=empresa,dc=example"
        Dim u As String = ""
        Dim todo As String = ""

        'comprobamos si es formato email o dominio\usuario
        If email.Contains("@") Then
            'buscamos el ou segun el email
            Dim listaemails() As String = Strings.Split(email, "@")
            Dim listadominios() As String = Strings.Split(listaemails(1), ".")
            If listadominios.Length < 2 Then Return False
            ou = "dc=" & listadominios(0) & ",dc=" & listadominios(1)

            'sacamo el usuario
            u = listaemails(0)
            todo = listadominios(0) & "." & listadominios(1)
        Else
            u = email
            todo = "empresa.example"
        End If

        Dim usuario As String = "uid=" & u & ",ou=people," & ou

        If String.IsNullOrEmpty(contrasena) Then Return False

        ' Binds over SSL to the server given in dominio, using the DN built above, such as
        ' "uid=ana,ou=people,dc=corp,dc=local".
        Dim entry = New DirectoryEntry("LDAP://" & dominio, usuario, contrasena, AuthenticationTypes.SecureSocketsLayer)

        Try

            If cnx.isOpen = False Then cnx.abrirConexion()

            ' Reading NativeObject forces the bind. Bad credentials throw here, and the Catch then
            ' returns False.
            Dim objectoNativo As Object = entry.NativeObject
            validado = True

            'Sacar el id de empleado  cptcn
            lect = cnx.consulta("SELECT cod_empleado FROM empleados WHERE email LIKE '" & (u & "@" & todo).Replace("\", "\\").Replace("'", "''") & "'")
            If lect.HasRows Then
                While lect.Read
                    If IsDBNull(lect("cod_empleado")) = False Then
                        ' If several rows match, the last non-null code wins.
                        id_empleado_auth = Int64.Parse(lect("cod_empleado"))
                    End If
                End While
                lect.Close()
            Else
                lect.Close()
            End If

            cnx.cerrarConexion()

        Catch ex As Exception
            validado = False
            Return False
        Finally
            ' Runs on both paths, so after success the connection is closed a second time.
            cnx.cerrarConexion()
        End Try

        Return True

    End Function

End Class
