Public Class frmAdvListeRoot
    Inherits frmListeRoot

    Public Sub New()
        MyBase.New()
    End Sub

End Class
