' Wraps one MySQL connection whose target port and label depend on the Entorno_form.entorno flag,
' and tries to open it as soon as the object is built. Every SQL string goes through
' montadorSentencia, which binds the shared connection and the current mytrans transaction.
' consulta returns readers and manipuladorDatos returns affected-row counts. Helper functions
' query information_schema for the last auto-increment id, a table's first column, and the most
' recently updated table. abrirConexion reopens a closed connection and starts a one-shot timer
' that closes it again after tiempoCierre.
Imports MySqlConnector
Imports System.Timers

Public Class Conexion

    Public conexion As MySqlConnection
    Public conectionString As String
    Public entorno As New Entorno_form
    ''' <summary>
    ''' Every command built by montadorSentencia is enlisted in this transaction; while it is
    ''' Nothing, commands run without one.
    ''' </summary>
    Public mytrans As MySqlTransaction
    Private cierreTimer As Timers.Timer
    ''' <summary>
    ''' Timers.Timer intervals are in milliseconds, so 100000 gives 100 seconds before
    ''' CerrarPorTiempo closes the connection.
    ''' </summary>
    Private tiempoCierre As Integer = 100000

    Dim db As String

    ''' <summary>
    ''' A failed Open is only reported in a message box, so the object still exists with a closed
    ''' connection that abrirConexion can retry.
    ''' </summary>
    Sub New()
        conexion = New MySqlConnection

        If Entorno_form.entorno = 1 Then
            conexion.ConnectionString = "server=" & My.Settings.ServidorBD & ";port=43306;database=intranet;user id=app.usuario;password=" & My.Settings.ClaveBD & ";SslMode = Required;UseCompression=True;Allow User Variables=True"
            db = "Preproduccion"
        Else
            conexion.ConnectionString = "server=" & My.Settings.ServidorBD & ";port=23306;database=intranet;user id=app.usuario;password=" & My.Settings.ClaveBD & ";SslMode = Required;UseCompression=True;Allow User Variables=True"
            db = "Produccion"
        End If

        conectionString = conexion.ConnectionString

        Try
            conexion.Open()
        Catch ex As MySqlException
            MessageBox.Show("Error de Conexión a la Base de Datos: " & ex.Message)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' The returned reader is still open, and MySQL allows one active reader per connection, so the
    ''' caller must close it before sending another command.
    ''' </summary>
    Function consulta(ByVal sentenciaSql As String) As MySqlDataReader
        Dim resultadoSql As MySqlDataReader
        resultadoSql = montadorSentencia(sentenciaSql).ExecuteReader()

        Return resultadoSql
    End Function

    Function manipuladorDatos(ByVal sentenciaSql As String) As Integer
        Dim resultado As Integer
        resultado = montadorSentencia(sentenciaSql).ExecuteNonQuery()

        Return resultado
    End Function

    Private Function montadorSentencia(ByVal sentenciaSql As String) As MySqlCommand

        Dim sentencia As New MySqlCommand

        sentencia.CommandText = sentenciaSql
        sentencia.CommandType = CommandType.Text
        sentencia.Connection = conexion
        sentencia.Transaction = mytrans
        ' A timeout of 0 lets a command wait indefinitely instead of failing after the default
        ' period.
        sentencia.CommandTimeout = 0

        Return sentencia
    End Function

    ''' <summary>
    ''' AUTO_INCREMENT is the next id the table will assign, so 1 is subtracted: a value of 58 gives
    ''' 57. An unknown table yields no row and returns 0.
    ''' </summary>
    Function ultimo_id(ByVal tabla As String) As Long
        Dim id As Long

        Dim varResultado As System.Data.IDataReader
        Dim sentencia As MySqlCommand = montadorSentencia("select auto_increment from information_schema.tables where TABLE_SCHEMA='intranet' and TABLE_NAME=@tabla")
        sentencia.Parameters.AddWithValue("@tabla", tabla)
        varResultado = sentencia.ExecuteReader()

        While varResultado.Read()
            id = Long.Parse(CStr(varResultado.Item("auto_increment"))) - 1
            Exit While
        End While

        varResultado.Close()

        Return id
    End Function

    ''' <summary>
    ''' Returns campo from the newest row for id_union, ordered by lastmodified, or 0 when no row
    ''' matches.
    ''' </summary>
    Function id_update(ByVal tabla As String, ByVal campo As String, ByVal id_union As Integer) As Long
        Dim id As Long

        Dim varResultado As System.Data.IDataReader
        varResultado = consulta("SELECT " & campo & " FROM " & tabla & " WHERE id_union = " & id_union & " ORDER BY lastmodified DESC LIMIT 1")

        Try
            While varResultado.Read()
                id = Long.Parse(CStr(varResultado.Item(campo)))
                Exit While
            End While
        Finally
            ' Closing in Finally frees the connection for later commands even when Long.Parse
            ' throws.
            varResultado.Close()
        End Try

        Return id
    End Function

    ''' <summary>
    ''' ordinal_position 1 selects the table's first column. The function returns "" if the table is
    ''' not found.
    ''' </summary>
    Function nombre_campo_id(ByVal tabla As String) As String
        Dim nombre As String = ""

        Dim varResultado As System.Data.IDataReader
        Dim sentencia As MySqlCommand = montadorSentencia("select column_name from information_schema.COLUMNS where TABLE_SCHEMA = 'intranet' and TABLE_NAME = @tabla and ordinal_position = 1")
        sentencia.Parameters.AddWithValue("@tabla", tabla)
        varResultado = sentencia.ExecuteReader()

        While varResultado.Read()
            nombre = CStr(varResultado.Item("column_name"))
            Exit While
        End While

        varResultado.Close()

        Return nombre
    End Function

    Function tabla_ultima_accion() As String
        Dim tabla As String

        Dim varResultado As System.Data.IDataReader
        ' DATABASE() scopes the search to the schema this connection is using, and update_time
        ' ordering picks the table changed most recently.
        varResultado = consulta("SELECT table_name FROM information_schema.`TABLES` WHERE table_schema = DATABASE() ORDER BY update_time DESC LIMIT 1")

        While varResultado.Read()
            tabla = CStr(varResultado.Item("table_name"))
            Exit While
        End While

        varResultado.Close()

        Return tabla
    End Function

    Sub cerrarConexion()
        conexion.Close()
    End Sub

    Sub abrirConexion()
        If conexion.State <> ConnectionState.Open Then
            ' The close timer starts only when this call actually opens the connection.
            conexion.Open()
            IniciarTemporizador()
        End If
    End Sub

    Function isOpen() As Boolean
        If conexion.State = ConnectionState.Open Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub IniciarTemporizador()
        cierreTimer = New Timers.Timer(tiempoCierre)
        AddHandler cierreTimer.Elapsed, AddressOf CerrarPorTiempo
        ' With AutoReset off, the timer fires once and does not repeat.
        cierreTimer.AutoReset = False
        cierreTimer.Start()
    End Sub

    Private Sub DetenerTemporizador()
        If cierreTimer IsNot Nothing Then
            cierreTimer.Stop()
            cierreTimer.Dispose()
            ' Setting the field to Nothing turns later calls into no-ops.
            cierreTimer = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread when the timer elapses. After it closes the connection, isOpen
    ''' reports False until abrirConexion is called.
    ''' </summary>
    Private Sub CerrarPorTiempo(sender As Object, e As ElapsedEventArgs)
        If conexion IsNot Nothing AndAlso conexion.State = ConnectionState.Open Then
            conexion.Close()
        End If
    End Sub

End Class
