Public Class frmAdvDetailRoot
    Inherits frmDetailRoot

    Public Sub New()
        MyBase.New()
    End Sub

End Class
