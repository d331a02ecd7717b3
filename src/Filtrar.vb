Imports System.Text
''' <summary>
''' Builds the text of a filter expression such as a SQL WHERE condition. Each call to Anadir stores
''' one "campo operator 'value'" condition, and DevolverFiltro joins the stored conditions with the
''' AND or OR chosen in the constructor. The stored conditions live in an array that grows by one
''' per call. The parameterless constructor is private, so callers must pick the joining operation
''' up front.
''' </summary>
Public Class Filtrar

    Dim StrTipoOperacion As String = ""
    ''' <summary>
    ''' Starts as an empty array (UBound = -1), so the first Anadir resizes it to one slot at index
    ''' 0.
    ''' </summary>
    Dim LineasFiltro(-1) As String
    Private Sub New()

    End Sub
    Public Sub New(ByVal TipoOperacion As TipoOperacion)
        Me.New()
        Select Case TipoOperacion
            Case Filtrar.TipoOperacion.AND
                StrTipoOperacion = " AND "
            Case Filtrar.TipoOperacion.OR
                StrTipoOperacion = " OR "
        End Select
    End Sub


    Public Function Anadir(ByVal campo As String, ByVal tipofiltro As TipoFiltro, ByVal Valor As String)
        ' Grows the array by one and keeps existing conditions; the new condition is written to
        ' the last index below.
        ReDim Preserve LineasFiltro(UBound(LineasFiltro) + 1)
        Dim OperacionFiltro As String = ""
        Select Case tipofiltro
            Case TipoFiltro.Igual
                OperacionFiltro = " = "
            Case TipoFiltro.MayoroIgual
                OperacionFiltro = " >= "
            Case TipoFiltro.MenoroIgual
                OperacionFiltro = " <= "
            Case TipoFiltro.Contiene
                OperacionFiltro = " like "
            Case TipoFiltro.NotContiene
                OperacionFiltro = " NOT like "
        End Select
        ' Single quotes are doubled and Nothing becomes an empty value, so O'Neil is stored as
        ' 'O''Neil'.
        Dim ValorSeguro As String = If(Valor, "").Replace("'", "''")
        ' Both like operators wrap the value in % wildcards, so Contiene with "ab" on campo nombre
        ' gives nombre like '%ab%'.
        If OperacionFiltro.Contains("like") Then
            LineasFiltro(UBound(LineasFiltro)) = campo & OperacionFiltro & "'%" & ValorSeguro & "%'"
        Else
            LineasFiltro(UBound(LineasFiltro)) = campo & OperacionFiltro & "'" & ValorSeguro & "'"
        End If
    End Function

    ''' <summary>
    ''' Every condition is written on its own line, and every condition except the last is followed
    ''' by the joining operator, so two AND conditions give "a = '1' AND " and then "b = '2'". With
    ''' no conditions the result is an empty string.
    ''' </summary>
    Public Function DevolverFiltro() As String
        Dim Resultado As New StringBuilder
        For i As Integer = 0 To LineasFiltro.Length - 1
            If (LineasFiltro.Length - 1) = i Then
                Resultado.AppendLine(LineasFiltro(i))
            Else
                Resultado.AppendLine(LineasFiltro(i) & StrTipoOperacion)
            End If

        Next

        Return Resultado.ToString
    End Function

    Public Enum TipoFiltro
        Igual
        MayoroIgual
        MenoroIgual
        Contiene 'si se escoje contiene el valor se agrega automaticamente con comodines «like« & "%" & Valor & "%" 
        NotContiene 'si se escoje contiene el valor se agrega automaticamente con comodines «like« & "%" & Valor & "%" 
    End Enum
    Public Enum TipoOperacion
        [AND]
        [OR]
    End Enum
End Class
