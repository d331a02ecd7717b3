' Stand-in written for this project, not Microsoft's System.DirectoryServices.
'
' Mono's System.DirectoryServices.DirectoryEntry.NativeObject throws NotImplementedException, so
' under Mono every login of autenticarLDAP fails. This assembly replaces the framework's one for
' SeleccionPersonal and offers only what autenticarLDAP uses:
'     New DirectoryEntry("LDAP://host[:port]", bindDn, password, AuthenticationTypes.SecureSocketsLayer).NativeObject
' Reading NativeObject performs a real LDAP v3 simple bind of bindDn/password against the host
' named in the path (one BindRequest and its BindResponse, encoded here, on a connection closed
' right after), over SSL (LDAPS, port 636 unless the path names one; the server's certificate is
' checked) when SecureSocketsLayer is given, else in clear text (port 389): it returns an object
' when the server accepts the bind and throws a COMException (with the HRESULT ADSI would give)
' when the server refuses it or can't be reached. As with ADSI, the bind is sent exactly as
' given: a DN with an empty password goes to the server as an "unauthenticated" bind, which the
' server decides on (Debian's slapd refuses it by default).

Imports System.IO
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Text

Namespace System.DirectoryServices

    ''' <summary>Authentication options of a bind. Values as in the framework's enum.</summary>
    <Flags>
    Public Enum AuthenticationTypes
        None = 0
        SecureSocketsLayer = 2
    End Enum

    ''' <summary>An LDAP directory object addressed by an ADsPath ("LDAP://host[:port][/dn]").</summary>
    Public Class DirectoryEntry

        Private ReadOnly _path As String
        Private ReadOnly _username As String
        Private ReadOnly _password As String
        Private ReadOnly _authenticationType As AuthenticationTypes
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
            _authenticationType = authenticationType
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
            Dim ssl As Boolean = (_authenticationType And AuthenticationTypes.SecureSocketsLayer) <> 0
            ParsePath(_path, host, port, ssl)

            Using tcp As New TcpClient()
                Dim stream As Stream
                Try
                    tcp.Connect(host, port)
                    stream = tcp.GetStream()
                    If ssl Then
                        ' The server's certificate must be valid for the host named in the path.
                        Dim sslStream As New SslStream(stream)
                        sslStream.AuthenticateAsClient(host)
                        stream = sslStream
                    End If
                Catch ex As Exception
                    Throw New COMException("The server is not operational. (" & host & ":" & port & ": " & ex.Message & ")", E_SERVER_NOT_OPERATIONAL)
                End Try

                ' BindRequest (RFC 4511): messageID 1, version 3, the DN and the password as given
                ' (an empty password goes as an "unauthenticated" bind, as ADSI sends it).
                Dim utf8 As New UTF8Encoding(False)
                Dim request As Byte() = Ber(&H30, Ber(&H2, {1}), Ber(&H60, Ber(&H2, {3}), Ber(&H4, utf8.GetBytes(If(_username, ""))), Ber(&H80, utf8.GetBytes(If(_password, "")))))
                Dim response As Byte()
                Try
                    stream.Write(request, 0, request.Length)
                    stream.Flush()
                    response = ReadElement(stream, &H30)
                Catch ex As IOException
                    Throw New COMException("The server is not operational. (" & ex.Message & ")", E_SERVER_NOT_OPERATIONAL)
                End Try

                ' LDAPMessage: messageID, then BindResponse [APPLICATION 1] with resultCode,
                ' matchedDN and diagnosticMessage.
                Dim pos As Integer = 0
                ReadInner(response, pos, &H2)
                Dim bindResponse As Byte() = ReadInner(response, pos, &H61)
                pos = 0
                Dim resultCode As Integer = ReadInner(bindResponse, pos, &HA)(0)
                ReadInner(bindResponse, pos, &H4)
                Dim message As String = utf8.GetString(ReadInner(bindResponse, pos, &H4))
                If resultCode <> 0 Then Throw ToComException(resultCode, message)
            End Using
        End Sub

        ''' <summary>A BER element: tag, definite length, contents (the parts joined).</summary>
        Private Shared Function Ber(tag As Byte, ParamArray parts As Byte()()) As Byte()
            Dim contents As New List(Of Byte)
            For Each part In parts
                contents.AddRange(part)
            Next
            Dim element As New List(Of Byte) From {tag}
            If contents.Count < &H80 Then
                element.Add(CByte(contents.Count))
            Else
                element.AddRange({CByte(&H82), CByte(contents.Count >> 8), CByte(contents.Count And &HFF)})
            End If
            element.AddRange(contents)
            Return element.ToArray()
        End Function

        ''' <summary>Reads one BER element with the given tag from the stream; returns its contents.</summary>
        Private Shared Function ReadElement(stream As Stream, tag As Byte) As Byte()
            If ReadByteOrFail(stream) <> tag Then Throw New COMException("The bind failed. (unexpected LDAP response)", E_FAIL)
            Dim length As Integer = ReadByteOrFail(stream)
            If length >= &H80 Then
                Dim count As Integer = length And &H7F
                length = 0
                For i As Integer = 1 To count
                    length = (length << 8) Or ReadByteOrFail(stream)
                Next
            End If
            Dim contents(length - 1) As Byte
            Dim read As Integer = 0
            While read < length
                Dim n As Integer = stream.Read(contents, read, length - read)
                If n = 0 Then Throw New IOException("connection closed by the server")
                read += n
            End While
            Return contents
        End Function

        Private Shared Function ReadByteOrFail(stream As Stream) As Byte
            Dim b As Integer = stream.ReadByte()
            If b < 0 Then Throw New IOException("connection closed by the server")
            Return CByte(b)
        End Function

        ''' <summary>Reads the BER element at pos of a contents array (moving pos past it).</summary>
        Private Shared Function ReadInner(data As Byte(), ByRef pos As Integer, tag As Byte) As Byte()
            Using stream As New MemoryStream(data, pos, data.Length - pos)
                Dim contents As Byte() = ReadElement(stream, tag)
                pos += CInt(stream.Position)
                Return contents
            End Using
        End Function

        ''' <summary>Host and port of "LDAP://host[:port][/dn]" (port 389 by default, 636 with SSL).</summary>
        Private Shared Sub ParsePath(path As String, ByRef host As String, ByRef port As Integer, ssl As Boolean)
            Const prefix As String = "LDAP://" ' ADSI provider names are case-sensitive
            If path Is Nothing OrElse Not path.StartsWith(prefix, StringComparison.Ordinal) Then
                Throw New COMException("Unknown error (0x80005000): bad ADsPath '" & path & "'", E_ADS_BAD_PATHNAME)
            End If
            Dim server As String = path.Substring(prefix.Length)
            Dim slash As Integer = server.IndexOf("/"c)
            If slash >= 0 Then server = server.Substring(0, slash)
            port = If(ssl, 636, 389)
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
                Case 49 ' invalidCredentials
                    Return New COMException("The user name or password is incorrect. (" & detail & ")", E_LOGON_FAILURE)
                Case 53 ' unwillingToPerform
                    Return New COMException("The server is unwilling to process the request. (" & detail & ")", E_UNWILLING_TO_PERFORM)
                Case 52 ' unavailable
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
