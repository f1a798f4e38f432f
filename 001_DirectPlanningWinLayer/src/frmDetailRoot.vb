Public Class frmDetailRoot
    Inherits Form

    Public Sub New()
        MyBase.New()
    End Sub

End Class
