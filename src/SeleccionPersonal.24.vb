Partial Public Class SeleccionPersonal
    Inherits System.Windows.Forms.Form


End Class
