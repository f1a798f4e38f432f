Public Class frmAdvConfigRoot
    Inherits frmConfigRoot

    Public Sub New()
        MyBase.New()
    End Sub

End Class
