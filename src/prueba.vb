''' <summary>
''' An empty public class with no members besides its implicit constructor.
''' </summary>
Public Class prueba

End Class
