' Stand-in written for this project, not Microsoft's System.DirectoryServices.
'
' Mono's System.DirectoryServices.DirectoryEntry.NativeObject throws NotImplementedException, so
' under Mono every login of autenticarLDAP fails. This assembly replaces the framework's one for
' SeleccionPersonal and offers only what autenticarLDAP uses:
'     New DirectoryEntry("LDAP://host[:port]", bindDn, password, AuthenticationTypes.None).NativeObject
' Reading NativeObject performs a real LDAP v3 simple bind (clear text) of bindDn/password
' against the host named in the path, through Mono's own LDAP client Novell.Directory.Ldap:
' it returns an object when the server accepts the bind and throws a COMException (with the
' HRESULT ADSI would give) when the server refuses it or can't be reached. As with ADSI, the
' bind is sent exactly as given: a DN with an empty password goes to the server as an
' "unauthenticated" bind, which the server decides on (Debian's slapd refuses it by default),
' instead of being turned into an anonymous bind as LdapConnection.Bind would do.

Imports System.Runtime.InteropServices
Imports Novell.Directory.Ldap

Namespace System.DirectoryServices

    ''' <summary>Authentication options of a bind. Values as in the framework's enum.</summary>
    <Flags>
    Public Enum AuthenticationTypes
        None = 0
    End Enum

    ''' <summary>An LDAP directory object addressed by an ADsPath ("LDAP://host[:port][/dn]").</summary>
    Public Class DirectoryEntry

        Private ReadOnly _path As String
        Private ReadOnly _username As String
        Private ReadOnly _password As String
        Private _native As Object

        ' ADSI's HRESULTs for the failures this stand-in can meet.
        Private Const E_ADS_BAD_PATHNAME As Integer = &H80005000
        Private Const E_LOGON_FAILURE As Integer = &H8007052E        ' LDAP 49, invalidCredentials
        Private Const E_UNWILLING_TO_PERFORM As Integer = &H80072035 ' LDAP 53
        Private Const E_SERVER_NOT_OPERATIONAL As Integer = &H8007203A
        Private Const E_FAIL As Integer = &H80004005

        Public Sub New(path As String, username As String, password As String, authenticationType As AuthenticationTypes)
            _path = path
            _username = username
            _password = password
        End Sub

        ''' <summary>
        ''' Binds to the directory (once; later reads return the same object) and returns an object
        ''' standing for the bound entry. Throws COMException when the bind fails.
        ''' </summary>
        Public ReadOnly Property NativeObject As Object
            Get
                If _native Is Nothing Then
                    Bind()
                    _native = New BoundEntry(_path, _username)
                End If
                Return _native
            End Get
        End Property

        Private Sub Bind()
            Dim host As String = Nothing
            Dim port As Integer
            ParsePath(_path, host, port)

            Dim conn As New LdapConnection()
            Try
                Try
                    conn.Connect(host, port)
                Catch ex As Exception
                    Throw New COMException("The server is not operational. (" & host & ":" & port & ": " & ex.Message & ")", E_SERVER_NOT_OPERATIONAL)
                End Try

                Dim dn As String = If(_username, "")
                If String.IsNullOrEmpty(_password) Then
                    ' LdapConnection.Bind would send an empty password as an anonymous bind
                    ' (empty DN); send the DN as given, as ADSI does.
                    Dim request As New LdapBindRequest(LdapConnection.Ldap_V3, dn, New SByte() {}, Nothing)
                    Dim queue As LdapMessageQueue = conn.SendRequest(request, Nothing)
                    Dim response = TryCast(queue.getResponse(), LdapResponse)
                    If response Is Nothing Then
                        Throw New COMException("The server is not operational.", E_SERVER_NOT_OPERATIONAL)
                    End If
                    If response.ResultCode <> LdapException.SUCCESS Then
                        Throw ToComException(response.ResultCode, response.ErrorMessage)
                    End If
                Else
                    Try
                        conn.Bind(LdapConnection.Ldap_V3, dn, _password)
                    Catch ex As LdapException
                        Throw ToComException(ex.ResultCode, ex.LdapErrorMessage)
                    End Try
                End If
            Finally
                ' The connection stays open with the entry: Disconnect races Novell's reader thread,
                ' which then dies with an unhandled ObjectDisposedException under Mono.
                _conexion = conn
            End Try
        End Sub

        Private _conexion As LdapConnection

        ''' <summary>Host and port of "LDAP://host[:port][/dn]" (port 389 by default).</summary>
        Private Shared Sub ParsePath(path As String, ByRef host As String, ByRef port As Integer)
            Const prefix As String = "LDAP://" ' ADSI provider names are case-sensitive
            If path Is Nothing OrElse Not path.StartsWith(prefix, StringComparison.Ordinal) Then
                Throw New COMException("Unknown error (0x80005000): bad ADsPath '" & path & "'", E_ADS_BAD_PATHNAME)
            End If
            Dim server As String = path.Substring(prefix.Length)
            Dim slash As Integer = server.IndexOf("/"c)
            If slash >= 0 Then server = server.Substring(0, slash)
            port = LdapConnection.DEFAULT_PORT
            Dim colon As Integer = server.LastIndexOf(":"c)
            If colon >= 0 Then
                If Not Integer.TryParse(server.Substring(colon + 1), port) Then
                    Throw New COMException("Unknown error (0x80005000): bad port in '" & path & "'", E_ADS_BAD_PATHNAME)
                End If
                server = server.Substring(0, colon)
            End If
            If server.Length = 0 Then
                ' ADSI would look for a domain controller of the machine's domain; there is none.
                Throw New COMException("The server is not operational. (no host in '" & path & "')", E_SERVER_NOT_OPERATIONAL)
            End If
            host = server
        End Sub

        Private Shared Function ToComException(resultCode As Integer, serverMessage As String) As COMException
            Dim detail As String = "LDAP result " & resultCode & If(String.IsNullOrEmpty(serverMessage), "", ": " & serverMessage)
            Select Case resultCode
                Case LdapException.INVALID_CREDENTIALS
                    Return New COMException("The user name or password is incorrect. (" & detail & ")", E_LOGON_FAILURE)
                Case LdapException.UNWILLING_TO_PERFORM
                    Return New COMException("The server is unwilling to process the request. (" & detail & ")", E_UNWILLING_TO_PERFORM)
                Case LdapException.CONNECT_ERROR, LdapException.SERVER_DOWN
                    Return New COMException("The server is not operational. (" & detail & ")", E_SERVER_NOT_OPERATIONAL)
                Case Else
                    Return New COMException("The bind failed. (" & detail & ")", E_FAIL)
            End Select
        End Function

        ''' <summary>What NativeObject returns after a successful bind.</summary>
        Private NotInheritable Class BoundEntry
            Public ReadOnly Path As String
            Public ReadOnly BindDn As String
            Public Sub New(path As String, bindDn As String)
                Me.Path = path
                Me.BindDn = bindDn
            End Sub
            Public Overrides Function ToString() As String
                Return Path & " (bound as " & BindDn & ")"
            End Function
        End Class

    End Class

End Namespace
