Public Class ctlSaisieZoneParametrable
    Inherits UserControl

    Public Sub New()
        MyBase.New()
    End Sub

End Class
