Public Class frmListeRoot
    Inherits Form

    Public Sub New()
        MyBase.New()
    End Sub

End Class
