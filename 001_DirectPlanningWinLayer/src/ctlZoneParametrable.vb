Public Class ctlZoneParametrable
    Inherits UserControl

    Public Sub New()
        MyBase.New()
    End Sub

End Class
