' Event arguments that carry a clicked zone and a marker number, both set once in the constructor
' and exposed only as read-only properties.
Imports DirectPlanning.DPAppData

Public Class ctlSchemaTacheClicEventArgs
    Inherits EventArgs

    Dim _Zone As eSchemaTableZone
    Public ReadOnly Property Zone() As eSchemaTableZone
        Get
            Return _Zone
        End Get
    End Property

    ''' <summary>
    ''' Starts at -1, but the only constructor always overwrites it with the caller's value.
    ''' </summary>
    Dim _NumMarqueur As Integer = -1
    Public ReadOnly Property NumMarqueur() As Integer
        Get
            Return _NumMarqueur
        End Get
    End Property

    Public Sub New(Zone As eSchemaTableZone, NumMarqueur As Integer)
        _Zone = Zone
        _NumMarqueur = NumMarqueur
    End Sub

End Class
